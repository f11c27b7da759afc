Imports System.Globalization
Partial Public Class Service1
    Implements I_BRIVETROService

#Region "Proses Tiket"

    ''' <summary>
    ''' Books one ticket per entry in SeatNumberList, taking the name and phone at the same index
    ''' from NamaList and NoHPList, so those lists must be at least as long as the seat list. Result
    ''' is _Failed when the checks fail or a whole-request rule rejects the booking. Otherwise it is
    ''' _Success with per-seat counts even if every insert failed, so callers must read
    ''' TotalSuccess, TotalFailed and DaftarBangkuSoldOut.
    ''' </summary>
    Public Function BeliTiket(p_ As BeliTiket) As BeliTiketExecution Implements I_BRIVETROService.BeliTiket

        Dim _result As BeliTiketExecution = New BeliTiketExecution

        _result.Result = _Failed

        Dim __User As New Security_WebUser(ConnectionString)

        If p_.Code = _ApiKey _
        AndAlso __User.GetDataByKey(p_.UserId).IsHasResult _
        AndAlso p_.Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = __User.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) _
        AndAlso (__User.Row.Suspended = _No And __User.Row.Active = _Yes) Then

            ' The id-ID culture is used only to format departure dates in the returned ticket
            ' information.
            Dim _idIDCulture As New CultureInfo("id-ID")
            Dim _userEmployee As String = __User.Row.EmployeeCode
            Dim _beliTiketInfoList As New List(Of BeliTiketInformation)
            Dim __View_Jadwal As New View_Jadwal(ConnectionString)
            Dim __Administration_RuteLayanan As New Administration_RuteLayanan(ConnectionString)
            Dim __Administration_PickupPoint As New Administration_PickupPoint(ConnectionString)
            Dim __Administration_DestinationPoint As New Administration_DestinationPoint(ConnectionString)
            Dim __Security_AppConfig As New Security_AppConfig(ConnectionString)
            Dim __Administration_City As New Administration_City(ConnectionString)

            Dim __Process_Tiket As New Process_Tiket(ConnectionString)
            Dim __View_Jadwal_sa As New View_Jadwal(ConnectionString)
            Dim __Administration_Bus_sa As New Administration_Bus(ConnectionString)

            'Variable to insert Ticket
            Dim _KodeBangkuBus As String = _StringKosong
            Dim _KodePickup As String = _StringKosong
            Dim _KodeDestinasi As String = _StringKosong
            Dim _KodeDestinasiForTTPG As String = _StringKosong
            Dim _WaktuAsal As String = _StringKosong
            Dim _Jam As String = _StringKosong
            Dim _OriginCity As String = _StringKosong
            Dim _DestinationCity As String = _StringKosong
            Dim _KodeRuteLayanan As String = _StringKosong

            ' The trip and route supply the seat prefix, the departure date and time strings sent
            ' to the gates, and the origin and destination city names. If either row is missing,
            ' every requested seat is counted as failed and nothing is inserted.
            If __View_Jadwal.GetDataFilter(String.Format("KodePerjalanan='{0}'", Replace(p_.KodePerjalanan, "'", "''"))).IsHasResult _
            AndAlso __Administration_RuteLayanan.GetDataByKey(__View_Jadwal.Row.KodeRute).IsHasResult Then
                _KodeBangkuBus = GetKodeBangkuBus(__Administration_RuteLayanan.Row.KodeTipeBus)

                _WaktuAsal = __View_Jadwal.Row.WaktuKeberangkatan.Value.ToString("yyyy-MM-dd")
                _Jam = __View_Jadwal.Row.WaktuKeberangkatan.Value.ToString("HH:mm:ss")
                _KodeRuteLayanan = __View_Jadwal.Row.KodeRute

                ' The same city object serves both lookups, so each Row is read before the next
                ' lookup replaces it. A missing city leaves its name empty.
                If __Administration_City.GetDataByKey(__Administration_RuteLayanan.Row.Origin).IsHasResult Then
                    _OriginCity = __Administration_City.Row.NamaKota
                End If
                If __Administration_City.GetDataByKey(__Administration_RuteLayanan.Row.Destination).IsHasResult Then
                    _DestinationCity = __Administration_City.Row.NamaKota
                End If
            Else
                _result.TotalFailed = p_.SeatNumberList.Count

                Return _result
            End If

            'assign Kode Pickup point for Pulo gebang
            If __Administration_PickupPoint.GetDataFilter("PickupPoint = 'PULO GEBANG'").IsHasResult Then
                _KodePickup = __Administration_PickupPoint.Row.KodePickup
            End If

            'assign Kode Destination Point for Pulo gebang
            If __Administration_DestinationPoint.GetDataFilter("DestinationPoint = 'PULO GEBANG'").IsHasResult Then
                _KodeDestinasi = __Administration_DestinationPoint.Row.KodeDestinasi
            End If
            ' The destination object is reused here. The point name of the requested destination
            ' is what the TTPG gate receives, and _KodeDestinasi was already read before this
            ' lookup.
            If __Administration_DestinationPoint.GetDataByKey(p_.KodeDestinasi).IsHasResult Then
                _KodeDestinasiForTTPG = __Administration_DestinationPoint.Row.DestinationPoint
            End If

            'Process Insert Ticket
            Dim _logCounter As Integer = 0
            Dim _logCounterUnSuccess As Integer = 0
            Dim jumlahBangkuStanding As Integer = 0

            'get list seat available
            Dim _daftarBangkuSoldOut As List(Of String) = New List(Of String)
            Dim __Process_Tiket_sa As New Process_Tiket(ConnectionString)
            ' Counts the standing tickets already sold on the trip. Standing places are capped at
            ' 10 per trip.
            If __Process_Tiket_sa.GetDataFilter(String.Format("KodePerjalanan='{0}' AND NomorBangku LIKE 'STAND%' ORDER BY NomorBangku DESC", Replace(p_.KodePerjalanan, "'", "''"))).IsHasResult Then
                jumlahBangkuStanding = __Process_Tiket_sa.Rows.Count
            End If

            If (p_.SeatNumberList.Any(Function(x) x.Contains("STAND"))) Then
                If jumlahBangkuStanding = 10 Then
                    _result.Result = _Failed & ", Sorry, ticket(s) for standing has sold out."
                    _result.TotalFailed = p_.SeatNumberList.Count

                    Return _result
                Else
                    ' Example: with 7 standing tickets sold and 4 requested, 7 + 4 = 11 > 10, so
                    ' the whole request fails with "only 3 ticket(s)" and no seat in it is booked.
                    If (jumlahBangkuStanding + p_.SeatNumberList.Where(Function(x) x.Contains("STAND")).Count) > 10 Then
                        _result.Result = _Failed & ", Sorry, only " & (10 - jumlahBangkuStanding) & " ticket(s) for standing available."
                        _result.TotalFailed = p_.SeatNumberList.Count

                        Return _result
                    End If
                End If

            End If

            ' A name containing an apostrophe rejects the whole request before any insert.
            If (p_.NamaList IsNot Nothing AndAlso p_.NamaList.ToArray.Any(Function(x) x IsNot Nothing AndAlso x.Contains("'"))) Then
                _result.Result = _Failed & ", Sorry, passsenger name contains apostrophe (') symbol."
                _result.TotalFailed = p_.SeatNumberList.Count

                Return _result
            Else

                ' Each seat is handled on its own. A failed insert does not stop the loop; it is
                ' recorded in DaftarBangkuSoldOut.
                For i = 0 To p_.SeatNumberList.Count - 1
                    Dim _newKodeTiketCP As String = ""
                    ' The ticket code prefix depends on the trip code: "KT" for trips starting
                    ' with "BS", "KTJR" for "BJR", and empty otherwise. The year and month (yyMM)
                    ' follow the prefix.
                    If p_.KodePerjalanan Like "BS*" Then
                        _newKodeTiketCP = "KT"
                    ElseIf p_.KodePerjalanan Like "BJR*" Then
                        _newKodeTiketCP = "KTJR"
                    End If

                    Dim _newKodeTiket As String = String.Format("{0}{1}", _newKodeTiketCP, DateTime.Now.ToString("yyMM"))
                    Dim _newKodeTiketLast As String = _StringKosong

                    ' The next serial is the last 5-digit serial under this prefix plus one,
                    ' padded to 5 digits. Mid starts just after the prefix and yyMM: at 7 for "KT"
                    ' and at 9 for "KTJR". Example: a last code "KTyyMM00041…" gives 00041 + 1 =
                    ' "00042". With no earlier code the serial is "00001". Because this query runs
                    ' inside the loop after the previous insert, seats in one request get
                    ' consecutive serials. For other trip prefixes, the code stays empty when a
                    ' match exists.
                    If __Process_Tiket_sa.GetDataFilterTopN(String.Format("KodeTiket like '{0}%' order by KodeTiket desc", _newKodeTiket), 1).IsHasResult Then
                        If p_.KodePerjalanan Like "BS*" Then
                            _newKodeTiketLast = _newKodeTiket + (CInt(Mid(__Process_Tiket_sa.Row.KodeTiket, 7, 5)) + 1).ToString.PadLeft(5, "0"c)
                        ElseIf p_.KodePerjalanan Like "BJR*" Then
                            _newKodeTiketLast = _newKodeTiket + (CInt(Mid(__Process_Tiket_sa.Row.KodeTiket, 9, 5)) + 1).ToString.PadLeft(5, "0"c)
                        End If
                    Else
                        _newKodeTiketLast = _newKodeTiket + "00001"
                    End If

                    ' The full ticket code is the serial code, then the last 4 characters of the
                    ' trip code, then the character code of the seat prefix's first letter, then
                    ' the seat number as sent.
                    Dim kodeTiket As String = _newKodeTiketLast + Right(p_.KodePerjalanan, 4) + Asc(_KodeBangkuBus).ToString + p_.SeatNumberList(i)

                    'change nomor bangku jika stand
                    Dim nomorBangku As String = ""
                    ' Standing places keep their "STAND" name. Numbered seats are stored with the
                    ' bus seat prefix, as SeatSettings and CheckSeatNumbers expect.
                    If p_.SeatNumberList(i) Like "STAND*" Then
                        nomorBangku = p_.SeatNumberList(i)
                    Else
                        nomorBangku = String.Format("{0}{1}", _KodeBangkuBus, p_.SeatNumberList(i))
                    End If

                    ' A fresh table object is used for the insert, so the row read by the serial
                    ' query is not carried into it.
                    __Process_Tiket_sa = New Process_Tiket(ConnectionString)
                    ' This changes the request object itself, so the value holds for every
                    ' remaining seat.
                    If p_.IdMenuMakanan = 0 Then
                        p_.IdMenuMakanan = Nothing
                    End If

                    ' The price stays "0" when no matching schedule price row is found.
                    Dim harga_value As String = "0"

                    'cek Harga data exist
                    If (__Administration_RuteLayanan.Row.KodeTipeBus = "EDD-36" Or __Administration_RuteLayanan.Row.KodeTipeBus = "EXE-20") AndAlso Not (p_.SeatNumberList(i) Like "STAND*") Then
                        ' For these two types, the stored seat code comes from GetNoBangkuBus with
                        ' True, as in CheckSeatNumbers.
                        nomorBangku = String.Format("{0}{1}", _KodeBangkuBus, GetNoBangkuBus(__Administration_RuteLayanan.Row.KodeTipeBus, p_.SeatNumberList(i), True))

                        Dim _posisiKursi As String = ""
                        If __Administration_RuteLayanan.Row.KodeTipeBus = "EDD-36" Then
                            ' Seat numbers are compared as numbers through implicit conversion. On
                            ' EDD-36, seats 5 to 32 are REGULER, seats 1 to 4 and 33 to 34 are
                            ' EXECUTIVE, and any other seat is SLEEPER; EXE-20 is all SLEEPER. For
                            ' example, "33" gives EXECUTIVE and "35" gives SLEEPER.
                            If p_.SeatNumberList(i) >= 5 And p_.SeatNumberList(i) <= 32 Then
                                _posisiKursi = "REGULER"
                            ElseIf (p_.SeatNumberList(i) >= 1 And p_.SeatNumberList(i) <= 4) Or p_.SeatNumberList(i) = 33 Or p_.SeatNumberList(i) = 34 Then
                                _posisiKursi = "EXECUTIVE"
                            Else
                                _posisiKursi = "SLEEPER"
                            End If
                        Else
                            _posisiKursi = "SLEEPER"
                        End If
                        Dim __ViewSchedulePrice As New ViewSchedulePrice(ConnectionString)
                        ' For "DP" pickups, the price lookup runs only when the route has at least
                        ' one pickup row. The price itself is queried with the requested pickup
                        ' code.
                        If p_.KodePickup Like "DP*" Then
                            Dim _Administration_RuteLayanan_Pickup As New Administration_RuteLayanan_Pickup(ConnectionString)
                            If _Administration_RuteLayanan_Pickup.GetDataFilterTopN(String.Format("KodeRute = '{0}' order by NoUrutan Desc", _KodeRuteLayanan), 1).IsHasResult Then
                                If __ViewSchedulePrice.GetDataFilter(String.Format("KodePerjalanan='{0}' and TipeBangku='{1}' And KodePickup='{2}' And KodeDestinasi='{3}'", Replace(p_.KodePerjalanan, "'", "''"), _posisiKursi, Replace(p_.KodePickup, "'", "''"), Replace(p_.KodeDestinasi, "'", "''"))).IsHasResult Then
                                    harga_value = Convert.ToDouble(__ViewSchedulePrice.Row.Harga.Value).ToString()
                                End If
                            End If
                        Else
                            If __ViewSchedulePrice.GetDataFilter(String.Format("KodePerjalanan='{0}' and TipeBangku='{1}' And KodePickup='{2}' And KodeDestinasi='{3}'", Replace(p_.KodePerjalanan, "'", "''"), _posisiKursi, Replace(p_.KodePickup, "'", "''"), Replace(p_.KodeDestinasi, "'", "''"))).IsHasResult Then
                                harga_value = Convert.ToDouble(__ViewSchedulePrice.Row.Harga.Value).ToString()
                            End If
                        End If
                    ElseIf (__Administration_RuteLayanan.Row.KodeTipeBus = "ESC-26") Then
                        Dim _posisiKursi As String = ""
                        ' ESC-26: seats up to 9 are REGULER and higher numbers are SLEEPER. For
                        ' example, "9" gives REGULER and "10" gives SLEEPER.
                        If p_.SeatNumberList(i) <= 9 Then
                            _posisiKursi = "REGULER"
                        Else
                            _posisiKursi = "SLEEPER"
                        End If

                        Dim __ViewSchedulePrice As New ViewSchedulePrice(ConnectionString)
                        If p_.KodePickup Like "DP*" Then
                            Dim _Administration_RuteLayanan_Pickup As New Administration_RuteLayanan_Pickup(ConnectionString)
                            If _Administration_RuteLayanan_Pickup.GetDataFilterTopN(String.Format("KodeRute = '{0}' order by NoUrutan Desc", _KodeRuteLayanan), 1).IsHasResult Then
                                If __ViewSchedulePrice.GetDataFilter(String.Format("KodePerjalanan='{0}' and TipeBangku='{1}' And KodePickup='{2}' And KodeDestinasi='{3}'", Replace(p_.KodePerjalanan, "'", "''"), _posisiKursi, Replace(p_.KodePickup, "'", "''"), Replace(p_.KodeDestinasi, "'", "''"))).IsHasResult Then
                                    harga_value = Convert.ToDouble(__ViewSchedulePrice.Row.Harga.Value).ToString()
                                End If
                            End If
                        Else
                            If __ViewSchedulePrice.GetDataFilter(String.Format("KodePerjalanan='{0}' and TipeBangku='{1}' And KodePickup='{2}' And KodeDestinasi='{3}'", Replace(p_.KodePerjalanan, "'", "''"), _posisiKursi, Replace(p_.KodePickup, "'", "''"), Replace(p_.KodeDestinasi, "'", "''"))).IsHasResult Then
                                harga_value = Convert.ToDouble(__ViewSchedulePrice.Row.Harga.Value).ToString()
                            End If
                        End If
                    Else
                        harga_value = p_.Harga
                    End If

                    'do insert ticket
                    Dim __execResult As ExecutionResult = __Process_Tiket_sa.Insert( _
                     kodeTiket, p_.KodePerjalanan, nomorBangku, p_.NamaList(i), p_.NoHPList(i), harga_value, _No, Nothing, Nothing _
                     , p_.KodePickup, p_.KodeDestinasi, _userEmployee, _No, Nothing, Nothing, _No, Nothing, Nothing, _No, p_.UserId, GetDateNow, Nothing, Nothing, Nothing, Nothing _
                     , p_.IdentityNo, p_.IdentityType, p_.IdMenuMakanan, Nothing, Nothing)

                    ' On trips beginning with "BS", each booked seat is also prepared for the
                    ' DIPASS gate. A missing identity number or phone is sent as "-", gender as
                    ' "-" and age as "0".
                    If __execResult.Result = RESULTTYPE.SUCCESS AndAlso p_.KodePerjalanan Like "BS*" Then
                        Dim listPassenger As List(Of DipassPenumpang) = New List(Of DipassPenumpang)
                        Dim _dipassPenumpang As DipassPenumpang = New DipassPenumpang

                        _dipassPenumpang.Pnr = kodeTiket
                        _dipassPenumpang.Nama = p_.NamaList(i)
                        _dipassPenumpang.Nik = IIf(p_.IdentityNo = "", "-", p_.IdentityNo)
                        _dipassPenumpang.Jekel = "-"
                        _dipassPenumpang.Phone = IIf(p_.NoHPList Is Nothing Or p_.NoHPList(i) = "", "-", p_.NoHPList(i))
                        _dipassPenumpang.Umur = "0"
                        _dipassPenumpang.KotaAsal = _OriginCity
                        _dipassPenumpang.KotaTiba = _DestinationCity
                        _dipassPenumpang.WaktuAsal = _WaktuAsal
                        _dipassPenumpang.Jam = _Jam
                        ' For these two bus types the gate receives the seat number in its stored
                        ' form from GetNoBangkuBus with True. Other types send the number as given
                        ' by the caller.
                        If __Administration_RuteLayanan.Row.KodeTipeBus = "EDD-36" Or __Administration_RuteLayanan.Row.KodeTipeBus = "EXE-20" Then
                            _dipassPenumpang.Kursi = GetNoBangkuBus(__Administration_RuteLayanan.Row.KodeTipeBus, p_.SeatNumberList(i), True)
                        Else
                            _dipassPenumpang.Kursi = p_.SeatNumberList(i)
                        End If

                        listPassenger.Add(_dipassPenumpang)

                        ' Posting happens only when AppConfig "Use DIPASS Gate" is "Yes". Any
                        ' exception is swallowed so the booking stands, and DipassResult keeps
                        ' only the last posted seat's response.
                        If __Security_AppConfig.GetDataByKey("Use DIPASS Gate").IsHasResult Then
                            If __Security_AppConfig.Row.ConfigValue = "Yes" Then

                                Try
                                    _result.DipassResult = DipassApi.PostDipass(_dipassPenumpang.Pnr, _dipassPenumpang.Nik,
                                                                          _dipassPenumpang.Nama, _dipassPenumpang.Jekel,
                                                                          _dipassPenumpang.Phone, _dipassPenumpang.WaktuAsal,
                                                                          _dipassPenumpang.Jam, _dipassPenumpang.Kursi,
                                                                          _dipassPenumpang.KotaAsal, _dipassPenumpang.KotaTiba, _dipassPenumpang.Umur)
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End If

                    ' The success count and the follow-up steps run for every successful insert,
                    ' whatever the trip prefix.
                    If __execResult.Result = RESULTTYPE.SUCCESS Then
                        _logCounter += 1

                        ' The phone is saved as a customer only when it is not empty, not _Strip
                        ' or _NolString, and longer than 9 characters. These saved customers are
                        ' what SearchData returns.
                        If p_.NoHPList(i) <> _StringKosong And p_.NoHPList(i) <> _Strip And p_.NoHPList(i) <> _NolString _
                         AndAlso p_.NoHPList(i).Length > 9 Then
                            Dim _InsertToCustomer As New Administration_Customer(ConnectionString)
                            _InsertToCustomer.Insert(Nothing, p_.NamaList(i), p_.NoHPList(i), p_.UserId, GetDateNow, Nothing, Nothing)
                        End If

                        Dim _beliTiketInfo As BeliTiketInformation = New BeliTiketInformation
                        Dim RunnerEngineTicketInfo As SqlRunnerEngine = New SqlRunnerEngine(ConnectionString)

                        ' QueryTicketInformation is a resource query formatted with the escaped
                        ' ticket code. If it returns no row, nothing is added to Information,
                        ' though the seat still counts as successful.
                        RunnerEngineTicketInfo.SelectScript( _
                            String.Format(My.Resources.QueryTicketInformation, Replace(kodeTiket, "'", "''")))

                        If RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                            _beliTiketInfo.KodeTiket = RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("KodeTiket")
                            _beliTiketInfo.NamaPenumpang = RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("NamaPenumpang")
                            _beliTiketInfo.AsalTujuan = RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("AsalTujuan")
                            _beliTiketInfo.PickupPoint = RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("PickupPoint")
                            _beliTiketInfo.WaktuKeberangkatan = _StringKosong

                            If RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("WaktuKeberangkatan") IsNot DBNull.Value Then
                                ' The date part uses id-ID formatting ("dd MMM yyyy", with
                                ' Indonesian month abbreviations), followed by the separate
                                ' JamBerangkat column. The field stays blank when the date is
                                ' null.
                                _beliTiketInfo.WaktuKeberangkatan = CDate(RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("WaktuKeberangkatan")).ToString("dd MMM yyyy", _idIDCulture) + " " & RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("JamBerangkat")
                            End If

                            _beliTiketInfo.NamaTipeBus = RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("NamaTipeBus")
                            If __Administration_RuteLayanan.Row.KodeTipeBus = "EDD-36" Or __Administration_RuteLayanan.Row.KodeTipeBus = "EXE-20" Then
                                ' The seat shown is "STAND" for standing places, the stored code
                                ' without its first character for these two bus types, and only
                                ' the digits otherwise.
                                _beliTiketInfo.NomorBangku = IIf(RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("NomorBangku") Like "STAND*", "STAND",
                                                                         RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("NomorBangku").ToString.Substring(1))
                            Else
                                _beliTiketInfo.NomorBangku = IIf(RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("NomorBangku") Like "STAND*", "STAND",
                                                                         RemoveNonNumericCharacters(RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("NomorBangku")))
                            End If

                            _beliTiketInfo.Harga = RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("Harga")
                            _beliTiketInfo.Catatan = RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("Catatan")
                            _beliTiketInfo.NoPlatKendaraan = RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("NoPlatKendaraan")
                            _beliTiketInfo.DestinationPoint = RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("DestinationPoint")
                            _beliTiketInfo.MenuTitle = RunnerEngineTicketInfo.RunnerDataSet.Tables(0).Rows(0)("JudulMenu")

                            _beliTiketInfoList.Add(_beliTiketInfo)
                        End If

                        ' Tickets that board or alight at PULO GEBANG are posted to the TTPG gate
                        ' when AppConfig "Use Post Gate Pulo Gebang" is "Yes". Exceptions are
                        ' swallowed, and TtpgResult keeps the last response.
                        If (p_.KodePickup = _KodePickup Or p_.KodeDestinasi = _KodeDestinasi) _
                        AndAlso __Security_AppConfig.GetDataByKey("Use Post Gate Pulo Gebang").IsHasResult Then
                            If __Security_AppConfig.Row.ConfigValue = "Yes" Then
                                Try
                                    _result.TtpgResult = SendInformationToTtpgApi(_KodeDestinasiForTTPG, kodeTiket, _
                                                                                         _WaktuAsal, _Jam, p_.NamaList(i))
                                Catch ex As Exception

                                End Try
                            End If
                        End If

                    Else
                        ' On a failed insert, the seat is reported as sold out in the form the
                        ' caller sent it.
                        _logCounterUnSuccess += 1

                        _daftarBangkuSoldOut.Add(p_.SeatNumberList(i))
                    End If
                Next

                ' _Success here means the loop finished, not that any seat was booked.
                _result.Result = _Success
                _result.Information = _beliTiketInfoList
                _result.TotalSuccess = _logCounter
                _result.TotalFailed = _logCounterUnSuccess
                _result.DaftarBangkuSoldOut = _daftarBangkuSoldOut

                Return _result
            End If
        End If

        Return _result

    End Function

    ''' <summary>
    ''' Marks a ticket as scanned once and returns how many tickets on the same trip are now
    ''' scanned. A second scan of the same ticket returns _Failed with a message and changes
    ''' nothing.
    ''' </summary>
    Public Function ScanKonfirmasiTiket(p_ As ScanTiket) As ScanKonfirmasiTiketExecution Implements I_BRIVETROService.ScanKonfirmasiTiket

        Dim _result As ScanKonfirmasiTiketExecution = New ScanKonfirmasiTiketExecution

        _result.Result = _Failed
        _result.Message = _Failed
        _result.TotalScan = 0

        Dim __User As New Security_WebUser(ConnectionString)

        If p_.Code = _ApiKey _
            AndAlso __User.GetDataByKey(p_.UserId).IsHasResult _
            AndAlso p_.Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = __User.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) _
            AndAlso (__User.Row.Suspended = _No And __User.Row.Active = _Yes) Then

            Dim __Process_Tiket As New Process_Tiket(ConnectionString)

            If __Process_Tiket.GetDataFilterTopN(String.Format("KodeTiket = '{0}'", Replace(p_.KodeTiket, "'", "''")), 1).IsHasResult Then
                'validasi jika kode tiket sudah di scan
                If __Process_Tiket.Row.ScanTiket = _Yes Then
                    _result.Result = _Failed
                    _result.Message = String.Format("Tiket : {0} sudah di-scan sebelumnya", p_.KodeTiket)
                Else
                    ' The trip code is read before the table object is replaced, because the new
                    ' instance has no row loaded.
                    Dim nbKodePerjalanan As String = __Process_Tiket.Row.KodePerjalanan

                    __Process_Tiket = New Process_Tiket(ConnectionString)
                    ' Sets the flag, a timestamp in the _yyyyMMddHHmmss format and the scanning
                    ' user. If the update reports no result, the response stays _Failed with
                    ' TotalScan 0.
                    If __Process_Tiket.UpdateFilter(
                        String.Format("KodeTiket = '{0}'", Replace(p_.KodeTiket, "'", "''")) _
                        , String.Format("ScanTiket = '{0}', TanggalScan = '{1}', ScanTiketBy = '{2}'", _Yes, DateTime.Now.ToString(_yyyyMMddHHmmss), Replace(p_.UserId, "'", "''")) _
                        ).IsHasResult Then

                        _result.Result = _Success
                        _result.Message = String.Format("Tiket : {0} sukses dikonfirmasi", p_.KodeTiket)

                        Dim RunnerEngineScanTicket As SqlRunnerEngine = New SqlRunnerEngine(ConnectionString)

                        ' The count covers every ticket on the trip flagged as scanned, including
                        ' this one.
                        RunnerEngineScanTicket.SelectScript( _
                            String.Format("select count(KodeTiket) as TotalScan from Process_Tiket where KodePerjalanan = '{0}' and ScanTiket = '{1}'", Replace(nbKodePerjalanan, "'", "''"), _Yes))

                        If RunnerEngineScanTicket.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                            _result.TotalScan = RunnerEngineScanTicket.RunnerDataSet.Tables(0).Rows(0)("TotalScan")
                        End If

                    End If
                End If
            End If
        End If

        Return _result

    End Function

    ''' <summary>
    ''' Follows the same flow as ScanKonfirmasiTiket but uses the checkpoint flag, timestamp and
    ''' user columns. The two flags are independent, so a ticket can pass one scan without the
    ''' other.
    ''' </summary>
    Public Function ScanCheckPoint(p_ As ScanTiket) As ScanCheckPointExecution Implements I_BRIVETROService.ScanCheckPoint

        Dim _result As ScanCheckPointExecution = New ScanCheckPointExecution

        _result.Result = _Failed
        _result.Message = _Failed

        Dim __User As New Security_WebUser(ConnectionString)

        If p_.Code = _ApiKey _
            AndAlso __User.GetDataByKey(p_.UserId).IsHasResult _
            AndAlso p_.Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = __User.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) _
            AndAlso (__User.Row.Suspended = _No And __User.Row.Active = _Yes) Then

            Dim __Process_Tiket As New Process_Tiket(ConnectionString)

            If __Process_Tiket.GetDataFilterTopN(String.Format("KodeTiket = '{0}'", Replace(p_.KodeTiket, "'", "''")), 1).IsHasResult Then
                'validasi jika kode tiket sudah di scan
                If __Process_Tiket.Row.ScanCheckPoint = _Yes Then
                    _result.Result = _Failed
                    _result.Message = String.Format("Tiket : {0} sudah di-scan Check Point sebelumnya", p_.KodeTiket)
                Else

                    ' As with the confirmation scan, the trip code must be taken from the loaded
                    ' row before the object is replaced for the update.
                    Dim nbKodePerjalanan As String = __Process_Tiket.Row.KodePerjalanan

                    __Process_Tiket = New Process_Tiket(ConnectionString)
                    If __Process_Tiket.UpdateFilter(
                        String.Format("KodeTiket = '{0}'", Replace(p_.KodeTiket, "'", "''")) _
                        , String.Format("ScanCheckPoint = '{0}', TanggalScanCP = '{1}', ScanCheckPointBy = '{2}'", _Yes, DateTime.Now.ToString(_yyyyMMddHHmmss), Replace(p_.UserId, "'", "''")) _
                        ).IsHasResult Then

                        _result.Result = _Success
                        _result.Message = String.Format("Tiket : {0} sukses scan Check Point", p_.KodeTiket)

                        Dim RunnerEngineScanTicket As SqlRunnerEngine = New SqlRunnerEngine(ConnectionString)

                        RunnerEngineScanTicket.SelectScript( _
                            String.Format("select count(KodeTiket) as TotalScan from Process_Tiket where KodePerjalanan = '{0}' and ScanCheckPoint = '{1}'", Replace(nbKodePerjalanan, "'", "''"), _Yes))

                        If RunnerEngineScanTicket.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                            ' TotalScan here counts the trip's checkpoint scans, not its
                            ' confirmation scans.
                            _result.TotalScan = RunnerEngineScanTicket.RunnerDataSet.Tables(0).Rows(0)("TotalScan")
                        End If

                    End If
                End If
            End If
        End If

        Return _result

    End Function

#End Region


End Class
