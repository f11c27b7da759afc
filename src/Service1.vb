Imports System.ServiceModel.Web
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Data.SqlClient

Partial Public Class Service1
    Implements I_BRIVETROService

    Public Function JadwalPerjalanan(UserId As String,
                                     SearchDate As String,
                                     Authentication As String,
                                     Code As String) As List(Of JadwalPerjalanan) Implements I_BRIVETROService.JadwalPerjalanan
        ' The caller always gets this list back. It stays empty when any credential check fails or
        ' the query returns no rows, so the caller cannot tell a rejected login from a day with no
        ' trips.
        Dim message1 As New List(Of JadwalPerjalanan)
        Dim UserLogins As New Security_WebUser(Common.ConnectionString)
        Dim runScript As New SqlRunnerEngine(Common.ConnectionString)
        ' AndAlso short-circuits, so UserLogins.Row is read only after GetDataByKey has found the
        ' user. The Authentication value and the stored password are compared only after
        ' CommonCode._Tambah and CommonCode._Spasi are removed from both. The account must also be
        ' not suspended and active.
        If Code = CommonCode._ApiKey AndAlso UserLogins.GetDataByKey(UserId).IsHasResult AndAlso
            Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong) _
            .Replace(CommonCode._Spasi, CommonCode._StringKosong) =
            UserLogins.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong) _
            .Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso
            (UserLogins.Row.Suspended = CommonCode._No And
            UserLogins.Row.Active = CommonCode._Yes) Then
            Dim _agen As String = "GM"
            ' The agent type defaults to "GM". It switches to "JR" when the profile id contains
            ' "JR" anywhere, because Like "*JR*" matches a substring at any position.
            If UserLogins.Row.UserProfileId Like "*JR*" Then _agen = "JR"
            Dim _kode_agen As String

            Dim dateNow As Date = Date.Now
            ' The cutoff date passed to the query is yesterday, not today. A call made just after
            ' midnight therefore uses the calendar day that has just ended.
            dateNow = dateNow.AddDays(-1)
            ' yyyyMMdd gives an eight-digit string that sorts in the same order as the dates it
            ' holds.
            Dim _tanggal As String = dateNow.ToString("yyyyMMdd")

            ' The user's EmployeeCode acts as the agent code in the schedule query.
            _kode_agen = UserLogins.Row.EmployeeCode
            ' Each single quote is doubled so the value stays inside its quoted literal in the SQL
            ' text, e.g. O'Brien becomes O''Brien.
            Dim _searchDate As String = Replace(SearchDate, "'", "''")
            ' The resource query receives, in order: agent code, the status "OPEN", yesterday's
            ' date, the escaped search date and the agent type.
            runScript.SelectScript(String.Format(My.Resources.QueryJadwalPerjalanan, _kode_agen, "OPEN", _tanggal, _searchDate, _agen))
            If runScript.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                ' Each result row becomes one JadwalPerjalanan in the returned list, in the order
                ' the query returns them.
                For i As Integer = 0 To runScript.RunnerDataSet.Tables(0).Rows.Count - 1
                    Dim resultValue As New JadwalPerjalanan
                    resultValue.KodePerjalanan = runScript.RunnerDataSet.Tables(0).Rows(i)("KodePerjalanan")
                    resultValue.KodeRute = runScript.RunnerDataSet.Tables(0).Rows(i)("KodeRute")
                    resultValue.KodeBus = runScript.RunnerDataSet.Tables(0).Rows(i)("KodeBus")

                    Dim kodeSupir As String = runScript.RunnerDataSet.Tables(0).Rows(i)("KodeDriver")
                    ' Two driver codes are merged into one field. If both are set, the result is
                    ' "D1 - D2". If only the second is set, it is that code alone. If the second
                    ' equals CommonCode._StringKosong, the first is kept unchanged.
                    If runScript.RunnerDataSet.Tables(0).Rows(i)("KodeDriver2") _
                        <> CommonCode._StringKosong Then
                        If kodeSupir <> CommonCode._StringKosong Then
                            kodeSupir = String.Format("{0} - {1}", kodeSupir,
                                                      runScript.RunnerDataSet.Tables(0).Rows(i)("KodeDriver2"))
                        Else
                            kodeSupir = runScript.RunnerDataSet.Tables(0).Rows(i)("KodeDriver2")
                        End If
                    End If
                    resultValue.KodeDriver = kodeSupir
                    resultValue.KodeKenek = runScript.RunnerDataSet.Tables(0).Rows(i)("KodeKenek")
                    ' CDate parses the column and the result is written in 24-hour form without
                    ' seconds, e.g. 2:05 PM becomes "... 14:05".
                    resultValue.WaktuKeberangkatan =
                        CDate(runScript.RunnerDataSet.Tables(0).Rows(i)("WaktuKeberangkatan")).ToString _
                        ("yyyy-MM-dd HH:mm")
                    resultValue.WaktuSampai =
                        CDate(runScript.RunnerDataSet.Tables(0).Rows(i)("WaktuSampai")).ToString _
                        ("yyyy-MM-dd HH:mm")
                    resultValue.Catatan = runScript.RunnerDataSet.Tables(0).Rows(i)("Catatan")

                    resultValue.Origin = runScript.RunnerDataSet.Tables(0).Rows(i)("Origin")
                    resultValue.Destination = runScript.RunnerDataSet.Tables(0).Rows(i)("Destination")
                    resultValue.CatatanRute = runScript.RunnerDataSet.Tables(0).Rows(i)("CatatanRute")
                    resultValue.CatatanRute2 = runScript.RunnerDataSet.Tables(0).Rows(i)("CatatanRute2")

                    resultValue.KodeTipeBus = runScript.RunnerDataSet.Tables(0).Rows(i)("KodeTipeBus")
                    resultValue.NamaTipeBus = runScript.RunnerDataSet.Tables(0).Rows(i)("NamaTipeBus")
                    resultValue.NoPlatKendaraan = runScript.RunnerDataSet.Tables(0).Rows(i)("NoPlatKendaraan")

                    ' Driver names are merged by the same rule as the driver codes above, so a
                    ' name and its code list line up.
                    Dim namaSupir As String = runScript.RunnerDataSet.Tables(0).Rows(i)("NamaSupir")
                    If runScript.RunnerDataSet.Tables(0).Rows(i)("NamaSupir2") _
                        <> CommonCode._StringKosong Then
                        If namaSupir <> CommonCode._StringKosong Then
                            namaSupir = String.Format("{0} - {1}", namaSupir,
                                                      runScript.RunnerDataSet.Tables(0).Rows(i)("NamaSupir2"))
                        Else
                            namaSupir = runScript.RunnerDataSet.Tables(0).Rows(i)("NamaSupir2")
                        End If
                    End If
                    resultValue.NamaSupir = namaSupir
                    resultValue.NamaKenek = runScript.RunnerDataSet.Tables(0).Rows(i)("NamaKenek")
                    ' The seat count comes straight from the query here; JadwalPerjalananSettings
                    ' works out its own per-agent seat list separately.
                    resultValue.AvailableSeat = runScript.RunnerDataSet.Tables(0).Rows(i)("AvailableSeat")

                    message1.Add(resultValue)
                Next
            End If
        End If

        Return message1
    End Function

