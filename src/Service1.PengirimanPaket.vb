Imports System.ServiceModel
Imports System.ServiceModel.Web

Partial Public Class Service1
    Implements I_BRIVETROService

    ''' <summary>
    ''' Records a new parcel shipment for the authenticated agent and returns its generated number.
    ''' The agent's commission percentage sets a rounded delivery fee. The shipment row is inserted,
    ''' then a status-01 tracking entry is created or refreshed. Any failed check leaves Result at
    ''' CommonCode._Failed with no message.
    ''' </summary>
    Public Function InputPengirimanMotor(p_ As InputPengirimanMotor) As InputPengirimanMotor_Execution Implements I_BRIVETROService.InputPengirimanMotor
        Dim hasil As New InputPengirimanMotor_Execution
        ' Starts as failed so that every early exit, including the credential branch, reports
        ' failure without setting the field again.
        hasil.Result = CommonCode._Failed

        Dim SecurityPOs As New Security_WebUser(Common.ConnectionString)

        ' The caller passes only if the API code matches, the user exists, the password matches
        ' and the account is not suspended but active. The password comparison runs after both
        ' sides have every CommonCode._Tambah and CommonCode._Spasi removed. AndAlso
        ' short-circuits, so SecurityPOs.Row is read only after GetDataByKey found a row.
        If p_.Code = CommonCode._ApiKey AndAlso
           SecurityPOs.GetDataByKey(p_.UserId).IsHasResult AndAlso
           p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = SecurityPOs.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso
           SecurityPOs.Row.Suspended = CommonCode._No AndAlso SecurityPOs.Row.Active = CommonCode._Yes Then

            ' A quantity of zero is treated as one parcel. Any other value, including a negative
            ' one, is stored as sent.
            Dim rQty As Object = 1
            If p_.Qty <> 0 Then
                rQty = p_.Qty
            End If

            ' The employee code, not the login id, identifies the agent from here on. It keys the
            ' agent lookup, prefixes the shipment number and is stored as creator.
            Dim rUserId As String = SecurityPOs.Row.EmployeeCode
            ' If no agent record matches the employee code, this fallback makes the tracking note
            ' show the code instead of an agent name.
            Dim rNamaAgenAsal As String = rUserId

            Dim Agents As New Administration_Agent(Common.ConnectionString)
            Dim rPersenPengirimanPaket As Decimal = 0
            Dim rOngkosPengirimanPaket As Decimal = 0

            ' Without an agent record, the percentage and fee both stay 0 and are stored as such.
            If Agents.GetDataByKey(rUserId).IsHasResult Then
                rPersenPengirimanPaket = Agents.Row.PersenPengirimanPaket.Value

                rOngkosPengirimanPaket = (rPersenPengirimanPaket / 100) * p_.TotalBiayaTanpaAsuransi

                ' The fee is rounded on its remainder below 1000. A remainder of 0 to 200 rounds
                ' down, above 200 up to 500 goes to the next 500, and above 500 goes to the next
                ' thousand. Example: 10% of 123,456 is 12,345.6; the remainder 345.6 adds 154.4,
                ' giving 12,500. With 12,150 the result is 12,000, and with 12,700 it is 13,000. A
                ' negative fee gives a negative remainder, matches no branch and stays unchanged.
                Dim sisaBagi As Decimal = rOngkosPengirimanPaket Mod 1000
                If sisaBagi >= 0 And sisaBagi <= 200 Then
                    rOngkosPengirimanPaket -= sisaBagi
                ElseIf sisaBagi > 200 And sisaBagi <= 500 Then
                    Dim tambahan As Decimal = 500 - sisaBagi
                    rOngkosPengirimanPaket += tambahan
                ElseIf sisaBagi > 500 And sisaBagi < 1000 Then
                    Dim tambahan As Decimal = 1000 - sisaBagi
                    rOngkosPengirimanPaket += tambahan
                End If

                rNamaAgenAsal = Agents.Row.NamaAgen
            End If
            Dim NomorPengiriman As String = String.Empty

            ' The prefix is "PG", then the last four characters of the employee code, then the
            ' current date as yyMMdd. An employee code shorter than four characters makes
            ' Substring throw.
            Dim NoPengirimanInitial As String = "PG" & rUserId.Substring(rUserId.Length - 4) & System.DateTime.Now.ToString("yyMMdd")

            Dim Pengirimans As New Process_PengirimanPaket(Common.ConnectionString)
            ' Takes the highest existing number with today's prefix and adds one to its last four
            ' digits, padded to four. Example: a latest number ending 0007 yields 0008. Ordering
            ' by the text works because the prefix and suffix lengths are fixed.
            If Pengirimans.GetDataFilterTopN("NoPengiriman like '" & NoPengirimanInitial & "%' order by NoPengiriman desc", 1).IsHasResult Then
                NomorPengiriman = NoPengirimanInitial & (CInt(Right(Pengirimans.Row.NoPengiriman, 4)) + 1).ToString.PadLeft(4, "0"c)
            Else
                NomorPengiriman = NoPengirimanInitial & "0001"
            End If

            ' The positional arguments copy the customer name and phone into a second name and
            ' phone slot. They store status 01, the agent, its percentage and the rounded fee, and
            ' the employee code as creator with the current time. The Nothing slots are left for
            ' later stages to fill.
            Dim hasil_pengiriman = Pengirimans.Insert(NomorPengiriman, System.DateTime.Now, p_.TipeCustomer, String.Empty,
                                                      p_.NamaCustomer, p_.AlamatCustomer, p_.TelpCustomer, p_.Email,
                                                      String.Empty, p_.NamaCustomer, String.Empty, p_.TelpCustomer,
                                                      p_.KodePickup, p_.KodeDestinasi, p_.KodeProduk, p_.KodeLayanan,
                                                      p_.PaketKonten, rQty, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
                                                      p_.Asuransi, p_.NilaiBarang, p_.BiayaAsuransi, p_.PersenDiskon, p_.Diskon, p_.PersenDiskonSpesial, p_.DiskonSpesial, p_.BiayaKirimDasar, p_.TotalBiayaTanpaAsuransi, p_.TotalBiayaKirim, CommonCode._Status_01, rUserId, rPersenPengirimanPaket, rOngkosPengirimanPaket,
                                                      rUserId, System.DateTime.Now, Nothing, Nothing,
                                                      p_.KodeAgenPenerima, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            ' On a failed insert, no tracking entry is written and no number is returned.
            If hasil_pengiriman.Result = RESULTTYPE.FAILED Then
                hasil.Result = CommonCode._Failed
                hasil.Message = "Gagal menyimpan data Pengiriman Motor. Periksa kembali data yang di-input"
                hasil.NoPengiriman = String.Empty

                Return hasil
            Else
                Dim Trackings As New Process_Tracking(Common.ConnectionString)
                ' Looks for an existing status-01 tracking row for this number. Only when none
                ' exists is a new one inserted, so repeated calls do not duplicate the received
                ' entry.
                If Trackings.GetDataFilterTopN("NoPengiriman = '" & NomorPengiriman & "' and KodeStatus = '" & CommonCode._Status_01 & "'", 1).IsHasResult = False Then
                    Trackings.Insert(NomorPengiriman, CommonCode._Status_01, p_.Lintang, p_.Bujur, "Diterima Agen " & rNamaAgenAsal, rUserId, System.DateTime.Now, Nothing, Nothing)
                Else
                    With Trackings
                        ' The row Id found by the lookup above is reused to open an edit.
                        ' Position, note and modifier fields are overwritten in place.
                        Dim RowId As Object = Trackings.Row.Id

                        .BeginUpdate(RowId)

                        .UpdateRow.Lintang = CDbl(p_.Lintang)
                        .UpdateRow.Bujur = CDbl(p_.Bujur)
                        .UpdateRow.Catatan = "Diterima Agen " & rNamaAgenAsal
                        .UpdateRow.MB = rUserId
                        .UpdateRow.MO = System.DateTime.Now
                        .Update()
                    End With
                End If

                ' Success is reported once the shipment is stored. The tracking insert and update
                ' results are not checked.
                hasil.Result = CommonCode._Success
                hasil.Message = String.Empty
                hasil.NoPengiriman = NomorPengiriman

                Return hasil
            End If
        Else
            ' Credential failure returns the object still marked failed, with Message and
            ' NoPengiriman untouched.
            Return hasil
        End If
    End Function


    ''' <summary>
    ''' Lists the destinations available to an agent for a delivery note, using the
    ''' Query_DestinasiSuratJalan resource with KodeAgen as its first format argument. A failed
    ''' credential check and an empty query both return an empty list, so callers cannot tell them
    ''' apart.
    ''' </summary>
    Public Function DestinasiSuratJalan(KodeAgen As String, UserId As String, Authentication As String, Code As String) As List(Of DestinasiSuratJalan) Implements I_BRIVETROService.DestinasiSuratJalan
        Dim Hasil As New List(Of DestinasiSuratJalan)

        Dim SecurityPOs As New Security_WebUser(Common.ConnectionString)
        If Code = CommonCode._ApiKey AndAlso
           SecurityPOs.GetDataByKey(UserId).IsHasResult AndAlso
           Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = SecurityPOs.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso
           SecurityPOs.Row.Suspended = CommonCode._No AndAlso SecurityPOs.Row.Active = CommonCode._Yes Then

            Dim Result As New List(Of DestinasiSuratJalan)

            Dim SR As New SqlRunnerEngine(Common.ConnectionString)
            ' Single quotes in KodeAgen are doubled before being formatted into the SQL text, so a
            ' quote stays inside the literal.
            SR.SelectScript(String.Format(My.Resources.Query_DestinasiSuratJalan, Replace(KodeAgen, "'", "''")))

            ' Each column is cast with CStr, so every row must carry non-null KodeDestinasi,
            ' DestinationPoint, KodeAgen and NamaAgen.
            If SR.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                For CountRows = 0 To SR.RunnerDataSet.Tables(0).Rows.Count - 1
                    Dim row As New DestinasiSuratJalan
                    row.KodeDestinasi = CStr(SR.RunnerDataSet.Tables(0).Rows(CountRows)("KodeDestinasi"))
                    row.DestinationPoint = CStr(SR.RunnerDataSet.Tables(0).Rows(CountRows)("DestinationPoint"))
                    row.KodeAgen = CStr(SR.RunnerDataSet.Tables(0).Rows(CountRows)("KodeAgen"))
                    row.NamaAgen = CStr(SR.RunnerDataSet.Tables(0).Rows(CountRows)("NamaAgen"))
                    Result.Add(row)
                Next
            End If

            Hasil = Result

            Return Hasil
        Else
            Return Hasil
        End If
    End Function

    ''' <summary>
    ''' Returns the trips on which an agent can send parcels to a destination, each with its parcel
    ''' count. The agent's own pickup code drives the Query_JadwalTersediaSuratJalan resource.
    ''' </summary>
    Public Function JadwalTersediaSuratJalan(KodeAgen As String, KodeDestinasi As String, UserId As String, Authentication As String, Code As String) As List(Of JadwalTersediaSuratJalan) Implements I_BRIVETROService.JadwalTersediaSuratJalan
        Dim Hasil As New List(Of JadwalTersediaSuratJalan)

        Dim SecurityPOs As New Security_WebUser(Common.ConnectionString)
        Dim Agen As New Administration_Agent(Common.ConnectionString)
        ' Unlike the other read methods, this one also requires KodeAgen to exist as an agent. An
        ' unknown agent gives the same empty list as bad credentials.
        If Code = CommonCode._ApiKey AndAlso
           SecurityPOs.GetDataByKey(UserId).IsHasResult AndAlso
           Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = SecurityPOs.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso
           SecurityPOs.Row.Suspended = CommonCode._No AndAlso SecurityPOs.Row.Active = CommonCode._Yes AndAlso
           Agen.GetDataByKey(KodeAgen).IsHasResult Then

            Dim Result As New List(Of JadwalTersediaSuratJalan)

            Dim SR As New SqlRunnerEngine(Common.ConnectionString)

            ' The pickup code comes from the agent record found in the condition above, not from
            ' the request. It fills format slot {0}, ahead of the destination and agent slots.
            Dim KodePickup As String = Agen.Row.KodePickup

            SR.SelectScript(String.Format(My.Resources.Query_JadwalTersediaSuratJalan,
                                          KodePickup,
                                          Replace(KodeDestinasi, "'", "''"),
                                          Replace(KodeAgen, "'", "''")))

            If SR.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                For CountRows = 0 To SR.RunnerDataSet.Tables(0).Rows.Count - 1
                    Dim row As New JadwalTersediaSuratJalan
                    row.KodePerjalanan = CStr(SR.RunnerDataSet.Tables(0).Rows(CountRows)("KodePerjalanan"))
                    ' The departure time is rendered as text in the same "dd-MMM-yyyy HH:mm"
                    ' pattern used across these methods. The month abbreviation follows the
                    ' current culture.
                    row.WaktuKeberangkatan = CDate(SR.RunnerDataSet.Tables(0).Rows(CountRows)("WaktuKeberangkatan")).ToString("dd-MMM-yyyy HH:mm")
                    row.Origin = CStr(SR.RunnerDataSet.Tables(0).Rows(CountRows)("Origin"))
                    row.Destination = CStr(SR.RunnerDataSet.Tables(0).Rows(CountRows)("Destination"))
                    row.NamaTipeBus = CStr(SR.RunnerDataSet.Tables(0).Rows(CountRows)("NamaTipeBus"))
                    row.NoPlatKendaraan = CStr(SR.RunnerDataSet.Tables(0).Rows(CountRows)("NoPlatKendaraan"))
                    row.NamaDriver = CStr(SR.RunnerDataSet.Tables(0).Rows(CountRows)("NamaDriver"))
                    row.Catatan = CStr(SR.RunnerDataSet.Tables(0).Rows(CountRows)("Catatan"))
                    row.QtyPaket = CInt(SR.RunnerDataSet.Tables(0).Rows(CountRows)("QtyPaket"))
                    Result.Add(row)
                Next
            End If

            Hasil = Result

            Return Hasil
        Else
            Return Hasil
        End If
    End Function


    ''' <summary>
    ''' Lists shipments still available for a delivery note from an agent to a destination, newest
    ''' first. The list comes from the ViewPengirimanPaketTersedia view.
    ''' </summary>
    Public Function DataPengirimanTersediaSuratJalan(KodeAgen As String, KodeDestinasi As String, UserId As String, Authentication As String, Code As String) As List(Of DataPengirimanTersediaSuratJalan) Implements I_BRIVETROService.DataPengirimanTersediaSuratJalan
        Dim Hasil As New List(Of DataPengirimanTersediaSuratJalan)

        Dim SecurityPOs As New Security_WebUser(Common.ConnectionString)
        If Code = CommonCode._ApiKey AndAlso
           SecurityPOs.GetDataByKey(UserId).IsHasResult AndAlso
           Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = SecurityPOs.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso
           SecurityPOs.Row.Suspended = CommonCode._No AndAlso SecurityPOs.Row.Active = CommonCode._Yes Then

            Dim Result As New List(Of DataPengirimanTersediaSuratJalan)

            Dim PengirimanPaketTersedias As New ViewPengirimanPaketTersedia(Common.ConnectionString)
            ' Results are returned only when KodeAgen equals the caller's own employee code.
            ' Asking for another agent's shipments yields an empty list rather than an error.
            If KodeAgen = SecurityPOs.Row.EmployeeCode AndAlso PengirimanPaketTersedias.GetDataFilter("KodeDestinasi = '" & Replace(KodeDestinasi, "'", "''") & "' and KodeAgen = '" & Replace(KodeAgen, "'", "''") & "' order by TglPengiriman desc").IsHasResult Then

                For Each row_PengirimanPaket As ViewPengirimanPaketTersediaRow In PengirimanPaketTersedias.Rows
                    Dim row As New DataPengirimanTersediaSuratJalan
                    row.NoPengiriman = row_PengirimanPaket.NoPengiriman
                    row.TglPengiriman = row_PengirimanPaket.TglPengiriman.Value.ToString("dd-MMM-yyyy HH:mm")
                    row.TipeCustomer = row_PengirimanPaket.TipeCustomer
                    row.NamaCustomer = row_PengirimanPaket.NamaCustomer
                    row.NamaPenerima = row_PengirimanPaket.NamaPenerima
                    row.AlamatPenerima = row_PengirimanPaket.AlamatPenerima
                    row.TelpPenerima = row_PengirimanPaket.TelpPenerima
                    row.DestinationPoint = row_PengirimanPaket.DestinationPoint
                    row.NamaProduk = row_PengirimanPaket.NamaProduk
                    row.Qty = row_PengirimanPaket.Qty
                    ' A missing final weight becomes 0. TglPengiriman and TotalBiayaKirim are read
                    ' through Value instead.
                    row.BeratFinal = row_PengirimanPaket.BeratFinal.GetValueOrDefault()
                    row.PaketKonten = row_PengirimanPaket.PaketKonten
                    row.TotalBiayaKirim = row_PengirimanPaket.TotalBiayaKirim.Value
                    row.KodeAgen = row_PengirimanPaket.KodeAgen
                    row.KoliAkhir = row_PengirimanPaket.KoliAkhir

                    Result.Add(row)
                Next
            End If

            Hasil = Result

            Return Hasil
        Else
            Return Hasil
        End If
    End Function

    ''' <summary>
    ''' Creates a delivery note, attaches the listed shipments that belong to the caller, and marks
    ''' each attached shipment status 02 with a tracking entry. It then notifies the receiving
    ''' agent.
    ''' </summary>
    Public Function InputSuratJalanPengirimanPaket(p_ As InputSuratJalanPengirimanPaket) As InputSuratJalanPengirimanPaket_Execution Implements I_BRIVETROService.InputSuratJalanPengirimanPaket
        Dim hasil As New InputSuratJalanPengirimanPaket_Execution
        hasil.Result = CommonCode._Failed

        Dim SecurityPOs As New Security_WebUser(Common.ConnectionString)

        If p_.Code = CommonCode._ApiKey AndAlso
           SecurityPOs.GetDataByKey(p_.UserId).IsHasResult AndAlso
           p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = SecurityPOs.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso
           SecurityPOs.Row.Suspended = CommonCode._No AndAlso SecurityPOs.Row.Active = CommonCode._Yes Then

            Dim rUserId As String = SecurityPOs.Row.EmployeeCode

            Dim rNoSuratJalan As String = String.Empty
            ' The note number follows the shipment pattern but starts with "SJ" and ends in a
            ' three-digit sequence. Example: a latest suffix 041 yields 042. Here too the employee
            ' code needs at least four characters.
            Dim NoSuratJalanInitial As String = "SJ" & rUserId.Substring(rUserId.Length - 4) & System.DateTime.Now.ToString("yyMMdd")

            Dim SuratJalans As New Process_SuratJalan(Common.ConnectionString)
            If SuratJalans.GetDataFilterTopN("NoSuratJalan like '" & NoSuratJalanInitial & "%' order by NoSuratJalan desc", 1).IsHasResult Then
                rNoSuratJalan = NoSuratJalanInitial & (CInt(Right(SuratJalans.Row.NoSuratJalan, 3)) + 1).ToString.PadLeft(3, "0"c)
            Else
                rNoSuratJalan = NoSuratJalanInitial & "001"
            End If

            ' The note is stored before any shipment is touched. It records the caller's employee
            ' code as the creating agent, two CommonCode._No flags, and the login id, not the
            ' employee code, as creator.
            Dim hasil_suratjalan = SuratJalans.Insert(rNoSuratJalan, System.DateTime.Now,
                                                      p_.KodeDestinasi, p_.KodePerjalanan, rUserId, p_.KodeAgenPenerima, p_.Catatan,
                                                      CommonCode._No, CommonCode._No, p_.UserId, System.DateTime.Now, Nothing, Nothing)

            ' If the note insert fails, no shipment is changed and no notification is sent.
            If hasil_suratjalan.Result = RESULTTYPE.FAILED Then
                hasil.Result = CommonCode._Failed
                hasil.Message = "Gagal menyimpan Surat Jalan. Periksa kembali data"
                hasil.NoSuratJalan = String.Empty

                Return hasil
            End If

            Dim Pengirimans As New Process_PengirimanPaket(Common.ConnectionString)
            Dim Trackings As New Process_Tracking(Common.ConnectionString)

            ' Shipments are processed one by one with no shared transaction. A failure on one does
            ' not undo the note or earlier shipments.
            For Each NoPengiriman As String In p_.NoPengiriman
                Pengirimans.BeginUpdate(NoPengiriman)
                ' Shipments owned by another agent are skipped silently. They get no note link,
                ' status change or tracking entry, and the result does not report them.
                If Pengirimans.UpdateRow.KodeAgen <> rUserId Then Continue For
                Pengirimans.UpdateRow.NoSuratJalan = rNoSuratJalan
                Pengirimans.UpdateRow.KodeAgenPenerima = p_.KodeAgenPenerima
                Pengirimans.UpdateRow.KodeStatus = CommonCode._Status_02
                Pengirimans.UpdateRow.MB = p_.UserId
                Pengirimans.UpdateRow.MO = System.DateTime.Now

                ' A tracking entry is written only when that shipment's update succeeded.
                If Pengirimans.Update().Result = RESULTTYPE.SUCCESS Then

                    Dim rCatatan As String = "Surat Jalan : " & rNoSuratJalan
                    Trackings.Insert(NoPengiriman, CommonCode._Status_02, p_.Lintang, p_.Bujur, rCatatan, p_.UserId, System.DateTime.Now, Nothing, Nothing)

                End If
            Next

            ' KIRIM NOTIFIKASI
            Dim CommonOneSignal_PengirimanPaket As New CommonOneSignal_PengirimanPaket()
            Dim rHeading As String = "Incoming Surat Jalan"
            Dim rContent As String = "No SJ : " & rNoSuratJalan
            ' The notification goes out after the loop whatever the number of shipments attached,
            ' even zero. The receiving agent's code, the "SuratJalan" type and the note number are
            ' passed on.
            CommonOneSignal_PengirimanPaket.SendNotification_By_KodeAgenAndUserProfileAgent(p_.KodeAgenPenerima, rHeading, rContent, "SuratJalan", rNoSuratJalan, String.Empty)

            ' Success means the note was created, regardless of how many listed shipments were
            ' actually attached.
            hasil.Result = CommonCode._Success
            hasil.Message = String.Empty
            hasil.NoSuratJalan = rNoSuratJalan

            Return hasil
        Else
            Return hasil
        End If
    End Function

    ''' <summary>
    ''' Builds the printable view of one delivery note from ViewSuratJalan. It adds the note's
    ''' position among that day's notes from the same creator to the same destination, and the
    ''' shipments linked to it.
    ''' </summary>
    Public Function PrintSuratJalanPengiriman(NoSuratJalan As String, UserId As String, Authentication As String, Code As String) As PrintSuratJalanPengiriman Implements I_BRIVETROService.PrintSuratJalanPengiriman
        Dim Hasil As New PrintSuratJalanPengiriman
        Hasil.Result = CommonCode._Failed

        Dim SecurityPOs As New Security_WebUser(Common.ConnectionString)
        If Code = CommonCode._ApiKey AndAlso
           SecurityPOs.GetDataByKey(UserId).IsHasResult AndAlso
           Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = SecurityPOs.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso
           SecurityPOs.Row.Suspended = CommonCode._No AndAlso SecurityPOs.Row.Active = CommonCode._Yes Then

            Dim SuratJalans As New ViewSuratJalan(Common.ConnectionString)
            ' An unknown note number returns failure with a message. The fields below are filled
            ' only for a found note.
            If Not SuratJalans.GetDataFilterTopN("NoSuratJalan = '" & Replace(NoSuratJalan, "'", "''") & "'", 1).IsHasResult Then
                Hasil.Result = CommonCode._Failed
                Hasil.Message = "No Surat Jalan tidak ditemukan"
                Return Hasil
            End If

            Hasil.Result = CommonCode._Success
            Hasil.Message = String.Empty
            Hasil.NoSuratJalan = SuratJalans.Row.NoSuratJalan
            ' Dates are blank strings when null, and otherwise formatted as "dd-MMM-yyyy HH:mm".
            Hasil.TglSuratJalan = ""
            If Not SuratJalans.Row.TglSuratJalanIsNull Then
                Hasil.TglSuratJalan = SuratJalans.Row.TglSuratJalan.Value.ToString("dd-MMM-yyyy HH:mm")
            End If
            Hasil.DestinationPoint = SuratJalans.Row.DestinationPoint
            Hasil.KodePerjalanan = SuratJalans.Row.KodePerjalanan
            Hasil.WaktuKeberangkatan = ""
            If Not SuratJalans.Row.WaktuKeberangkatanIsNull Then
                Hasil.WaktuKeberangkatan = SuratJalans.Row.WaktuKeberangkatan.Value.ToString("dd-MMM-yyyy HH:mm")
            End If
            Hasil.TipeBus = SuratJalans.Row.TipeBus
            Hasil.NoPlatKendaraan = SuratJalans.Row.NoPlatKendaraan
            Hasil.CatatanJadwal = SuratJalans.Row.CatatanJadwal
            Hasil.KodeAgenPembuat = SuratJalans.Row.KodeAgenPembuat
            Hasil.AgenPembuat = SuratJalans.Row.AgenPembuat
            Hasil.KodeAgenPenerima = SuratJalans.Row.KodeAgenPenerima
            Hasil.AgenPenerima = SuratJalans.Row.AgenPenerima
            Hasil.CatatanSuratJalan = SuratJalans.Row.CatatanSuratJalan
            Hasil.JumlahSTT = SuratJalans.Row.JumlahSTT

            Dim SJHariIni As New ViewSuratJalan(Common.ConnectionString)
            ' Counts earlier notes from the same day, destination and creating agent. The SQL
            ' convert style 112 yields yyyyMMdd to match the .NET format on the right. "Earlier"
            ' means a smaller note number by text comparison.
            If SJHariIni.GetDataFilter("convert(varchar(20), TglSuratJalan, 112) = '" & SuratJalans.Row.TglSuratJalan.Value.ToString("yyyyMMdd") & "' and DestinationPoint = '" & SuratJalans.Row.DestinationPoint & "' and KodeAgenPembuat = '" & SuratJalans.Row.KodeAgenPembuat & "' and NoSuratJalan < '" & SuratJalans.Row.NoSuratJalan & "'").IsHasResult Then
                ' Example: two earlier notes that day give SJYangKe = 3. With no match, the note
                ' is number 1.
                Hasil.SJYangKe = SJHariIni.RowCount + 1
            Else
                Hasil.SJYangKe = 1
            End If

            Dim DaftarPengirimanDiSJs As New List(Of DaftarPengirimanDiSJ)

            Dim TrackingPengirimanPakets As New ViewTrackingPengirimanPaket(Common.ConnectionString)
            ' Shipments are taken from the tracking view by note number. No match leaves an empty,
            ' non-null list in DaftarPengirimanDiSJ.
            If TrackingPengirimanPakets.GetDataFilter("NoSuratJalan = '" & SuratJalans.Row.NoSuratJalan & "'").IsHasResult Then

                For Each row_TrackingPengirimanPaket As ViewTrackingPengirimanPaketRow In TrackingPengirimanPakets.Rows

                    Dim row As New DaftarPengirimanDiSJ
                    row.NoPengiriman = row_TrackingPengirimanPaket.NoPengiriman
                    row.NamaPenerima = row_TrackingPengirimanPaket.NamaPenerima
                    row.AlamatPenerima = row_TrackingPengirimanPaket.AlamatPenerima

                    DaftarPengirimanDiSJs.Add(row)
                Next

            End If
            Hasil.DaftarPengirimanDiSJ = DaftarPengirimanDiSJs

            Return Hasil
        Else
            Return Hasil
        End If
    End Function

End Class
