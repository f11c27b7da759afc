Partial Public Class Service1
    Implements I_BRIVETROService

    ''' <summary>
    ''' Builds two lists from ViewSuratJalan for the caller's agent code (EmployeeCode): records it
    ''' created (SuratJalanKeluar) and records addressed to it (SuratJalanMasuk). Each list holds
    ''' every unconfirmed record plus confirmed ones dated from yesterday onward. A failed
    ''' authentication returns a new DaftarSuratJalanMasukKeluar with neither list assigned.
    ''' </summary>
    Public Function DaftarSuratJalanMasukKeluar(UserId As String, Authentication As String, Code As String) As DaftarSuratJalanMasukKeluar Implements I_BRIVETROService.DaftarSuratJalanMasukKeluar

        Dim hasil As New DaftarSuratJalanMasukKeluar

        Dim secUsr As New Security_WebUser(Common.ConnectionString)
        ' Every method in this file uses the same authentication rule: API key, existing user,
        ' password equal after stripping CommonCode._Tambah and CommonCode._Spasi, not suspended,
        ' and active. AndAlso stops at the first failing test, so secUsr.Row is read only after
        ' the user lookup succeeds.
        If Code = CommonCode._ApiKey AndAlso secUsr.GetDataByKey(UserId).IsHasResult AndAlso Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = secUsr.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso secUsr.Row.Suspended = CommonCode._No AndAlso secUsr.Row.Active = CommonCode._Yes Then

            ' The agent code is taken from the authenticated user, not from a parameter.
            Dim kodeAgen As String = secUsr.Row.EmployeeCode

            Dim viewSJ As New ViewSuratJalan(Common.ConnectionString)

            Dim listSJKeluar As New List(Of SuratJalan)
            ' Style 112 turns TglSuratJalan into yyyymmdd text, which compares in date order
            ' against yesterday's yyyyMMdd string. Confirmed records from yesterday and today are
            ' therefore included. Ordering by StatusKonfirmasi groups records by status first,
            ' newest first within each group.
            Dim qSJKeluar As String = String.Format("KodeAgenPembuat = '{0}' and ((StatusKonfirmasi = '{1}') or (StatusKonfirmasi = '{2}' and convert(varchar(20), TglSuratJalan, 112) >= '{3}')) order by StatusKonfirmasi, TglSuratJalan desc", kodeAgen, CommonCode._No, CommonCode._Yes, Date.Now.AddDays(-1).ToString("yyyyMMdd"))

            ' viewSJ is reused for the incoming query, which replaces its rows. This list must
            ' therefore be completed before the second GetDataFilter runs.
            If viewSJ.GetDataFilter(qSJKeluar).IsHasResult Then
                For Each rowSJ As ViewSuratJalanRow In viewSJ.Rows
                    Dim sj_ As New SuratJalan
                    sj_.NoSuratJalan = rowSJ.NoSuratJalan
                    sj_.TglSuratJalan = String.Empty
                    If Not rowSJ.TglSuratJalanIsNull Then
                        ' Null dates become empty strings. Other dates use dd-MMM-yyyy HH:mm,
                        ' where the month abbreviation follows the server's current culture.
                        sj_.TglSuratJalan = rowSJ.TglSuratJalan.Value.ToString("dd-MMM-yyyy HH:mm")
                    End If
                    sj_.DestinasiPoint = rowSJ.DestinationPoint
                    sj_.KodePerjalanan = rowSJ.KodePerjalanan
                    sj_.WaktuKeberangkatan = String.Empty
                    If Not rowSJ.WaktuKeberangkatanIsNull Then
                        sj_.WaktuKeberangkatan = rowSJ.WaktuKeberangkatan.Value.ToString("dd-MMM-yyyy HH:mm")
                    End If
                    sj_.TipeBus = rowSJ.TipeBus
                    sj_.NoPlatKendaraan = rowSJ.NoPlatKendaraan
                    sj_.CatatanJadwal = rowSJ.CatatanJadwal
                    ' Agent fields are shown as "name [code]" for both creator and recipient.
                    sj_.AgenPembuat = String.Format("{0} [{1}]", rowSJ.AgenPembuat, rowSJ.KodeAgenPembuat)
                    sj_.AgenPenerima = String.Format("{0} [{1}]", rowSJ.AgenPenerima, rowSJ.KodeAgenPenerima)
                    sj_.CatatanSuratJalan = rowSJ.CatatanSuratJalan
                    sj_.StatusKonfirmasi = rowSJ.StatusKonfirmasi
                    sj_.JumlahSTT = rowSJ.JumlahSTT
                    listSJKeluar.Add(sj_)
                Next
            End If

            Dim listSJMasuk As New List(Of SuratJalan)
            ' Uses the same status and date window as the outgoing list, but filters on
            ' KodeAgenPenerima and orders by date only.
            Dim qSJMasuk As String = String.Format("KodeAgenPenerima = '{0}' and ((StatusKonfirmasi = '{1}') or (StatusKonfirmasi = '{2}' and convert(varchar(20), TglSuratJalan, 112) >= '{3}')) order by TglSuratJalan desc", kodeAgen, CommonCode._No, CommonCode._Yes, Date.Now.AddDays(-1).ToString("yyyyMMdd"))

            If viewSJ.GetDataFilter(qSJMasuk).IsHasResult Then
                For Each rowSJ As ViewSuratJalanRow In viewSJ.Rows
                    Dim sj_ As New SuratJalan
                    sj_.NoSuratJalan = rowSJ.NoSuratJalan
                    sj_.TglSuratJalan = String.Empty
                    If Not rowSJ.TglSuratJalanIsNull Then
                        sj_.TglSuratJalan = rowSJ.TglSuratJalan.Value.ToString("dd-MMM-yyyy HH:mm")
                    End If
                    sj_.DestinasiPoint = rowSJ.DestinationPoint
                    sj_.KodePerjalanan = rowSJ.KodePerjalanan
                    sj_.WaktuKeberangkatan = String.Empty
                    If Not rowSJ.WaktuKeberangkatanIsNull Then
                        sj_.WaktuKeberangkatan = rowSJ.WaktuKeberangkatan.Value.ToString("dd-MMM-yyyy HH:mm")
                    End If
                    sj_.TipeBus = rowSJ.TipeBus
                    sj_.NoPlatKendaraan = rowSJ.NoPlatKendaraan
                    sj_.CatatanJadwal = rowSJ.CatatanJadwal
                    sj_.AgenPembuat = String.Format("{0} [{1}]", rowSJ.AgenPembuat, rowSJ.KodeAgenPembuat)
                    sj_.AgenPenerima = String.Format("{0} [{1}]", rowSJ.AgenPenerima, rowSJ.KodeAgenPenerima)
                    sj_.CatatanSuratJalan = rowSJ.CatatanSuratJalan
                    sj_.StatusKonfirmasi = rowSJ.StatusKonfirmasi
                    sj_.JumlahSTT = rowSJ.JumlahSTT
                    listSJMasuk.Add(sj_)
                Next
            End If

            ' The lists are attached to the result only on this successful path.
            hasil.SuratJalanKeluar = listSJKeluar
            hasil.SuratJalanMasuk = listSJMasuk

            Return hasil
        Else
            Return hasil
        End If
    End Function

    ''' <summary>
    ''' Lists kenek confirmations for the KodeKenek argument dated within the last three days,
    ''' newest first. The code comes from the parameter, not from the authenticated user. A failed
    ''' authentication returns the empty list created at the start.
    ''' </summary>
    Public Function DaftarKonfirmasiSuratJalanKenek(KodeKenek As String, UserId As String, Authentication As String, Code As String) As System.Collections.Generic.List(Of DaftarKonfirmasiSuratJalanKenek) Implements I_BRIVETROService.DaftarKonfirmasiSuratJalanKenek

        Dim hasil As New List(Of DaftarKonfirmasiSuratJalanKenek)

        Dim secUsr As New Security_WebUser(Common.ConnectionString)
        If Code = CommonCode._ApiKey AndAlso secUsr.GetDataByKey(UserId).IsHasResult AndAlso Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = secUsr.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso secUsr.Row.Suspended = CommonCode._No AndAlso secUsr.Row.Active = CommonCode._Yes Then

            Dim listKonfirmasiSuratJalan As New List(Of DaftarKonfirmasiSuratJalanKenek)
            Dim viewKonfirmasiSuratJalanKenek As New ViewKonfirmasiSuratJalanKenek(Common.ConnectionString)

            ' AddDays(-3) with a >= comparison on yyyymmdd text covers the three previous calendar
            ' days plus today, whatever the time of day.
            Dim q As String = String.Format("KodeKenek = '{0}' and convert(varchar(20), TglKonfirmasiKenek, 112) >= '{1}' order by TglKonfirmasiKenek desc", EscapeSqlText(KodeKenek), Date.Now.AddDays(-3).ToString("yyyyMMdd"))

            If viewKonfirmasiSuratJalanKenek.GetDataFilter(q).IsHasResult Then
                For Each rowKonfirmasiSuratJalanKenek As ViewKonfirmasiSuratJalanKenekRow In viewKonfirmasiSuratJalanKenek.Rows
                    Dim konfirmasiSuratJalanKenek_ As New DaftarKonfirmasiSuratJalanKenek
                    konfirmasiSuratJalanKenek_.NoKonfirmasiKenek = rowKonfirmasiSuratJalanKenek.NoKonfirmasiKenek
                    konfirmasiSuratJalanKenek_.TglKonfirmasiKenek = String.Empty
                    If Not rowKonfirmasiSuratJalanKenek.TglKonfirmasiKenekIsNull Then
                        konfirmasiSuratJalanKenek_.TglKonfirmasiKenek = rowKonfirmasiSuratJalanKenek.TglKonfirmasiKenek.Value.ToString("dd-MMM-yyyy HH:mm")
                    End If
                    konfirmasiSuratJalanKenek_.NoSuratJalan = rowKonfirmasiSuratJalanKenek.NoSuratJalan
                    konfirmasiSuratJalanKenek_.TglSuratJalan = String.Empty
                    If Not rowKonfirmasiSuratJalanKenek.TglSuratJalanIsNull Then
                        konfirmasiSuratJalanKenek_.TglSuratJalan = rowKonfirmasiSuratJalanKenek.TglSuratJalan.Value.ToString("dd-MMM-yyyy HH:mm")
                    End If

                    ' JumlahSTT in the result comes from the QtyPaket column.
                    konfirmasiSuratJalanKenek_.JumlahSTT = rowKonfirmasiSuratJalanKenek.QtyPaket
                    konfirmasiSuratJalanKenek_.Catatan = rowKonfirmasiSuratJalanKenek.Catatan

                    konfirmasiSuratJalanKenek_.DestinationPoint = rowKonfirmasiSuratJalanKenek.DestinationPoint
                    konfirmasiSuratJalanKenek_.KodePerjalanan = rowKonfirmasiSuratJalanKenek.KodePerjalanan
                    konfirmasiSuratJalanKenek_.NoPlatKendaraan = rowKonfirmasiSuratJalanKenek.NoPlatKendaraan
                    konfirmasiSuratJalanKenek_.KodeKenek = rowKonfirmasiSuratJalanKenek.KodeKenek
                    konfirmasiSuratJalanKenek_.AgenPembuatSJ = String.Format("{0} [{1}]", rowKonfirmasiSuratJalanKenek.AgenPembuatSJ, rowKonfirmasiSuratJalanKenek.KodeAgenPembuatSJ)
                    konfirmasiSuratJalanKenek_.AgenPenerimaSJ = String.Format("{0} [{1}]", rowKonfirmasiSuratJalanKenek.AgenPenerimaSJ, rowKonfirmasiSuratJalanKenek.KodeAgenPenerimaSJ)

                    listKonfirmasiSuratJalan.Add(konfirmasiSuratJalanKenek_)
                Next
            End If

            ' The filled list replaces the initial empty one. When no rows match, the returned
            ' list is still empty, not Nothing.
            hasil = listKonfirmasiSuratJalan

            Return hasil
        Else
            Return hasil
        End If
    End Function

    ''' <summary>
    ''' Looks up one SuratJalan record and its packages so it can be confirmed. Result starts as
    ''' CommonCode._Failed and becomes CommonCode._Success only after every check passes; a failed
    ''' authentication returns that failure with no message. Kenek users are refused when a kenek
    ''' confirmation already exists. Agent users are refused when an agent confirmation exists, when
    ''' they created the record, or when it is addressed to another agent. Other profiles skip these
    ''' checks.
    ''' </summary>
    Public Function SuratJalanInformation(NoSuratJalan As String, UserId As String, Authentication As String, Code As String) As SuratJalanInformation Implements I_BRIVETROService.SuratJalanInformation

        Dim hasil As New SuratJalanInformation
        hasil.Result = CommonCode._Failed

        Dim secUsr As New Security_WebUser(Common.ConnectionString)
        If Code = CommonCode._ApiKey AndAlso secUsr.GetDataByKey(UserId).IsHasResult AndAlso Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = secUsr.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso secUsr.Row.Suspended = CommonCode._No AndAlso secUsr.Row.Active = CommonCode._Yes Then

            Dim userProfileId As String = secUsr.Row.UserProfileId
            Dim kodeAgenUser As String = secUsr.Row.EmployeeCode

            Dim viewSuratJalan As New ViewSuratJalan(Common.ConnectionString)
            ' TopN 1 reads at most one row. The not-found message repeats the number the caller
            ' searched for.
            If Not viewSuratJalan.GetDataFilterTopN(String.Format("NoSuratJalan = '{0}'", EscapeSqlText(NoSuratJalan)), 1).IsHasResult Then
                hasil.Result = CommonCode._Failed
                hasil.Message = String.Format("No SJ {0} tidak ditemukan. Periksa kembali data", NoSuratJalan)
                Return hasil
            Else
                If userProfileId = "Kenek" Then
                    If Not viewSuratJalan.Row.NoKonfirmasiKenekIsNull Then
                        hasil.Result = CommonCode._Failed
                        hasil.Message = String.Format("No SJ {0} sudah dikonfirmasi sebelumnya", NoSuratJalan)
                        Return hasil
                    End If
                ElseIf userProfileId = "Agent" Then
                    ' Agents are checked against the agent-level confirmation number, not the
                    ' kenek one.
                    If Not viewSuratJalan.Row.NoKonfirmasiSuratJalanIsNull Then
                        hasil.Result = CommonCode._Failed
                        hasil.Message = String.Format("No SJ {0} sudah dikonfirmasi sebelumnya", NoSuratJalan)
                        Return hasil
                    End If
                    ' The creator check runs before the recipient check. An agent who both created
                    ' and receives the record therefore gets the self-confirmation message.
                    If viewSuratJalan.Row.KodeAgenPembuat = kodeAgenUser Then
                        hasil.Result = CommonCode._Failed
                        hasil.Message = "Tidak bisa konfirmasi Surat Jalan punya diri sendiri"
                        Return hasil
                    End If
                    If viewSuratJalan.Row.KodeAgenPenerima <> kodeAgenUser Then
                        hasil.Result = CommonCode._Failed
                        hasil.Message = String.Format("No SJ {0} bukan untuk Agen Anda", NoSuratJalan)
                        Return hasil
                    End If
                End If
            End If

            Dim detailSuratJalan As New SuratJalan
            detailSuratJalan.NoSuratJalan = viewSuratJalan.Row.NoSuratJalan
            detailSuratJalan.TglSuratJalan = String.Empty
            If Not viewSuratJalan.Row.TglSuratJalanIsNull Then
                detailSuratJalan.TglSuratJalan = viewSuratJalan.Row.TglSuratJalan.Value.ToString("dd-MMM-yyyy HH:mm")
            End If
            detailSuratJalan.DestinasiPoint = viewSuratJalan.Row.DestinationPoint
            detailSuratJalan.KodePerjalanan = viewSuratJalan.Row.KodePerjalanan
            detailSuratJalan.WaktuKeberangkatan = String.Empty
            If Not viewSuratJalan.Row.WaktuKeberangkatanIsNull Then
                detailSuratJalan.WaktuKeberangkatan = viewSuratJalan.Row.WaktuKeberangkatan.Value.ToString("dd-MMM-yyyy HH:mm")
            End If
            detailSuratJalan.TipeBus = viewSuratJalan.Row.TipeBus
            detailSuratJalan.NoPlatKendaraan = viewSuratJalan.Row.NoPlatKendaraan
            detailSuratJalan.CatatanJadwal = viewSuratJalan.Row.CatatanJadwal
            detailSuratJalan.AgenPembuat = String.Format("{0} [{1}]", viewSuratJalan.Row.AgenPembuat, viewSuratJalan.Row.KodeAgenPembuat)
            detailSuratJalan.AgenPenerima = String.Format("{0} [{1}]", viewSuratJalan.Row.AgenPenerima, viewSuratJalan.Row.KodeAgenPenerima)
            detailSuratJalan.CatatanSuratJalan = viewSuratJalan.Row.CatatanSuratJalan
            detailSuratJalan.StatusKonfirmasi = viewSuratJalan.Row.StatusKonfirmasi
            detailSuratJalan.JumlahSTT = viewSuratJalan.Row.JumlahSTT
            hasil.DetailSuratJalan = detailSuratJalan

            ' Packages are listed by NoSuratJalan. When none are found, the result carries an
            ' empty list, not Nothing.
            Dim viewPengirimanPaket As New ViewTrackingPengirimanPaket(Common.ConnectionString)
            Dim daftarDataPengirimanDiSJ As New List(Of PengirimanPaketSummary)
            If viewPengirimanPaket.GetDataFilter(String.Format("NoSuratJalan = '{0}'", EscapeSqlText(NoSuratJalan))).IsHasResult Then
                For Each rowPengirimanPaket As ViewTrackingPengirimanPaketRow In viewPengirimanPaket.Rows
                    Dim pengirimanPaket_ As New PengirimanPaketSummary
                    pengirimanPaket_.NoPengiriman = rowPengirimanPaket.NoPengiriman
                    pengirimanPaket_.TipeCustomer = rowPengirimanPaket.TipeCustomer
                    pengirimanPaket_.NamaCustomer = rowPengirimanPaket.NamaCustomer
                    pengirimanPaket_.NamaPenerima = rowPengirimanPaket.NamaPenerima
                    pengirimanPaket_.AlamatPenerima = rowPengirimanPaket.AlamatPenerima
                    pengirimanPaket_.DestinationPoint = rowPengirimanPaket.DestinationPoint
                    pengirimanPaket_.NamaProduk = rowPengirimanPaket.NamaProduk
                    pengirimanPaket_.PaketKonten = rowPengirimanPaket.PaketKonten
                    daftarDataPengirimanDiSJ.Add(pengirimanPaket_)
                Next
            End If
            hasil.DaftarDataPengirimanDiSJ = daftarDataPengirimanDiSJ

            ' Reached only when the record exists and the profile checks pass.
            hasil.Result = CommonCode._Success
            hasil.Message = String.Empty

            Return hasil
        Else
            Return hasil
        End If
    End Function

    ''' <summary>
    ''' Records a kenek's confirmation of a SuratJalan and applies it to its packages, in this
    ''' order: generate a confirmation number, insert the confirmation, read the commission
    ''' percentage, update each package and add a tracking row for it, then flag the SuratJalan.
    ''' Only a failed insert stops the sequence early; the later updates and inserts are not
    ''' checked. The kenek code is the authenticated user's EmployeeCode, not a field of p_.
    ''' </summary>
    Public Function InputKonfirmasiSuratJalanKenek(p_ As InputKonfirmasiSuratJalanKenek) As InputKonfirmasiSuratJalanKenek_Execution Implements I_BRIVETROService.InputKonfirmasiSuratJalanKenek

        Dim hasil As New InputKonfirmasiSuratJalanKenek_Execution
        hasil.Result = CommonCode._Failed

        Dim secUsr As New Security_WebUser(Common.ConnectionString)
        If p_.Code = CommonCode._ApiKey AndAlso secUsr.GetDataByKey(p_.UserId).IsHasResult AndAlso p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = secUsr.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso secUsr.Row.Suspended = CommonCode._No AndAlso secUsr.Row.Active = CommonCode._Yes Then

            Dim kodeKenek As String = secUsr.Row.EmployeeCode

            Dim noKonfirmasiKenek As String = String.Empty
            ' The number prefix is "KK", then the last four characters of the kenek code, then the
            ' date as yyMMdd. A code shorter than four characters makes Substring throw
            ' ArgumentOutOfRangeException.
            Dim newIdPattern As String = String.Format("KK{0}{1}", kodeKenek.Substring(kodeKenek.Length - 4), Date.Now.ToString("yyMMdd"))
            Dim ctrKonfirmasiKenek As New Process_KonfirmasiSuratJalan_Kenek(Common.ConnectionString)
            ' The highest existing number with today's prefix is found by descending order, and
            ' its last three characters plus one form the new suffix. A last number ending in 007
            ' yields 008; no existing number yields 001. PadLeft only pads, so past 999 the suffix
            ' becomes four digits.
            If ctrKonfirmasiKenek.GetDataFilterTopN(String.Format("NoKonfirmasiKenek like '{0}%' order by NoKonfirmasiKenek desc", newIdPattern), 1).IsHasResult Then
                noKonfirmasiKenek = newIdPattern & (CInt(Right(ctrKonfirmasiKenek.Row.NoKonfirmasiKenek, 3)) + 1).ToString.PadLeft(3, "0"c)
            Else
                noKonfirmasiKenek = newIdPattern & "001"
            End If

            ' A failed insert returns before any package, tracking or SuratJalan change is made.
            If ctrKonfirmasiKenek.Insert(noKonfirmasiKenek, Date.Now, p_.NoSuratJalan, p_.JumlahSTT, p_.Catatan, kodeKenek, p_.UserId, Date.Now, Nothing, Nothing).Result = RESULTTYPE.FAILED Then
                hasil.Result = CommonCode._Failed
                hasil.Message = "Gagal menyimpan Data Konfirmasi Surat Jalan. Periksa kembali data"
                hasil.NoKonfirmasiKenek = String.Empty
                Return hasil
            End If

            ' Without the PersentaseKomisiKenek setting the percentage stays zero, so every
            ' package gets a zero commission. CDec throws if the setting is not numeric.
            Dim persentaseKomisiKenek As Decimal = Decimal.Zero
            Dim secAppConfig As New Security_AppConfig(Common.ConnectionString)
            If secAppConfig.GetDataByKey("PersentaseKomisiKenek").IsHasResult Then
                persentaseKomisiKenek = CDec(secAppConfig.Row.ConfigValue)
            End If

            Dim viewPengirimanPaket As New Process_PengirimanPaket(Common.ConnectionString)

            ' A second instance performs the updates, so BeginUpdate works on its own object while
            ' the loop walks viewPengirimanPaket's rows.
            Dim ctrPengirimanPaket As New Process_PengirimanPaket(Common.ConnectionString)
            Dim ctrTracking As New Process_Tracking(Common.ConnectionString)
            Dim notesTracking As String = String.Format("No Konfirmasi Kenek : {0}", noKonfirmasiKenek)
            ' Only packages carrying this NoSuratJalan are touched. With none, no package or
            ' tracking rows change, but the SuratJalan is still flagged below.
            If viewPengirimanPaket.GetDataFilter(String.Format("NoSuratJalan = '{0}'", EscapeSqlText(p_.NoSuratJalan))).IsHasResult Then
                For Each rowPengirimanPaket As Process_PengirimanPaketRow In viewPengirimanPaket.Rows
                    Dim noPengiriman As String = rowPengirimanPaket.NoPengiriman
                    Dim totalBiayaTanpaAsuransi As Decimal = rowPengirimanPaket.TotalBiayaTanpaAsuransi.Value
                    ' The commission is a percentage of the cost before insurance: 5 percent of
                    ' 200000 gives 10000. The percentage itself is also stored on the package.
                    Dim totalNilaiKomisiKenek As Decimal = (persentaseKomisiKenek / 100) * totalBiayaTanpaAsuransi
                    ' For each package, BeginUpdate, the UpdateRow assignments and Update must run
                    ' in this order. The package's status becomes CommonCode._Status_03.
                    ctrPengirimanPaket.BeginUpdate(noPengiriman)
                    ctrPengirimanPaket.UpdateRow.KodeStatus = CommonCode._Status_03
                    ctrPengirimanPaket.UpdateRow.KodeKenek = kodeKenek
                    ctrPengirimanPaket.UpdateRow.NoKonfirmasiKenek = noKonfirmasiKenek
                    ctrPengirimanPaket.UpdateRow.PersenKomisiKenek = persentaseKomisiKenek
                    ctrPengirimanPaket.UpdateRow.NilaiKomisiKenek = totalNilaiKomisiKenek
                    ctrPengirimanPaket.UpdateRow.MB = p_.UserId
                    ctrPengirimanPaket.UpdateRow.MO = Date.Now
                    ctrPengirimanPaket.Update()

                    ' Each package gets a tracking row with the same status, the caller's
                    ' coordinates and a note naming the confirmation number.
                    ctrTracking.Insert(noPengiriman, CommonCode._Status_03, p_.Lintang, p_.Bujur, notesTracking, p_.UserId, Date.Now, Nothing, Nothing)
                Next
            End If

            Dim ctrSuratJalan As New Process_SuratJalan(Common.ConnectionString)
            ' Marks the SuratJalan as confirmed by the kenek. This runs even when no package
            ' matched.
            ctrSuratJalan.BeginUpdate(p_.NoSuratJalan)
            ctrSuratJalan.UpdateRow.StatusKonfirmasiKenek = CommonCode._Yes
            ctrSuratJalan.Update()

            hasil.Result = CommonCode._Success
            hasil.Message = String.Empty
            hasil.NoKonfirmasiKenek = noKonfirmasiKenek

            Return hasil
        Else
            Return hasil
        End If
    End Function

    ''' <summary>
    ''' Moves a confirmed SuratJalan from one kenek to another. It requires the record to exist, a
    ''' kenek confirmation to exist whose KodeKenek equals KodeKenekAwal, and no agent confirmation
    ''' yet; each failure returns its own message. The confirmation row and every package tied to it
    ''' then get KodeKenekBaru, and each of those packages receives a tracking row.
    ''' </summary>
    Public Function PemindahanSuratJalanKenek(p_ As PemindahanSuratJalanKenek) As PemindahanSuratJalanKenek_Execution Implements I_BRIVETROService.PemindahanSuratJalanKenek

        Dim hasil As New PemindahanSuratJalanKenek_Execution
        hasil.Result = CommonCode._Failed

        Dim secUsr As New Security_WebUser(Common.ConnectionString)
        If p_.Code = CommonCode._ApiKey AndAlso secUsr.GetDataByKey(p_.UserId).IsHasResult AndAlso p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = secUsr.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso secUsr.Row.Suspended = CommonCode._No AndAlso secUsr.Row.Active = CommonCode._Yes Then

            Dim ctrSuratJalan As New Process_SuratJalan(Common.ConnectionString)
            If Not ctrSuratJalan.GetDataByKey(p_.NoSuratJalan).IsHasResult Then
                hasil.Result = CommonCode._Failed
                hasil.Message = "No Surat Jalan tidak ditemukan. Silahkan periksa kembali"
                Return hasil
            End If

            Dim ctrKonfirmasiKenek As New Process_KonfirmasiSuratJalan_Kenek(Common.ConnectionString)
            ' TopN 1 takes one confirmation for the record. The current kenek on that row is
            ' compared with KodeKenekAwal.
            If Not ctrKonfirmasiKenek.GetDataFilterTopN(String.Format("NoSuratJalan = '{0}'", EscapeSqlText(p_.NoSuratJalan)), 1).IsHasResult Then
                hasil.Result = CommonCode._Failed
                hasil.Message = "No Konfirmasi Kenek tidak ditemukan untuk Surat Jalan ini. Silahkan periksa kembali"
                Return hasil
            Else
                If ctrKonfirmasiKenek.Row.KodeKenek <> p_.KodeKenekAwal Then
                    hasil.Result = CommonCode._Failed
                    hasil.Message = "Kode Kenek tidak cocok. Silahkan periksa kembali"
                    Return hasil
                End If
            End If

            Dim ctrKonfirmasiSuratJalan As New Process_KonfirmasiSuratJalan(Common.ConnectionString)
            ' Once the destination agent has confirmed, the move is refused.
            If ctrKonfirmasiSuratJalan.GetDataFilterTopN(String.Format("NoSuratJalan = '{0}'", EscapeSqlText(p_.NoSuratJalan)), 1).IsHasResult Then
                hasil.Result = CommonCode._Failed
                hasil.Message = "No Surat Jalan tidak bisa dipindahkan lagi karena sudah diterima oleh Agen Tujuan"
                Return hasil
            End If

            '---------Update Konfirmasi Kenek----------
            Dim noKonfirmasiKenek As String = ctrKonfirmasiKenek.Row.NoKonfirmasiKenek

            ' Only KodeKenek, MB and MO change on the confirmation; its number and date stay as
            ' they were.
            ctrKonfirmasiKenek.BeginUpdate(noKonfirmasiKenek)
            ctrKonfirmasiKenek.UpdateRow.KodeKenek = p_.KodeKenekBaru
            ctrKonfirmasiKenek.UpdateRow.MB = p_.UserId
            ctrKonfirmasiKenek.UpdateRow.MO = Date.Now
            ctrKonfirmasiKenek.Update()

            '------Update Data Kenek Pada Semua Pengiriman di dalam Surat Jalan Yang Dipindahkan-----
            Dim ctrPengirimanPaket As New Process_PengirimanPaket(Common.ConnectionString)
            ' Bulk-updates every package carrying this confirmation number. PersenKomisiKenek and
            ' NilaiKomisiKenek keep the values set at confirmation. MO is written as yyyy-MM-dd
            ' HH:mm:ss text inside the SQL.
            ctrPengirimanPaket.UpdateFilter(String.Format("NoKonfirmasiKenek = '{0}'", noKonfirmasiKenek), String.Format("KodeKenek = '{0}', MB = '{1}', MO = '{2}'", EscapeSqlText(p_.KodeKenekBaru), EscapeSqlText(p_.UserId), Date.Now.ToString("yyyy-MM-dd HH:mm:ss")))

            '------Insert Tracking-----
            Dim ctrTracking As New Process_Tracking(Common.ConnectionString)
            Dim notesTracking As String = String.Format("Pindah Kenek. Diganti oleh : {0}", p_.KodeKenekBaru)
            ' Packages are read again after the bulk update, so each one gets a tracking row with
            ' status CommonCode._Status_03 and a note naming the new kenek.
            If ctrPengirimanPaket.GetDataFilter(String.Format("NoKonfirmasiKenek = '{0}'", noKonfirmasiKenek)).IsHasResult Then
                For Each rowPengirimanPaket As Process_PengirimanPaketRow In ctrPengirimanPaket.Rows
                    ctrTracking.Insert(rowPengirimanPaket.NoPengiriman, CommonCode._Status_03, p_.Lintang, p_.Bujur, notesTracking, p_.UserId, Date.Now, Nothing, Nothing)
                Next
            End If

            hasil.Result = CommonCode._Success
            hasil.Message = String.Empty

            Return hasil
        Else
            Return hasil
        End If
    End Function

    ''' <summary>
    ''' Lists agent confirmations for the KodeAgen argument dated within the last three days, newest
    ''' first. A failed authentication returns the empty list created at the start.
    ''' </summary>
    Public Function DaftarKonfirmasiSuratJalanAgen(KodeAgen As String, UserId As String, Authentication As String, Code As String) As System.Collections.Generic.List(Of DaftarKonfirmasiSuratJalanAgen) Implements I_BRIVETROService.DaftarKonfirmasiSuratJalanAgen

        Dim hasil As New List(Of DaftarKonfirmasiSuratJalanAgen)

        Dim secUsr As New Security_WebUser(Common.ConnectionString)
        If Code = CommonCode._ApiKey AndAlso secUsr.GetDataByKey(UserId).IsHasResult AndAlso Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = secUsr.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso secUsr.Row.Suspended = CommonCode._No AndAlso secUsr.Row.Active = CommonCode._Yes Then

            Dim listKonfirmasiSuratJalan As New List(Of DaftarKonfirmasiSuratJalanAgen)
            Dim viewKonfirmasiSuratJalanAgen As New ViewKonfirmasiSuratJalanAgen(Common.ConnectionString)

            ' Uses the same three-day window as the kenek list. The agent code comes from the
            ' parameter, not from the authenticated user.
            Dim q As String = String.Format("KodeAgen = '{0}' and convert(varchar(20), TglKonfirmasi, 112) >= '{1}' order by TglKonfirmasi desc", EscapeSqlText(KodeAgen), Date.Now.AddDays(-3).ToString("yyyyMMdd"))

            If viewKonfirmasiSuratJalanAgen.GetDataFilter(q).IsHasResult Then
                For Each rowKonfirmasiSuratJalanAgen As ViewKonfirmasiSuratJalanAgenRow In viewKonfirmasiSuratJalanAgen.Rows
                    Dim konfirmasiSuratJalanAgen_ As New DaftarKonfirmasiSuratJalanAgen
                    konfirmasiSuratJalanAgen_.NoKonfirmasiSuratJalan = rowKonfirmasiSuratJalanAgen.NoKonfirmasiSuratJalan
                    konfirmasiSuratJalanAgen_.TglKonfirmasi = String.Empty
                    If Not rowKonfirmasiSuratJalanAgen.TglKonfirmasiIsNull Then
                        konfirmasiSuratJalanAgen_.TglKonfirmasi = rowKonfirmasiSuratJalanAgen.TglKonfirmasi.Value.ToString("dd-MMM-yyyy HH:mm")
                    End If
                    konfirmasiSuratJalanAgen_.NoSuratJalan = rowKonfirmasiSuratJalanAgen.NoSuratJalan
                    konfirmasiSuratJalanAgen_.TglSuratJalan = String.Empty
                    If Not rowKonfirmasiSuratJalanAgen.TglSuratJalanIsNull Then
                        konfirmasiSuratJalanAgen_.TglSuratJalan = rowKonfirmasiSuratJalanAgen.TglSuratJalan.Value.ToString("dd-MMM-yyyy HH:mm")
                    End If

                    ' JumlahSTT in the result comes from the QtyPaket column.
                    konfirmasiSuratJalanAgen_.JumlahSTT = rowKonfirmasiSuratJalanAgen.QtyPaket
                    konfirmasiSuratJalanAgen_.Catatan = rowKonfirmasiSuratJalanAgen.Catatan

                    konfirmasiSuratJalanAgen_.DestinationPoint = rowKonfirmasiSuratJalanAgen.DestinationPoint
                    konfirmasiSuratJalanAgen_.KodePerjalanan = rowKonfirmasiSuratJalanAgen.KodePerjalanan
                    konfirmasiSuratJalanAgen_.NoPlatKendaraan = rowKonfirmasiSuratJalanAgen.NoPlatKendaraan
                    konfirmasiSuratJalanAgen_.KodeAgen = rowKonfirmasiSuratJalanAgen.KodeAgen
                    konfirmasiSuratJalanAgen_.AgenPembuatSJ = String.Format("{0} [{1}]", rowKonfirmasiSuratJalanAgen.AgenPembuatSJ, rowKonfirmasiSuratJalanAgen.KodeAgenPembuatSJ)
                    konfirmasiSuratJalanAgen_.AgenPenerimaSJ = String.Format("{0} [{1}]", rowKonfirmasiSuratJalanAgen.AgenPenerimaSJ, rowKonfirmasiSuratJalanAgen.KodeAgenPenerimaSJ)

                    listKonfirmasiSuratJalan.Add(konfirmasiSuratJalanAgen_)
                Next
            End If

            hasil = listKonfirmasiSuratJalan

            Return hasil
        Else
            Return hasil
        End If
    End Function

    ''' <summary>
    ''' Doubles single quotes for use in '...' SQL literals. Unlike QuoteSqlValue, it returns
    ''' Nothing for Nothing; String.Format renders that as an empty string, so the resulting literal
    ''' is the same.
    ''' </summary>
    Private Shared Function EscapeSqlText(value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

End Class