#Region "Untuk Get Jadwal Perjalanan Setings Untuk Aplikasi y"
    Public Function JadwalPerjalananSettings(ByVal KodePerjalanan As String,
                                             ByVal UserId As String,
                                             Authentication As String,
                                             Code As String) As JadwalPerjalananSettings Implements _
    I_BRIVETROService.JadwalPerjalananSettings
        ' This object is returned with only its default values when authentication fails, the trip
        ' is not found or its route is not found.
        Dim message1 As New JadwalPerjalananSettings
        Dim UserLogins As New Security_WebUser(Common.ConnectionString)
        ' This is the same credential gate as JadwalPerjalanan. Row is only read after
        ' GetDataByKey succeeds.
        If Code = CommonCode._ApiKey AndAlso UserLogins.GetDataByKey(UserId).IsHasResult AndAlso
            Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong) _
            .Replace(CommonCode._Spasi, CommonCode._StringKosong) =
            UserLogins.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong) _
            .Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso
            (UserLogins.Row.Suspended = CommonCode._No And
            UserLogins.Row.Active = CommonCode._Yes) Then
            Dim _kode_agen As String = UserLogins.Row.EmployeeCode
            Dim _KodeRute As String = CommonCode._StringKosong
            ' Quotes are doubled because this code is placed inside quoted filter strings in
            ' several queries below.
            Dim _KodePerjalanan As String = Replace(KodePerjalanan, "'", "''")

            ' Each wrapper holds the result of its last GetData* call in Row or Rows. Code that
            ' reuses a wrapper, such as dtKota, dtPlotting or dtTiket, reads whatever the most
            ' recent call loaded.
            Dim dvJadwal As New View_Jadwal(Common.ConnectionString)
            Dim dtRuteLayanan As New Administration_RuteLayanan(Common.ConnectionString)
            Dim dtRuteLayananPickup As New Administration_RuteLayanan_Pickup(Common.ConnectionString)
            Dim dtRuteLayananDestination As New Administration_RuteLayanan_Destination(Common.ConnectionString)
            Dim dtPickupPoint As New Administration_PickupPoint(Common.ConnectionString)
            Dim dtDestinationPoint As New Administration_DestinationPoint(Common.ConnectionString)
            Dim dtPlotting As New Process_Plotting(Common.ConnectionString)
            Dim dtPlottingSeat As New Process_PlottingSeat(Common.ConnectionString)
            Dim dtTiket As New Process_Tiket(Common.ConnectionString)
            Dim dtBus As New Administration_Bus(Common.ConnectionString)
            Dim dtPlottingKuotaTiket As New Process_PlottingKuota(Common.ConnectionString)
            Dim dtKota As New Administration_City(Common.ConnectionString)
            Dim listRuteLayananPickup As New List(Of RuteLayananPickup)
            Dim listRuteLayananDestination As New List(Of RuteLayananDestination)
            ' listAllSeatBus maps a seat number to itself and acts as a set of free seats. Seats
            ' are added from capacity or plotting and removed for other agents' plots and sold
            ' tickets. Its values become AvailableNumber.
            Dim listAvailableSeat As New List(Of String)
            Dim listAllSeatBus As New Dictionary(Of String, String)

            ' The whole settings result depends on finding the trip in the schedule view. Without
            ' a match, message1 keeps its defaults.
            If dvJadwal.GetDataFilter(String.Format("KodePerjalanan='{0}'", _KodePerjalanan)).IsHasResult Then
                _KodeRute = dvJadwal.Row.KodeRute
                message1.KodePerjalanan = dvJadwal.Row.KodePerjalanan
                message1.KodeRute = dvJadwal.Row.KodeRute

                ' Harga and PotonganHarga are read through .Value and turned into strings with
                ' CDbl(...).ToString, which follows the current culture's number format.
                message1.HargaRekomendasi = CDbl(dvJadwal.Row.Harga.Value).ToString
                message1.PotonganHarga = CDbl(dvJadwal.Row.PotonganHarga.Value).ToString
                message1.BasedPrice = dvJadwal.Row.BasedPrice

                ' Pickups, destinations, seats and quota are filled only when the trip's route
                ' exists.
                If dtRuteLayanan.GetDataByKey(dvJadwal.Row.KodeRute).IsHasResult Then
                    ' Trip codes starting with "BJR" skip the per-route pickup table. They get one
                    ' pickup built from the route's origin city, with sequence "1", discount "0"
                    ' and an empty KodeRutePickup.
                    If dvJadwal.Row.KodePerjalanan Like "BJR*" Then
                        Dim p As RuteLayananPickup = New RuteLayananPickup()
                        p.KodeRutePickup = ""
                        p.KodeRute = dvJadwal.Row.KodeRute
                        p.KodePickup = dtRuteLayanan.Row.Origin
                        p.NoUrutan = "1"
                        p.PotonganHarga = "0"
                        ' The name and blank contact fields are set only when the city is found.
                        ' Otherwise the pickup is still added, with those fields left at their
                        ' defaults.
                        If dtKota.GetDataByKey(dtRuteLayanan.Row.Origin).IsHasResult Then
                            p.PickupPoint = dtKota.Row.NamaKota
                            p.AlamatPickupPoint = ""
                            p.DetailKontak = ""
                            p.NamaPIC = ""
                        End If
                        listRuteLayananPickup.Add(p)
                    Else
                        ' "order by NoUrutan" is appended to the filter text so pickups come back
                        ' in route sequence. The list keeps that order.
                        If dtRuteLayananPickup.GetDataFilter(String.Format("KodeRute = '{0}' order by NoUrutan",
                                                                           dtRuteLayanan.Row.KodeRute)).IsHasResult _
                            Then
                            For Each dtRuteLayananPickup_Row As Administration_RuteLayanan_PickupRow In _
                                dtRuteLayananPickup.Rows
                                Dim rutelayananPickup As New RuteLayananPickup
                                rutelayananPickup.KodeRutePickup = dtRuteLayananPickup_Row.KodeRutePickup
                                rutelayananPickup.KodeRute = dtRuteLayananPickup_Row.KodeRute
                                rutelayananPickup.KodePickup = dtRuteLayananPickup_Row.KodePickup
                                rutelayananPickup.NoUrutan = dtRuteLayananPickup_Row.NoUrutan
                                ' The discount per pickup is read through .Value and converted to
                                ' a string the same way as the trip price.
                                rutelayananPickup.PotonganHarga = CDbl(dtRuteLayananPickup_Row.PotonganHarga.Value).ToString
                                ' The pickup point's descriptive fields come from a separate
                                ' lookup by KodePickup. A missing point leaves them unset but
                                ' still adds the entry.
                                If dtPickupPoint.GetDataByKey(dtRuteLayananPickup_Row.KodePickup).IsHasResult Then
                                    rutelayananPickup.PickupPoint = dtPickupPoint.Row.PickupPoint
                                    rutelayananPickup.AlamatPickupPoint = dtPickupPoint.Row.AlamatPickupPoint
                                    rutelayananPickup.DetailKontak = dtPickupPoint.Row.DetailKontak
                                    rutelayananPickup.NamaPIC = dtPickupPoint.Row.NamaPIC
                                End If
                                listRuteLayananPickup.Add(rutelayananPickup)
                            Next
                        End If
                    End If

                    ' "BJR" trips also get one destination, built from the route's destination
                    ' city on the same pattern as the pickup above.
                    If dvJadwal.Row.KodePerjalanan Like "BJR*" Then
                        Dim p As RuteLayananDestination = New RuteLayananDestination()
                        p.KodeRuteDestinasi = ""
                        p.KodeRute = dvJadwal.Row.KodeRute
                        p.KodeDestinasi = dtRuteLayanan.Row.Destination
                        p.NoUrutan = "1"
                        p.PotonganHarga = "0"
                        If dtKota.GetDataByKey(dtRuteLayanan.Row.Destination).IsHasResult Then
                            p.DestinationPoint = dtKota.Row.NamaKota
                            p.AlamatDestinationPoint = ""
                            p.DetailKontak = ""
                            p.NamaPIC = ""
                        End If
                        listRuteLayananDestination.Add(p)

                    ElseIf dtRuteLayananDestination _
                        .GetDataFilter(String.Format("KodeRute = '{0}' order by NoUrutan",
                                                     dtRuteLayanan.Row.KodeRute)).IsHasResult Then
                        ' i counts only the destinations copied into the pickup list, and it grows
                        ' only inside the ShortTrip branch.
                        Dim i As Integer = 0
                        For Each dtRuteLayananDestination_Row As Administration_RuteLayanan_DestinationRow In _
                            dtRuteLayananDestination.Rows
                            ' On a ShortTrip "Yes" route, every destination except the last is
                            ' also offered as a pickup. For destinations A, B, C, the pickups A
                            ' and B are appended after the regular pickups, while all three remain
                            ' destinations.
                            If dtRuteLayanan.Row.ShortTrip = "Yes" Then
                                If i < dtRuteLayananDestination.Rows.Count - 1 Then
                                    Dim rutelayananDestinationPickup As New RuteLayananPickup
                                    ' The destination's own key fills the pickup key fields, so
                                    ' these pickups carry KodeRuteDestinasi values rather than
                                    ' pickup codes.
                                    rutelayananDestinationPickup.KodeRutePickup = dtRuteLayananDestination_Row.KodeRuteDestinasi
                                    rutelayananDestinationPickup.KodeRute = dtRuteLayananDestination_Row.KodeRute
                                    rutelayananDestinationPickup.KodePickup = dtRuteLayananDestination_Row.KodeDestinasi
                                    rutelayananDestinationPickup.NoUrutan = dtRuteLayananDestination_Row.NoUrutan
                                    rutelayananDestinationPickup.PotonganHarga =
                                        CDbl(dtRuteLayananDestination_Row.PotonganHarga.Value).ToString
                                    If dtDestinationPoint.GetDataByKey(
                                        dtRuteLayananDestination_Row.KodeDestinasi).IsHasResult Then
                                        rutelayananDestinationPickup.PickupPoint =
                                            dtDestinationPoint.Row.DestinationPoint
                                        rutelayananDestinationPickup.AlamatPickupPoint =
                                            dtDestinationPoint.Row.AlamatDestinationPoint
                                        rutelayananDestinationPickup.DetailKontak =
                                            dtDestinationPoint.Row.DetailKontak
                                        rutelayananDestinationPickup.NamaPIC = dtDestinationPoint.Row.NamaPIC
                                    End If
                                    listRuteLayananPickup.Add(rutelayananDestinationPickup)
                                    i += 1
                                End If
                            End If

                            ' Every destination row is added as a destination, whether or not it
                            ' was also copied into the pickups.
                            Dim rutelayananDestination As New RuteLayananDestination
                            rutelayananDestination.KodeRuteDestinasi = dtRuteLayananDestination_Row.KodeRuteDestinasi
                            rutelayananDestination.KodeRute = dtRuteLayananDestination_Row.KodeRute
                            rutelayananDestination.KodeDestinasi = dtRuteLayananDestination_Row.KodeDestinasi
                            rutelayananDestination.NoUrutan = dtRuteLayananDestination_Row.NoUrutan
                            rutelayananDestination.PotonganHarga =
                                CDbl(dtRuteLayananDestination_Row.PotonganHarga.Value).ToString
                            ' The destination point is looked up again here, so these fields do
                            ' not depend on the ShortTrip branch having run.
                            If dtDestinationPoint.GetDataByKey(
                                dtRuteLayananDestination_Row.KodeDestinasi).IsHasResult Then
                                rutelayananDestination.DestinationPoint = dtDestinationPoint.Row.DestinationPoint
                                rutelayananDestination.AlamatDestinationPoint =
                                    dtDestinationPoint.Row.AlamatDestinationPoint
                                rutelayananDestination.DetailKontak = dtDestinationPoint.Row.DetailKontak
                                rutelayananDestination.NamaPIC = dtDestinationPoint.Row.NamaPIC
                            End If
                            listRuteLayananDestination.Add(rutelayananDestination)
                        Next
                    End If

                    message1.RLPickup = listRuteLayananPickup
                    message1.RLDestination = listRuteLayananDestination

                    message1.ShortTrip = dtRuteLayanan.Row.ShortTrip
                    ' The defaults "9999" and an empty message stand when no quota record applies
                    ' to this agent. The quota branch below overwrites both.
                    message1.MessageKuota = CommonCode._StringKosong
                    message1.Kuota = "9999"

                    '-----------------------------------------------------------
                    '  Start Kode Plotting dan Tempat Duduk Berdasarkan Bangku
                    '-----------------------------------------------------------
                    Dim _KodeTipeBus As String = dtRuteLayanan.Row.KodeTipeBus
                    ' The first branch applies when the agent has a quota record for this schedule
                    ' that covers the departure date. Style 112 renders the SQL dates as yyyyMMdd,
                    ' so the string comparison is a date comparison and both ends are inclusive.
                    If dtPlottingKuotaTiket.GetDataFilterTopN(
                        String.Format(
                            "KodeAgen = '{0}' and KodeJadwal = '{1}' and convert(varchar(20), TanggalMulai, 112) <= '{2}' and convert(varchar(20), TanggalBerakhir, 112) >= '{2}'",
                            _kode_agen, _KodePerjalanan, dvJadwal.Row.WaktuKeberangkatan.Value.ToString("yyyyMMdd")), 1).IsHasResult Then
                        ' The starting seat set is every number from 1 to the passenger capacity
                        ' of the first bus found for the route's bus type. Capacity 40 gives keys
                        ' "1" to "40". If no bus is found, the set stays empty.
                        If dtBus.GetDataFilterTopN(String.Format("KodeTipeBus = '{0}'", _KodeTipeBus), 1).IsHasResult Then
                            For i As Integer = 1 To dtBus.Row.KapasitasPenumpang
                                ' Under implicit conversion, the integer i becomes the string key
                                ' and the string value.
                                listAllSeatBus.Add(i, i)
                            Next
                        End If

                        ' Seats plotted to other agents (KodeAgen <> this agent) for plots
                        ' covering the departure date are taken out of the set.
                        If dtPlotting.GetDataFilter(
                            String.Format(
                                "KodeJadwal = '{0}' and convert(varchar(20), TanggalMulai, 112) <= '{1}' and convert(varchar(20), TanggalBerakhir, 112) >= '{1}' and KodeAgen <> '{2}'",
                                _KodePerjalanan, dvJadwal.Row.WaktuKeberangkatan.Value.ToString("yyyyMMdd"), _kode_agen)).
                            IsHasResult Then
                            For Each dtPlotting_Row As Process_PlottingRow In dtPlotting.Rows
                                If dtPlottingSeat.
                                   GetDataFilter(String.Format("KodePlotting = '{0}'", dtPlotting_Row.KodePlotting)
                                                 ).IsHasResult Then
                                    For Each dtPlottingSeat_Row As Process_PlottingSeatRow In dtPlottingSeat.Rows
                                        ' For these two bus types, the seat label loses its first
                                        ' character and is mapped through GetNoBangkuBus. Other
                                        ' types keep only the digits of the label. The label must
                                        ' have at least one character, or Substring(1) throws.
                                        If _KodeTipeBus = "EDD-36" Or _KodeTipeBus = "EXE-20" Then
                                            ' Dictionary.Remove returns False without error when
                                            ' the seat is not in the set, so plots naming seats
                                            ' beyond the bus capacity are simply ignored.
                                            listAllSeatBus.Remove(GetNoBangkuBus(_KodeTipeBus,
                                                                                 dtPlottingSeat_Row.NoBangku.
                                                                                     Substring(1), False))
                                        Else
                                            listAllSeatBus.Remove(RemoveNonNumericCharacters(
                                                dtPlottingSeat_Row.NoBangku))
                                        End If
                                    Next
                                End If
                            Next
                        End If

                        Dim JumlahTiketMax As Integer = dtPlottingKuotaTiket.Row.JumlahTiketMax
                        Dim JumlahTiketTerjual As Integer = 0
                        Dim JumlahTiketTTerakhir As Integer = 0

                        ' A separate runner counts this agent's tickets on this trip, counting
                        ' only rows whose KodeTiket differs from NomorBangku.
                        Dim SelectScript As New SqlRunnerEngine(Common.ConnectionString)
                        SelectScript.SelectScript(
                            String _
                                .Format(
                                    "select count(KodeTiket) as Total from Process_Tiket where KodePerjalanan = '{0}' and KodeAgen = '{1}' AND KodeTiket<>NomorBangku",
                                    _KodePerjalanan, _kode_agen))

                        If SelectScript.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                            ' If the count query returns no row, sold stays 0 and the remaining
                            ' quota equals the maximum.
                            JumlahTiketTerjual = SelectScript.RunnerDataSet.Tables(0).Rows(0)("Total")
                        End If

                        ' Remaining quota is max minus sold, e.g. 20 - 5 = 15. Nothing stops it
                        ' from going below zero when sold exceeds the maximum.
                        JumlahTiketTTerakhir = JumlahTiketMax - JumlahTiketTerjual

                        ' The two-line quota message is joined with vbCrLf. Kuota carries the same
                        ' remaining number as a string.
                        message1.MessageKuota = String.Format("Maksimal kuota : {0}", JumlahTiketMax) & vbCrLf &
                                                String.Format("Kuota terakhir yang tersedia: {0}", JumlahTiketTTerakhir)
                        message1.Kuota = CStr(JumlahTiketTTerakhir)
                    Else
                        ' The second branch applies when there is no quota record but the agent
                        ' has its own plot covering the departure date. Then the set starts empty
                        ' and holds only that plot's seats.
                        If dtPlotting.GetDataFilterTopN(
                            String.Format(
                                "KodeAgen = '{0}' and KodeJadwal = '{1}' and convert(varchar(20), TanggalMulai, 112) <= '{2}' and convert(varchar(20), TanggalBerakhir, 112) >= '{2}'",
                                _kode_agen, _KodePerjalanan, dvJadwal.Row.WaktuKeberangkatan.Value.ToString("yyyyMMdd")
                                ), 1).IsHasResult Then
                            If dtPlottingSeat.GetDataFilter(
                                String.Format("KodePlotting = '{0}'", dtPlotting.Row.KodePlotting)).IsHasResult Then
                                For Each dtPlottingSeat_Row As Process_PlottingSeatRow In dtPlottingSeat.Rows
                                    If _KodeTipeBus = "EDD-36" Or _KodeTipeBus = "EXE-20" Then
                                        ' The same label is used as both key and value.
                                        ' Dictionary.Add throws on a repeated key, so each seat
                                        ' may appear only once per plot.
                                        listAllSeatBus.Add(GetNoBangkuBus(_KodeTipeBus, dtPlottingSeat_Row.NoBangku.Substring(1), False),
                                                           GetNoBangkuBus(_KodeTipeBus, dtPlottingSeat_Row.NoBangku.Substring(1), False))
                                    Else
                                        listAllSeatBus.Add(RemoveNonNumericCharacters(dtPlottingSeat_Row.NoBangku),
                                                           RemoveNonNumericCharacters(dtPlottingSeat_Row.NoBangku))
                                    End If
                                Next
                            End If
                        Else
                            ' The third branch applies when there is neither a quota nor an own
                            ' plot. It takes full capacity minus seats plotted to other agents,
                            ' the same as the first branch but without a quota message.
                            If dtBus.GetDataFilterTopN(String.Format("KodeTipeBus = '{0}'", _KodeTipeBus), 1).IsHasResult _
                                Then
                                For i As Integer = 1 To dtBus.Row.KapasitasPenumpang
                                    listAllSeatBus.Add(i, i)
                                Next
                            End If

                            If dtPlotting.GetDataFilter(
                                String.Format(
                                    "KodeJadwal = '{0}' and convert(varchar(20), TanggalMulai, 112) <= '{1}' and convert(varchar(20), TanggalBerakhir, 112) >= '{1}' and KodeAgen <> '{2}'",
                                    _KodePerjalanan, dvJadwal.Row.WaktuKeberangkatan.Value.ToString("yyyyMMdd"),
                                    _kode_agen)).IsHasResult Then
                                For Each dtPlotting_Row As Process_PlottingRow In dtPlotting.Rows
                                    If dtPlottingSeat.
                                       GetDataFilter(
                                           String.Format("KodePlotting = '{0}'", dtPlotting_Row.KodePlotting)
                                       ).IsHasResult Then
                                        For Each dtPlottingSeat_Row As Process_PlottingSeatRow In _
                                            dtPlottingSeat.Rows
                                            If _KodeTipeBus = "EDD-36" Or _KodeTipeBus = "EXE-20" Then
                                                listAllSeatBus.Remove(GetNoBangkuBus(_KodeTipeBus,
                                                                                     dtPlottingSeat_Row.NoBangku.
                                                                                         Substring(1), False))
                                            Else
                                                listAllSeatBus.Remove(
                                                    RemoveNonNumericCharacters(dtPlottingSeat_Row.NoBangku))
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        End If
                    End If
                    '-----------------------------------------------------------
                    '  End Kode Plotting dan Tempat Duduk Berdasarkan Bangku
                    '-----------------------------------------------------------

                    'GetDataTiket berdasarkan kode perjalanan
                    If dtTiket.GetDataFilter(String.Format("KodePerjalanan = '{0}'", _KodePerjalanan)).IsHasResult _
                        Then
                        For Each dtTiket_Row As Process_TiketRow In dtTiket.Rows
                            ' For the two special bus types, every ticket's seat label goes
                            ' through GetNoBangkuBus. For other types, tickets whose NomorBangku
                            ' starts with "STAND" in any letter case are skipped, because they are
                            ' counted as standing places below.
                            If _KodeTipeBus = "EDD-36" Or _KodeTipeBus = "EXE-20" Then
                                listAllSeatBus.Remove(GetNoBangkuBus(_KodeTipeBus, dtTiket_Row.NomorBangku.Substring(1), False))
                            ElseIf Not dtTiket_Row.NomorBangku.StartsWith("STAND", StringComparison.OrdinalIgnoreCase) Then
                                listAllSeatBus.Remove(RemoveNonNumericCharacters(dtTiket_Row.NomorBangku))
                            End If
                        Next
                    End If
                    ' Each value is converted to Integer and back to a string, so a value such as
                    ' "07" is listed as "7". The order follows the dictionary's enumeration.
                    For Each i As Integer In listAllSeatBus.Values
                        listAvailableSeat.Add(i.ToString)
                    Next
                    message1.AvailableNumber = listAvailableSeat

                    'available Bangku Stand
                    Dim MaxNomorBangku As Integer = 10
                    Dim countNomorBangku As Integer = 0
                    Dim _NumberIsAvailable As Integer = 0
                    ' dtTiket is refilled with only the trip's STAND tickets. Their count is
                    ' subtracted from 10, e.g. 3 sold gives "7". When none are sold, the count
                    ' stays 0 and the result is "10".
                    If dtTiket.GetDataFilter(String.Format("NomorBangku LIKE 'STAND%' AND KodePerjalanan = '{0}'", _KodePerjalanan)).
                        IsHasResult Then
                        countNomorBangku = dtTiket.Rows.Count
                    End If
                    _NumberIsAvailable = MaxNomorBangku - countNomorBangku
                    message1.AvailableStand = _NumberIsAvailable.ToString
                End If
            End If
        End If

        ' Callers receive a partly filled object whenever a check above fails. Fields not reached
        ' keep their defaults.
        Return message1

    End Function

#End Region

End Class
