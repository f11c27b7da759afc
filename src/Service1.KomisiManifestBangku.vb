Partial Public Class Service1
    Implements I_BRIVETROService
    Public Function GetKomisiAgen(KodePerjalanan As String, KodeAgen As String, ByRef KomisiAgen As Double) As Double Implements I_BRIVETROService.GetKomisiAgen
        Dim dataAgentBadan As Administration_Agent = New Administration_Agent(Common.ConnectionString)
        Dim dataAgentFee As Administration_AgentFee = New Administration_AgentFee(Common.ConnectionString)
        Dim dataRute As Administration_RuteLayanan = New Administration_RuteLayanan(Common.ConnectionString)
        Dim dataTipeBus As Administration_BusType = New Administration_BusType(Common.ConnectionString)
        Dim dataPerjalanan As Process_Jadwal = New Process_Jadwal(Common.ConnectionString)
        Dim dataTiket As Process_Tiket = New Process_Tiket(Common.ConnectionString)
        Dim dataTitikJemput As Administration_PickupPoint = New Administration_PickupPoint(Common.ConnectionString)
        Dim _engSql As SqlRunnerEngine = New SqlRunnerEngine(Common.ConnectionString)
        Dim tipeBus As String = ""
        Dim tipeHelper As String = ""
        Dim uangMakan As Double = 0
        ' Only the first schedule row is used to find the route. When the trip or route is
        ' missing, tipeHelper stays empty and uangMakan stays zero. The fee override lookup below
        ' then only matches rows stored with an empty TipeBusHelper, and no meal deduction
        ' applies.
        If dataPerjalanan.GetDataFilter(String.Format("KodePerjalanan='{0}'", QuoteSqlValue(KodePerjalanan))).IsHasResult Then
            If dataRute.GetDataByKey(dataPerjalanan.Rows(0).KodeRute).IsHasResult Then
                tipeBus = dataRute.Row.KodeTipeBus
                uangMakan = Convert.ToDouble(dataRute.Row.UangMakan)
                Dim uangBekal As Double = Convert.ToDouble(dataRute.Row.UangBekal)
                ' The bus type code is reduced to a group by substring match, checked in the order
                ' BAC, EXE, VIP. A code containing several takes the first, e.g. "XBACEXE" becomes
                ' BAC. A code containing none leaves tipeHelper empty.
                If tipeBus Like "*BAC*" Then
                    tipeHelper = "BAC"
                ElseIf tipeBus Like "*EXE*" Then
                    tipeHelper = "EXE"
                ElseIf tipeBus Like "*VIP*" Then
                    tipeHelper = "VIP"
                End If
            End If
        End If
        Dim TotalTicketSold As Integer = 0
        Dim FoodFee As String = "Yes"
        Dim HandlingPassenger As Double = 0
        Dim CommissionBadanAgen As Double = 0
        Dim AgentFee As Double = 0
        Dim Commission As Double = 0
        ' Agent rows are selected for KodeAgen only when that agent has at least one Process_Tiket
        ' row on this trip. An agent with no tickets here skips the loop, and CommissionBadanAgen
        ' stays 0 for this pass.
        dataAgentBadan.GetDataFilter(String.Format("KodeAgen in (select distinct KodeAgen from Process_Tiket where KodePerjalanan = '{0}' And KodeAgen = '{1}')", QuoteSqlValue(KodePerjalanan), QuoteSqlValue(KodeAgen)))
        For Each rowAgenBadan As Administration_AgentRow In dataAgentBadan.Rows
            Dim TotalHarga As Double = 0
            Dim TotalComission As Double = 0
            Dim TicketSold As Integer = 0
            ' Komisi is a percentage and becomes a fraction here: Komisi 10 gives 0.1. The
            ' variable holds this rate until the ticket block multiplies it into an amount. If no
            ' ticket matches the filter, the loop ends with the variable still holding the rate.
            CommissionBadanAgen = rowAgenBadan.Komisi / 100
            ' The ByRef output gets the raw percentage, not the fraction, while the function's
            ' return value is a money amount.
            KomisiAgen = rowAgenBadan.Komisi
            HandlingPassenger = rowAgenBadan.HandlingPassenger
            Dim wilayah As String = rowAgenBadan.Wilayah
            FoodFee = rowAgenBadan.FoodFee
            AgentFee = Convert.ToDouble(rowAgenBadan.AgentFee)
            ' A fee row for this agent and bus group overrides the rate and the meal-deduction
            ' flag. Sales replaces AgentFee only when it is non-null and positive, so a zero or
            ' null Sales keeps the per-ticket fee from the agent row.
            If dataAgentFee.GetDataFilter(String.Format("KodeAgen = '{0}' And TipeBusHelper = '{1}'", rowAgenBadan.KodeAgen, tipeHelper)).IsHasResult Then
                Commission = dataAgentFee.Row.Komisi / 100
                CommissionBadanAgen = Commission
                FoodFee = dataAgentFee.Row.PotonganMakanan
                If dataAgentFee.Row.SalesIsNull = False Then
                    If dataAgentFee.Row.Sales > 0 Then
                        AgentFee = Convert.ToDouble(dataAgentFee.Row.Sales)
                    End If
                End If
            End If
            ' Only seat tickets are counted: NomorBangku shorter than 8 characters and passenger
            ' name not 'BAGASI'. Their Harga values are summed below.
            If dataTiket.GetDataFilter(String.Format("KodePerjalanan = '{0}' and KodeAgen = '{1}' and len(NomorBangku) < 8 and NamaPenumpang <> 'BAGASI'", QuoteSqlValue(KodePerjalanan), rowAgenBadan.KodeAgen)).IsHasResult Then
                TicketSold = dataTiket.RowCount
                TotalTicketSold += dataTiket.RowCount
                For Each rowTiket As Process_TiketRow In dataTiket.Rows
                    TotalHarga += Convert.ToDouble(rowTiket.Harga)
                Next
                Dim FirstPrice As Double = 0
                ' Worked example: 3 tickets at 100000 give TotalHarga 300000. With FoodFee "Yes"
                ' and uangMakan 15000, FirstPrice is 255000. AgentFee 5000 takes 15000 more, to
                ' 240000. A 10 percent rate gives 24000, and HandlingPassenger 2000 then subtracts
                ' 6000, leaving 18000. Any FoodFee other than exactly "Yes" skips the meal
                ' deduction.
                If FoodFee = "Yes" Then
                    FirstPrice = TotalHarga - TicketSold * uangMakan
                Else
                    FirstPrice = TotalHarga
                End If
                CommissionBadanAgen = CommissionBadanAgen * (FirstPrice - TicketSold * AgentFee)
                ' For agents RDB0000 and TRA0000, the handling charge is dropped when the pickup
                ' point of dataTiket.Row has HandlerFee "No". Only that single row's pickup is
                ' checked, and the outcome applies to every ticket counted above.
                If rowAgenBadan.KodeAgen = "RDB0000" Or rowAgenBadan.KodeAgen = "TRA0000" Then
                    If dataTitikJemput.GetDataByKey(dataTiket.Row.KodePickup).IsHasResult Then
                        If dataTitikJemput.Row.HandlerFee = "No" Then
                            HandlingPassenger = 0
                        End If
                    End If
                End If
                CommissionBadanAgen = CommissionBadanAgen - (TicketSold * HandlingPassenger)
            End If
        Next
        ' Second pass: the agent is looked up by code alone, with no ticket condition. Its
        ' KodePickup becomes the pickup used to find tickets sold under AG0166 or AG0040 at that
        ' point.
        Dim EmployeeCode As String = ""
        If dataAgentBadan.GetDataFilter(String.Format("KodeAgen = '{0}'", QuoteSqlValue(KodeAgen))).IsHasResult Then
            EmployeeCode = dataAgentBadan.Row.KodePickup
            ' The first-pass amount is kept so it can be restored when the second pass finds no
            ' tickets. When tickets are found, the second-pass amount replaces it rather than
            ' adding to it.
            Dim CommissionAgenTiket As Double = CommissionBadanAgen
            Dim TotalHargaSavana As Double = 0
            Dim TotalComissionSavana As Double = 0
            Dim TicketSoldSavana As Integer = 0

            CommissionBadanAgen = dataAgentBadan.Row.Komisi / 100
            ' The ByRef percentage is overwritten again with the same agent's Komisi, after the
            ' first pass already set it.
            KomisiAgen = dataAgentBadan.Row.Komisi
            HandlingPassenger = dataAgentBadan.Row.HandlingPassenger
            Dim wilayah As String = dataAgentBadan.Row.Wilayah
            FoodFee = dataAgentBadan.Row.FoodFee
            AgentFee = Convert.ToDouble(dataAgentBadan.Row.AgentFee)
            If dataAgentFee.GetDataFilter(String.Format("KodeAgen='{0}' And TipeBusHelper = '{1}'", dataAgentBadan.Row.KodeAgen, tipeHelper)).IsHasResult Then
                Commission = dataAgentFee.Row.Komisi / 100
                CommissionBadanAgen = Commission
                FoodFee = dataAgentFee.Row.PotonganMakanan
                If dataAgentFee.Row.SalesIsNull = False Then
                    If dataAgentFee.Row.Sales > 0 Then
                        AgentFee = Convert.ToDouble(dataAgentFee.Row.Sales)
                    End If
                End If
            End If
            ' These are tickets on the trip sold under AG0166 or AG0040 whose KodePickup equals
            ' this agent's KodePickup, with the same seat and 'BAGASI' exclusions as the first
            ' pass.
            If dataTiket.GetDataFilter(String.Format("KodePerjalanan = '{0}' and len(NomorBangku) < 8 and NamaPenumpang <> 'BAGASI' and (KodeAgen IN ('AG0166','AG0040') and KodePickup='{1}')", QuoteSqlValue(KodePerjalanan), EmployeeCode)).IsHasResult Then
                TicketSoldSavana = dataTiket.RowCount
                TotalTicketSold += dataTiket.RowCount
                For Each rowTiket As Process_TiketRow In dataTiket.Rows
                    TotalHargaSavana += Convert.ToDouble(rowTiket.Harga)
                Next
                Dim FirstPriceSavana As Double = 0
                If FoodFee = "Yes" Then
                    FirstPriceSavana = TotalHargaSavana - TicketSoldSavana * uangMakan
                Else
                    FirstPriceSavana = TotalHargaSavana
                End If
                ' This is the same formula as the first pass, except that the handling charge is
                ' added per ticket instead of subtracted. With the 240000 base, 10 percent and
                ' 2000 handling over 3 tickets, the result is 24000 + 6000 = 30000.
                CommissionBadanAgen = CommissionBadanAgen * (FirstPriceSavana - TicketSoldSavana * AgentFee)
                CommissionBadanAgen = CommissionBadanAgen + (TicketSoldSavana * HandlingPassenger)
            Else
                ' With no matching pickup tickets, the first-pass amount is returned unchanged.
                CommissionBadanAgen = CommissionAgenTiket
            End If
        End If
        ' If the agent code is not found in the second lookup, the first-pass value is returned.
        ' When neither lookup found the agent, this is 0.
        Return CommissionBadanAgen
    End Function
    ''' <summary>
    ''' Splits commission and net income for one trip, one agent and one ticket price. Only tickets
    ''' whose Harga equals the Harga argument feed the commission, while every 'BAGASI' ticket adds
    ''' its full price to net income. The result is "commission-net", built from the last computed
    ''' commission and the accumulated net. TicketSold receives the seat count across all groups.
    ''' For AG0166 and AG0040, Details also gets one "agentCode-commission-netDelta-tickets" entry
    ''' per pickup point.
    ''' </summary>
    Public Function GetKomisiAndNetIncomeAgen(KodePerjalanan As String, KodeAgen As String, Harga As Integer, ByRef Details As String, ByRef TicketSold As Integer) As String Implements I_BRIVETROService.GetKomisiAndNetIncomeAgen
        Dim dataAgentBadan As Administration_Agent = New Administration_Agent(Common.ConnectionString)
        Dim dataAgentFee As Administration_AgentFee = New Administration_AgentFee(Common.ConnectionString)
        Dim dataRute As Administration_RuteLayanan = New Administration_RuteLayanan(Common.ConnectionString)
        Dim dataTipeBus As Administration_BusType = New Administration_BusType(Common.ConnectionString)
        Dim dataTitikJemput As Administration_PickupPoint = New Administration_PickupPoint(Common.ConnectionString)
        Dim dataPerjalanan As Process_Jadwal = New Process_Jadwal(Common.ConnectionString)
        Dim dataTiket As Process_Tiket = New Process_Tiket(Common.ConnectionString)
        Dim _engSql As SqlRunnerEngine = New SqlRunnerEngine(Common.ConnectionString)

        Dim tipeBus As String = ""
        Dim tipeHelper As String = ""
        Dim uangMakan As Double = 0
        If dataPerjalanan.GetDataFilter(String.Format("KodePerjalanan='{0}'", QuoteSqlValue(KodePerjalanan))).IsHasResult Then
            If dataRute.GetDataByKey(dataPerjalanan.Rows(0).KodeRute).IsHasResult Then
                tipeBus = dataRute.Row.KodeTipeBus
                uangMakan = Convert.ToDouble(dataRute.Row.UangMakan)
                Dim uangBekal As Double = Convert.ToDouble(dataRute.Row.UangBekal)
                If tipeBus Like "*BAC*" Then
                    tipeHelper = "BAC"
                ElseIf tipeBus Like "*EXE*" Then
                    tipeHelper = "EXE"
                ElseIf tipeBus Like "*VIP*" Then
                    tipeHelper = "VIP"
                End If
            End If
        End If
        Dim TotalTicketSold As Integer = 0
        Dim FoodFee As String = "Yes"
        Dim HandlingPassenger As Double = 0
        Dim CommissionBadanAgen As Double = 0
        Dim AgentFee As Double = 0
        Dim Commission As Double = 0
        Dim NetIncomeBagasi As Double = 0
        ' AG0166 and AG0040 are handled per pickup point in the Else branch. Every other code
        ' follows the per-agent flow of GetKomisiAgen.
        If KodeAgen <> "AG0166" AndAlso KodeAgen <> "AG0040" Then
            dataAgentBadan.GetDataFilter(String.Format("KodeAgen in (select distinct KodeAgen from Process_Tiket where KodePerjalanan = '{0}' And KodeAgen = '{1}')", QuoteSqlValue(KodePerjalanan), QuoteSqlValue(KodeAgen)))
            For Each rowAgenBadan As Administration_AgentRow In dataAgentBadan.Rows
                Dim TotalHarga As Double = 0
                Dim TotalComission As Double = 0
                Dim TicketSoldAgen As Integer = 0
                CommissionBadanAgen = rowAgenBadan.Komisi / 100
                HandlingPassenger = rowAgenBadan.HandlingPassenger
                Dim wilayah As String = rowAgenBadan.Wilayah
                FoodFee = rowAgenBadan.FoodFee
                AgentFee = Convert.ToDouble(rowAgenBadan.AgentFee)
                If dataAgentFee.GetDataFilter(String.Format("KodeAgen = '{0}' And TipeBusHelper = '{1}'", rowAgenBadan.KodeAgen, tipeHelper)).IsHasResult Then
                    Commission = dataAgentFee.Row.Komisi / 100
                    CommissionBadanAgen = Commission
                    FoodFee = dataAgentFee.Row.PotonganMakanan
                    If dataAgentFee.Row.SalesIsNull = False Then
                        If dataAgentFee.Row.Sales > 0 Then
                            AgentFee = Convert.ToDouble(dataAgentFee.Row.Sales)
                        End If
                    End If
                End If
                ' Harga narrows the seat tickets to those priced exactly at the argument; e.g.
                ' Harga 100000 ignores tickets sold at 95000.
                If dataTiket.GetDataFilter(String.Format("KodePerjalanan = '{0}' and KodeAgen = '{1}' and harga = '{2}' and len(NomorBangku) < 8 and NamaPenumpang <> 'BAGASI'", QuoteSqlValue(KodePerjalanan), rowAgenBadan.KodeAgen, Harga)).IsHasResult Then
                    TicketSoldAgen = dataTiket.RowCount
                    TotalTicketSold += dataTiket.RowCount
                    For Each rowTiket As Process_TiketRow In dataTiket.Rows
                        TotalHarga += Convert.ToDouble(rowTiket.Harga)
                    Next
                    Dim FirstPrice As Double = 0
                    If FoodFee = "Yes" Then
                        FirstPrice = TotalHarga - TicketSoldAgen * uangMakan
                    Else
                        FirstPrice = TotalHarga
                    End If
                    CommissionBadanAgen = CommissionBadanAgen * (FirstPrice - TicketSoldAgen * AgentFee)
                    If rowAgenBadan.KodeAgen = "RDB0000" Or rowAgenBadan.KodeAgen = "TRA0000" Then
                        If dataTitikJemput.GetDataByKey(dataTiket.Row.KodePickup).IsHasResult Then
                            If dataTitikJemput.Row.HandlerFee = "No" Then
                                HandlingPassenger = 0
                            End If
                        End If
                    End If
                    ' Net income for this price group is the gross sum less the commission. With
                    ' the figures traced in GetKomisiAgen, 300000 - 18000 = 282000.
                    CommissionBadanAgen = CommissionBadanAgen - (TicketSoldAgen * HandlingPassenger)
                    NetIncomeBagasi = NetIncomeBagasi + (TotalHarga - CommissionBadanAgen)
                End If
                ' Baggage rows are those named 'BAGASI'. They carry no commission and add their
                ' full price to net income, regardless of the Harga argument.
                If dataTiket.GetDataFilter(String.Format("KodePerjalanan = '{0}' and KodeAgen = '{1}' and len(NomorBangku) < 8 and NamaPenumpang='BAGASI'", QuoteSqlValue(KodePerjalanan), rowAgenBadan.KodeAgen)).IsHasResult Then
                    For Each rowTiket As Process_TiketRow In dataTiket.Rows
                        NetIncomeBagasi += Convert.ToDouble(rowTiket.Harga)
                    Next
                End If
            Next
        Else
            ' Lists each distinct pickup point where tickets of this trip were sold under the
            ' given code. Each pickup is then matched to the agent whose KodePickup equals it.
            _engSql.SelectScript(String.Format("select distinct KodeAgen, KodePickup from Process_Tiket where KodePerjalanan = '{0}' And KodeAgen='{1}'", QuoteSqlValue(KodePerjalanan), QuoteSqlValue(KodeAgen)))
            If _engSql.RunnerDataSet IsNot Nothing Then
                If _engSql.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                    ' A pickup with no matching agent is skipped and adds nothing to net income,
                    ' the ticket count or Details.
                    For Each objTemp In _engSql.RunnerDataSet.Tables(0).Rows
                        If dataAgentBadan.GetDataFilter(String.Format("KodePickup = '{0}'", objTemp("KodePickup"))).IsHasResult Then
                            Dim TotalHargaSavana As Double = 0
                            Dim TotalComissionSavana As Double = 0
                            Dim TicketSoldSavana As Integer = 0
                            ' Snapshot of the running net, so the Details entry reports only what
                            ' this pickup group added.
                            Dim NetIncomeAwal As Double = NetIncomeBagasi

                            CommissionBadanAgen = dataAgentBadan.Row.Komisi / 100
                            HandlingPassenger = dataAgentBadan.Row.HandlingPassenger
                            Dim wilayah As String = dataAgentBadan.Row.Wilayah
                            FoodFee = dataAgentBadan.Row.FoodFee
                            AgentFee = Convert.ToDouble(dataAgentBadan.Row.AgentFee)
                            If dataAgentFee.GetDataFilter(String.Format("KodeAgen='{0}' And TipeBusHelper = '{1}'", dataAgentBadan.Row.KodeAgen, tipeHelper)).IsHasResult Then
                                Commission = dataAgentFee.Row.Komisi / 100
                                CommissionBadanAgen = Commission
                                FoodFee = dataAgentFee.Row.PotonganMakanan
                                If dataAgentFee.Row.SalesIsNull = False Then
                                    If dataAgentFee.Row.Sales > 0 Then
                                        AgentFee = Convert.ToDouble(dataAgentFee.Row.Sales)
                                    End If
                                End If
                            End If
                            ' Counts tickets at the requested price sold either directly by the
                            ' matched agent or under the given code at this pickup point.
                            If dataTiket.GetDataFilter(String.Format("KodePerjalanan = '{0}' and harga = '{1}' and len(NomorBangku) < 8 and NamaPenumpang <> 'BAGASI' and (KodeAgen = '{2}' or (KodeAgen = '{3}' and KodePickup = '{4}'))", QuoteSqlValue(KodePerjalanan), Harga, dataAgentBadan.Row.KodeAgen, QuoteSqlValue(KodeAgen), objTemp("KodePickup"))).IsHasResult Then
                                TicketSoldSavana = dataTiket.RowCount
                                TotalTicketSold += dataTiket.RowCount
                                For Each rowTiket As Process_TiketRow In dataTiket.Rows
                                    TotalHargaSavana += Convert.ToDouble(rowTiket.Harga)
                                Next
                                Dim FirstPriceSavana As Double = 0
                                If FoodFee = "Yes" Then
                                    FirstPriceSavana = TotalHargaSavana - TicketSoldSavana * uangMakan
                                Else
                                    FirstPriceSavana = TotalHargaSavana
                                End If
                                CommissionBadanAgen = CommissionBadanAgen * (FirstPriceSavana - TicketSoldSavana * AgentFee)
                                ' As in the second pass of GetKomisiAgen, handling is added per
                                ' ticket rather than subtracted.
                                CommissionBadanAgen = CommissionBadanAgen + (TicketSoldSavana * HandlingPassenger)
                                NetIncomeBagasi = NetIncomeBagasi + (TotalHargaSavana - CommissionBadanAgen)
                            End If
                            ' Baggage matching the same agent-or-pickup condition, with no price
                            ' filter, goes straight into net income.
                            If dataTiket.GetDataFilter(String.Format("KodePerjalanan = '{0}' and len(NomorBangku) < 8 and NamaPenumpang = 'BAGASI' and (KodeAgen = '{1}' or (KodeAgen = '{2}' and KodePickup = '{3}'))", QuoteSqlValue(KodePerjalanan), dataAgentBadan.Row.KodeAgen, QuoteSqlValue(KodeAgen), objTemp("KodePickup"))).IsHasResult Then
                                For Each rowTiket As Process_TiketRow In dataTiket.Rows
                                    NetIncomeBagasi += Convert.ToDouble(rowTiket.Harga)
                                Next
                            End If
                            ' VB treats a Nothing string as equal to "", so a caller passing
                            ' Nothing or "" gets no leading comma. A non-empty input is extended,
                            ' not replaced.
                            If Details <> "" Then
                                Details = Details + ","
                            End If
                            ' Double.ToString uses the current culture, so the decimal separator
                            ' in the commission and net delta follows the server's settings.
                            Details = Details + dataAgentBadan.Row.KodeAgen + "-" + CommissionBadanAgen.ToString + "-" + (NetIncomeBagasi - NetIncomeAwal).ToString + "-" + TicketSoldSavana.ToString
                        End If
                    Next
                End If
            End If
        End If
        ' The count covers seat tickets from every group processed. The returned commission is
        ' only the last one computed: with several pickup points it reflects the final group,
        ' while the net is the sum over all groups.
        TicketSold = TotalTicketSold
        Return CommissionBadanAgen.ToString + "-" + NetIncomeBagasi.ToString
    End Function
    ''' <summary>
    ''' Returns a trip's passenger manifest to an authenticated user. Any failed check, or a query
    ''' with no rows, returns an empty list.
    ''' </summary>
    Public Function ManifestPerjalanan(KodePerjalanan As String, UserId As String, Authentication As String, Code As String) As List(Of ManifestPerjalanan) Implements I_BRIVETROService.ManifestPerjalanan
        Dim listBusMonitoring As New List(Of ManifestPerjalanan)
        Dim dataWebUser As Security_WebUser = New Security_WebUser(Common.ConnectionString)
        Dim _engSql As SqlRunnerEngine = New SqlRunnerEngine(Common.ConnectionString)
        If Code = CommonCode._ApiKey Then
            If dataWebUser.GetDataByKey(UserId).IsHasResult Then
                ' Passwords are compared after removing CommonCode._Tambah and CommonCode._Spasi
                ' from both sides, so values that differ only in those characters match. The user
                ' must also be not suspended and active.
                If Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = dataWebUser.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso (dataWebUser.Row.Suspended = CommonCode._No And dataWebUser.Row.Active = CommonCode._Yes) Then
                    ' The query text comes from the QueryManifestPerjalanan resource: {0} is the
                    ' quoted trip code and {1} the user's EmployeeCode.
                    _engSql.SelectScript(String.Format(My.Resources.QueryManifestPerjalanan, QuoteSqlValue(KodePerjalanan), dataWebUser.Row.EmployeeCode))
                    If _engSql.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                        For rowIndex = 0 To _engSql.RunnerDataSet.Tables(0).Rows.Count - 1
                            Dim manifest As New ManifestPerjalanan
                            manifest.NomorBangku = _engSql.RunnerDataSet.Tables(0).Rows(rowIndex)("NomorBangku")
                            manifest.NamaPenumpang = _engSql.RunnerDataSet.Tables(0).Rows(rowIndex)("NamaPenumpang")
                            manifest.PickupPoint = _engSql.RunnerDataSet.Tables(0).Rows(rowIndex)("PickupPoint")
                            manifest.DestinationPoint = _engSql.RunnerDataSet.Tables(0).Rows(rowIndex)("DestinationPoint")
                            manifest.NamaAgen = _engSql.RunnerDataSet.Tables(0).Rows(rowIndex)("NamaAgen")
                            manifest.CB = _engSql.RunnerDataSet.Tables(0).Rows(rowIndex)("CB")
                            ' CO is converted with CDate and reformatted as yyyy-MM-dd HH:mm;
                            ' CDate throws on a DBNull value.
                            manifest.CO = CDate(_engSql.RunnerDataSet.Tables(0).Rows(rowIndex)("CO")).ToString("yyyy-MM-dd HH:mm")
                            manifest.ScanTiket = _engSql.RunnerDataSet.Tables(0).Rows(rowIndex)("ScanTiket")
                            ' RedBus and Traveloka are read only for trip codes starting with BJR.
                            ' For other trips those fields keep their defaults.
                            If KodePerjalanan Like "BJR*" Then
                                manifest.RedBus = _engSql.RunnerDataSet.Tables(0).Rows(rowIndex)("RedBus")
                                manifest.Traveloka = _engSql.RunnerDataSet.Tables(0).Rows(rowIndex)("Traveloka")
                            End If
                            manifest.KodeTiket = _engSql.RunnerDataSet.Tables(0).Rows(rowIndex)("KodeTiket")
                            listBusMonitoring.Add(manifest)
                        Next
                    End If
                End If
            End If
        End If
        Return listBusMonitoring
    End Function
    ''' <summary>
    ''' Maps a seat between its order number and its label within one bus type. With cont True,
    ''' IdSeat is matched against NoUrut and NoBangku is returned; with cont False the lookup runs
    ''' the other way. With no match it returns CommonCode._StringKosong.
    ''' </summary>
    Public Function GetNoBangkuBus(KodeTipeBus As String, IdSeat As String, cont As Boolean) As String Implements I_BRIVETROService.GetNoBangkuBus
        Dim result As String = CommonCode._StringKosong
        Dim dataTipeBangku As Helper_NoBangkuBus = New Helper_NoBangkuBus(Common.ConnectionString)
        Dim _crit As String = ""
        If cont Then
            _crit = String.Format("NoUrut='{0}'", QuoteSqlValue(IdSeat))
        Else
            _crit = String.Format("NoBangku='{0}'", QuoteSqlValue(IdSeat))
        End If
        If dataTipeBangku.GetDataFilter(String.Format("KodeTipeBus='{0}' And {1}", QuoteSqlValue(KodeTipeBus), _crit)).IsHasResult Then
            If cont Then
                result = dataTipeBangku.Row.NoBangku
            Else
                result = dataTipeBangku.Row.NoUrut
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns the KodeBangku of the bus type, or CommonCode._StringKosong when the type is not
    ''' found.
    ''' </summary>
    Public Function GetKodeBangkuBus(KodeTipeBus As String) As String Implements I_BRIVETROService.GetKodeBangkuBus
        Dim result As String = CommonCode._StringKosong
        Dim dataTipeBangku As Helper_KodeBangkuBus = New Helper_KodeBangkuBus(Common.ConnectionString)
        If dataTipeBangku.GetDataByKey(KodeTipeBus).IsHasResult Then
            result = dataTipeBangku.Row.KodeBangku
        End If
        Return result
    End Function
    ''' <summary>
    ''' Keeps only the digits 0-9, so "A12B" becomes "12" and a label with no digits becomes an
    ''' empty string. Regex.Replace throws ArgumentNullException when given Nothing.
    ''' </summary>
    Public Function RemoveNonNumericCharacters(ByVal NomorBangku As String) As String Implements I_BRIVETROService.RemoveNonNumericCharacters
        Dim reg As New System.Text.RegularExpressions.Regex("[^0-9]")
        Return reg.Replace(NomorBangku, String.Empty)
    End Function
    ''' <summary>
    ''' Reads the AbsensiDriverImageUrl setting from Security_AppConfig. Returns
    ''' CommonCode._StringKosong when the key is absent.
    ''' </summary>
    Public Function GetAbsensiDriverImageUrl() As String Implements I_BRIVETROService.GetAbsensiDriverImageUrl
        Dim result As String = CommonCode._StringKosong
        Dim dataAppConfig As Security_AppConfig = New Security_AppConfig(Common.ConnectionString)
        If dataAppConfig.GetDataByKey("AbsensiDriverImageUrl").IsHasResult Then
            result = dataAppConfig.Row.ConfigValue
        End If
        Return result
    End Function
    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a '...' SQL literal: O'Brien becomes
    ''' O''Brien. Nothing becomes "", giving an empty literal.
    ''' </summary>
    Private Shared Function QuoteSqlValue(value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function
End Class
