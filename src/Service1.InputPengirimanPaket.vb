Imports System.ServiceModel.Activation
Imports System.Web
Imports RensaTix.DataLib
Imports RensaTix.DataLib.SqlClient
Imports System.Data.SqlClient
Partial Public Class Service1
    Implements I_BRIVETROService

    ''' <summary>
    ''' Authenticates the caller, then prices a B2B shipment. It finds the price per koli for the
    ''' pickup, destination, service and customer, scales it by a weight multiplier and adds
    ''' optional insurance. The totals are rounded to 500 or 1000, and the result also carries the
    ''' destination agent and the list of available trips. A missing price or any exception returns
    ''' Failed with every numeric field zeroed. A failed authentication returns an object whose only
    ''' set field is Result.
    ''' </summary>
    Public Function CekTarifB2B(p_ As CekTarifB2B) As CekTarifB2B_Execution Implements I_BRIVETROService.CekTarifB2B
        Dim Result_ As New CekTarifB2B_Execution
        ' Failed is the default, so a call that fails authentication falls through to the final
        ' Return and still reports failure.
        Result_.Result = CommonCode._Failed

        Dim Security_WebUser_ As New Security_WebUser(Common.ConnectionString)

        ' All of these must hold: the API key matches, the user exists, the password matches, the
        ' user is not suspended and the user is active. The password comparison strips
        ' CommonCode._Tambah and CommonCode._Spasi from both sides before comparing. AndAlso
        ' short-circuits, so Row is only read after GetDataByKey has found the user.
        If p_.Code = CommonCode._ApiKey AndAlso Security_WebUser_.GetDataByKey(p_.UserId).IsHasResult AndAlso p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = Security_WebUser_.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso (Security_WebUser_.Row.Suspended = CommonCode._No And Security_WebUser_.Row.Active = CommonCode._Yes) Then
            'Baru dilakukan pengecekan dengan API Key
            Dim KodeAgen As String = Security_WebUser_.Row.EmployeeCode

            ' Created before the Try so that the Catch block can return whatever trips were
            ' collected before a failure.
            Dim _LIST_JadwalPerjalananTersedia As New List(Of DaftarPerjalananTersedia)

            Try
                'Cek dulu ada tarifnya gak, klo gak ada tarifnya tidak diproses.
                Dim Administration_PriceListB2B_ As New Administration_PriceListB2B(Common.ConnectionString)
                Dim _HargaPerKoli As Decimal = 0
                Dim _MaxKgPerKoli As Decimal = 0

                ' Each input has its single quotes doubled before it is placed into the filter
                ' text. TopN 1 keeps only the first matching price row.
                If Administration_PriceListB2B_.GetDataFilterTopN(String.Format("KodePickup = '{0}' and KodeDestinasi = '{1}' and KodeLayanan = '{2}' and KodeCustomer = '{3}'", Replace(p_.KodePickup, "'", "''"), Replace(p_.KodeDestinasi, "'", "''"), Replace(p_.KodeLayanan, "'", "''"), Replace(p_.KodeCustomer, "'", "''")), 1).IsHasResult = True Then
                    ' Any exception raised while reading these row values ends in the Catch block
                    ' below and is returned as Failed with the exception message.
                    _HargaPerKoli = Administration_PriceListB2B_.Row.HargaPerKoli.Value
                    _MaxKgPerKoli = Administration_PriceListB2B_.Row.MaxKgPerKoli.Value
                End If

                ' A zero price counts as "no price list". This covers both a missing row and a row
                ' whose HargaPerKoli is stored as 0.
                If _HargaPerKoli = 0 Then
                    'Masih kosong berarti belum ada pricelist
                    Result_.Result = CommonCode._Failed
                    Result_.Message = "Maaf. Price List belum tersedia"
                    'Supaya tidak bingung ranahnya apps
                    Result_.MaxBeratPerKoli = 0
                    Result_.Koli = 0
                    Result_.PengaliKoli = 0
                    Result_.BiayaAsuransi = 0
                    Result_.PersenDiskonSpesial = 0
                    Result_.NilaiDiskonSpesial = 0
                    Result_.PersenDiskonUmum = 0
                    Result_.NilaiDiskonUmum = 0
                    Result_.BiayaKirimDasar = 0
                    Result_.TotalBiayaTanpaAsuransi = 0
                    Result_.TotalBiayaKirim = 0
                    Result_.Catatan = String.Empty
                    Result_.KodeAgenTujuan = String.Empty
                    Result_.AgenTujuan = String.Empty
                    Result_.daftarPerjalananTersediaList = _LIST_JadwalPerjalananTersedia
                    Return Result_
                End If

                ' The multiplier stays 1 whenever Berat is at or below MaxKgPerKoli, so light
                ' parcels pay exactly one price unit per koli.
                Dim PengaliKgPerkoli As Decimal = 1
                'Kalau Berat Kirim > MaxKgPerkoli Maka hitung berapa pengali Koli nya
                If p_.Berat > _MaxKgPerKoli Then
                    Dim _Result As Decimal = p_.Berat / _MaxKgPerKoli
                    Dim _Result_Integer As Integer = Math.Floor(p_.Berat / _MaxKgPerKoli)

                    Dim _Decimal As Decimal = 0
                    ' Only the fraction above whole multiples of MaxKgPerKoli is rounded, and it
                    ' is always rounded up to the next quarter.
                    Dim _Result_Decimal As Decimal = _Result - _Result_Integer

                    ' Example with MaxKgPerKoli 10: Berat 23 gives 2.3, fraction 0.3, so the
                    ' multiplier is 2.5. Berat 28 gives 2.8, fraction 0.8, so the multiplier is 3.
                    ' Berat 30 gives exactly 3, so it stays 3.
                    If _Result_Decimal = 0 Then
                        _Decimal = 0
                    ElseIf _Result_Decimal > 0 And _Result_Decimal <= 0.25 Then
                        _Decimal = 0.25
                    ElseIf _Result_Decimal > 0.25 And _Result_Decimal <= 0.5 Then
                        _Decimal = 0.5
                    ElseIf _Result_Decimal > 0.5 And _Result_Decimal <= 0.75 Then
                        _Decimal = 0.75
                    Else
                        _Decimal = 1
                    End If

                    PengaliKgPerkoli = _Result_Integer + _Decimal

                End If

                'Berikutnya baru kita hitung asurannsinya berdasarkan Nilai Barang
                Dim _BiayaAsuransi As Decimal = 0
                ' Insurance is charged only when Asuransi equals CommonCode._Yes. It is a
                ' configured percentage of NilaiBarang plus a fixed admin fee, and both values are
                ' read from app config on every call. Example: at 0.2 percent, NilaiBarang
                ' 1,000,000 with an admin fee of 5,000 gives 2,000 + 5,000 = 7,000.
                If p_.Asuransi = CommonCode._Yes Then
                    Dim _PersentaseAsuransi As Decimal = GetAppConfig("PersentaseAsuransi")
                    Dim _BiayaAdminAsuransi As Decimal = GetAppConfig("BiayaAdminAsuransi")

                    _BiayaAsuransi = (_PersentaseAsuransi / 100) * p_.NilaiBarang + _BiayaAdminAsuransi
                End If

                'Berikutnya baru kita hitung
                Dim _TotalBiayaTanpaAsuransi As Decimal = p_.Koli * PengaliKgPerkoli * _HargaPerKoli
                ' The insurance is added before rounding, and each total is rounded on its own
                ' below. The rounded TotalBiayaKirim therefore need not equal the rounded
                ' TotalBiayaTanpaAsuransi plus BiayaAsuransi.
                Dim _TotalBiayaKirim As Decimal = (p_.Koli * PengaliKgPerkoli * _HargaPerKoli) + _BiayaAsuransi

                'Ini buat cek cabang tujuan, klo Agen tujuan itu bisa menerima paket, kirim paket dianggap masuk agen tanpa cabang
                Dim KodeAgenTujuan As String = String.Empty
                Dim NamaAgenTujuan As String = String.Empty
                Dim Administration_Agent_ As New Administration_Agent(Common.ConnectionString)
                ' Picks the first agent at the destination that has both PengirimanPaket and
                ' PenerimaanPaket set to 'Yes'. If none exists, both destination fields stay empty
                ' strings.
                If Administration_Agent_.GetDataFilterTopN(String.Format("KodeDestinasi = '{0}' AND PengirimanPaket = 'Yes' AND PenerimaanPaket = 'Yes'", Replace(p_.KodeDestinasi, "'", "''")), 1).IsHasResult = True Then
                    KodeAgenTujuan = Administration_Agent_.Row.KodeAgen
                    NamaAgenTujuan = Administration_Agent_.Row.NamaAgen
                End If

                Dim KodePickupAgenAsal As String = String.Empty
                ' The same Administration_Agent_ object is reused, so this query replaces its Row.
                ' The origin pickup code is filled only when the caller's own agent both sends and
                ' receives parcels. Otherwise an empty string goes into the trip query.
                If Administration_Agent_.GetDataFilterTopN(String.Format("KodeAgen = '{0}' AND PengirimanPaket = 'Yes' AND PenerimaanPaket = 'Yes'", KodeAgen), 1).IsHasResult = True Then
                    KodePickupAgenAsal = Administration_Agent_.Row.KodePickup
                End If

                'Ini buat cek Jadwal Terdekat
                '1. Pull data (Baru pakai bahasa manusia, blm pakai IntelliSense):
                '   Cek dulu CONFIGURABLE-nya. Kadang bermanfaat :)
                '   Ambil daftar Jadwal dan Masukkan di sini
                Dim _Query As New SqlRunnerEngine(Common.ConnectionString)
                ' The resource query template takes, in order: the caller's agent code, the
                ' escaped destination code and the origin pickup code. Its first result table is
                ' read as the list of trips.
                _Query.SelectScript(String.Format(My.Resources.Query_JadwalPerjalanan_Tersedia_PengirimanPaket, KodeAgen, Replace(p_.KodeDestinasi, "'", "''"), KodePickupAgenAsal))
                If _Query.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                    For i As Integer = 0 To _Query.RunnerDataSet.Tables(0).Rows.Count - 1
                        Dim _DaftarPerjalananTersediaList As New DaftarPerjalananTersedia
                        _DaftarPerjalananTersediaList.KodePerjalanan = _Query.RunnerDataSet.Tables(0).Rows(i)("KodePerjalanan")
                        _DaftarPerjalananTersediaList.OriginDestination = _Query.RunnerDataSet.Tables(0).Rows(i)("OriginDestination")
                        ' The departure time is formatted as "dd-MMM-yyyy HH:mm". The month
                        ' abbreviation follows the current thread culture.
                        _DaftarPerjalananTersediaList.WaktuKeberangkatan = CDate(_Query.RunnerDataSet.Tables(0).Rows(i)("WaktuKeberangkatan")).ToString("dd-MMM-yyyy HH:mm")
                        _DaftarPerjalananTersediaList.TipeBus = _Query.RunnerDataSet.Tables(0).Rows(i)("TipeBus")
                        _DaftarPerjalananTersediaList.NoPlatKendaraan = _Query.RunnerDataSet.Tables(0).Rows(i)("NoPlatKendaraan")
                        _LIST_JadwalPerjalananTersedia.Add(_DaftarPerjalananTersediaList)
                    Next

                End If

                'Round Up dengan kelipatan 1000
                Dim _Remainder_TotalBiayaTanpaAsuransi As Decimal = _TotalBiayaTanpaAsuransi Mod 1000
                If _Remainder_TotalBiayaTanpaAsuransi >= 0 And _Remainder_TotalBiayaTanpaAsuransi <= 200 Then
                    _TotalBiayaTanpaAsuransi = _TotalBiayaTanpaAsuransi - _Remainder_TotalBiayaTanpaAsuransi
                ElseIf _Remainder_TotalBiayaTanpaAsuransi > 200 And _Remainder_TotalBiayaTanpaAsuransi <= 500 Then
                    Dim _Addin As Decimal = 500 - _Remainder_TotalBiayaTanpaAsuransi
                    _TotalBiayaTanpaAsuransi = _TotalBiayaTanpaAsuransi + _Addin
                ElseIf _Remainder_TotalBiayaTanpaAsuransi > 500 And _Remainder_TotalBiayaTanpaAsuransi < 1000 Then
                    Dim _Addin As Decimal = 1000 - _Remainder_TotalBiayaTanpaAsuransi
                    _TotalBiayaTanpaAsuransi = _TotalBiayaTanpaAsuransi + _Addin
                End If

                ' The same rule is applied to the total that includes insurance. Example: 60,000 +
                ' 7,000 = 67,000 has remainder 0 and is unchanged, while 60,000 + 7,300 = 67,300
                ' becomes 67,500.
                Dim _Remainder_TotalBiayaKirim As Decimal = _TotalBiayaKirim Mod 1000
                If _Remainder_TotalBiayaKirim >= 0 And _Remainder_TotalBiayaKirim <= 200 Then
                    _TotalBiayaKirim = _TotalBiayaKirim - _Remainder_TotalBiayaKirim
                ElseIf _Remainder_TotalBiayaKirim > 200 And _Remainder_TotalBiayaKirim <= 500 Then
                    Dim _Addin As Decimal = 500 - _Remainder_TotalBiayaKirim
                    _TotalBiayaKirim = _TotalBiayaKirim + _Addin
                ElseIf _Remainder_TotalBiayaKirim > 500 And _Remainder_TotalBiayaKirim < 1000 Then
                    Dim _Addin As Decimal = 1000 - _Remainder_TotalBiayaKirim
                    _TotalBiayaKirim = _TotalBiayaKirim + _Addin
                End If

                Result_.Result = CommonCode._Success
                Result_.Message = String.Empty

                ' MaxBeratPerKoli and PengaliKoli are returned so the client can show how the
                ' multiplier was derived.
                Result_.MaxBeratPerKoli = _MaxKgPerKoli
                Result_.Koli = p_.Koli
                Result_.PengaliKoli = PengaliKgPerkoli
                Result_.BiayaAsuransi = _BiayaAsuransi
                Result_.PersenDiskonSpesial = 0
                Result_.NilaiDiskonSpesial = 0
                Result_.PersenDiskonUmum = 0
                Result_.NilaiDiskonUmum = 0
                ' BiayaKirimDasar carries the price per single koli, not a total. The discount
                ' fields are always 0 in this method.
                Result_.BiayaKirimDasar = _HargaPerKoli
                Result_.TotalBiayaTanpaAsuransi = _TotalBiayaTanpaAsuransi
                Result_.TotalBiayaKirim = _TotalBiayaKirim
                Result_.Catatan = String.Empty
                Result_.KodeAgenTujuan = KodeAgenTujuan
                Result_.AgenTujuan = NamaAgenTujuan

                ' The trip list may be empty when the schedule query returns no rows. An empty
                ' list does not affect Result.
                Result_.daftarPerjalananTersediaList = _LIST_JadwalPerjalananTersedia

                Return Result_
            Catch ex As Exception
                Result_.Result = CommonCode._Failed
                Result_.Message = ex.Message
                'Supaya tidak bingung ranahnya apps
                Result_.MaxBeratPerKoli = 0
                Result_.Koli = 0
                Result_.PengaliKoli = 0
                Result_.BiayaAsuransi = 0
                Result_.PersenDiskonSpesial = 0
                Result_.NilaiDiskonSpesial = 0
                Result_.PersenDiskonUmum = 0
                Result_.NilaiDiskonUmum = 0
                Result_.BiayaKirimDasar = 0
                Result_.TotalBiayaTanpaAsuransi = 0
                Result_.TotalBiayaKirim = 0
                Result_.Catatan = String.Empty
                Result_.KodeAgenTujuan = String.Empty
                Result_.AgenTujuan = String.Empty
                Result_.daftarPerjalananTersediaList = _LIST_JadwalPerjalananTersedia
                Return Result_
            End Try
        End If

        ' Reached only when authentication fails. Here Result is Failed and every other field
        ' keeps its default value.
        Return Result_
    End Function

    ''' <summary>
    ''' Authenticates the caller, then stores a new shipment. It computes the agent's share from the
    ''' caller-supplied TotalBiayaTanpaAsuransi and generates a daily shipment number. Once the
    ''' shipment is inserted, it inserts or refreshes the status-01 tracking row. Prices and totals
    ''' are written exactly as received and are not recalculated here.
    ''' </summary>
    Public Function InputPengirimanPaket(p_ As InputPengirimanPaket) As InputPengirimanPaket_Execution Implements I_BRIVETROService.InputPengirimanPaket
        Dim Result_ As New InputPengirimanPaket_Execution
        Result_.Result = CommonCode._Failed

        Dim Security_WebUser_ As New Security_WebUser(Common.ConnectionString)

        If p_.Code = CommonCode._ApiKey AndAlso Security_WebUser_.GetDataByKey(p_.UserId).IsHasResult AndAlso p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = Security_WebUser_.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso (Security_WebUser_.Row.Suspended = CommonCode._No And Security_WebUser_.Row.Active = CommonCode._Yes) Then
            'Baru dilakukan pengecekan dengan API Key

            Dim _Qty As Object = Nothing
            If p_.Qty <> 0 Then
                _Qty = p_.Qty
            End If

            Dim _Koli As Object = Nothing
            If p_.Koli <> 0 Then
                _Koli = p_.Koli
            End If

            Dim _PengaliKoli As Object = Nothing
            If p_.PengaliKoli <> 0 Then
                _PengaliKoli = p_.PengaliKoli
            End If

            Dim _Berat As Object = Nothing
            If p_.Berat <> 0 Then
                _Berat = p_.Berat
            End If

            Dim _Panjang As Object = Nothing
            If p_.Panjang <> 0 Then
                _Panjang = p_.Panjang
            End If

            Dim _Lebar As Object = Nothing
            If p_.Lebar <> 0 Then
                _Lebar = p_.Lebar
            End If

            Dim _Tinggi As Object = Nothing
            If p_.Tinggi <> 0 Then
                _Tinggi = p_.Tinggi
            End If

            Dim _BeratDimensi As Object = Nothing
            If p_.BeratDimensi <> 0 Then
                _BeratDimensi = p_.BeratDimensi
            End If

            Dim _BeratFinal As Object = Nothing
            If p_.BeratFinal <> 0 Then
                _BeratFinal = p_.BeratFinal
            End If

            '   2b. Mapping kode Agen pembuat POG - Percentage Commissionable_Typed
            Dim KodeAgen As String = Security_WebUser_.Row.EmployeeCode
            Dim NamaAgen As String = KodeAgen

            Dim Administration_Agent_ As New Administration_Agent(Common.ConnectionString)
            Dim PersenPengirimanPaket As Decimal = 0
            Dim TotalPengirimanPaket As Decimal = 0
            ' When no agent record is found, both the commission percent and the commission amount
            ' stay 0.
            If Administration_Agent_.GetDataByKey(KodeAgen).IsHasResult = True Then
                'Ambil Data Persentase Pengiriman Paket berdasarkan Master Agen
                PersenPengirimanPaket = Administration_Agent_.Row.PersenPengirimanPaket.Value
                ' The agent's share is a percentage of TotalBiayaTanpaAsuransi. It is then rounded
                ' by the same 200/500/1000 rule used in CekTarifB2B. Example: 10 percent of 61,500
                ' is 6,150, remainder 150, so the share becomes 6,000.
                TotalPengirimanPaket = (PersenPengirimanPaket / 100) * p_.TotalBiayaTanpaAsuransi
                'Pembulatan
                Dim _Remainder_TotalBiayaTanpaAsuransi As Decimal = TotalPengirimanPaket Mod 1000
                If _Remainder_TotalBiayaTanpaAsuransi >= 0 And _Remainder_TotalBiayaTanpaAsuransi <= 200 Then
                    TotalPengirimanPaket = TotalPengirimanPaket - _Remainder_TotalBiayaTanpaAsuransi
                ElseIf _Remainder_TotalBiayaTanpaAsuransi > 200 And _Remainder_TotalBiayaTanpaAsuransi <= 500 Then
                    Dim _Addin As Decimal = 500 - _Remainder_TotalBiayaTanpaAsuransi
                    TotalPengirimanPaket = TotalPengirimanPaket + _Addin
                ElseIf _Remainder_TotalBiayaTanpaAsuransi > 500 And _Remainder_TotalBiayaTanpaAsuransi < 1000 Then
                    Dim _Addin As Decimal = 1000 - _Remainder_TotalBiayaTanpaAsuransi
                    TotalPengirimanPaket = TotalPengirimanPaket + _Addin
                End If

                NamaAgen = Administration_Agent_.Row.NamaAgen
            End If

            Dim NoPengiriman As String = String.Empty

            ' The number prefix is "PG", the last four characters of KodeAgen and today's date as
            ' yyMMdd. KodeAgen must therefore be at least four characters long, or Substring
            ' throws.
            Dim _NoCustomer As String = String.Format("PG{0}{1}", KodeAgen.Substring(KodeAgen.Length - 4), DateTime.Now.ToString("yyMMdd"))
            Dim Process_PengirimanPaket_ As New Process_PengirimanPaket(Common.ConnectionString)
            ' The ORDER BY inside the filter sorts descending, so the single row returned holds
            ' the highest number carrying today's prefix.
            If Process_PengirimanPaket_.GetDataFilterTopN(String.Format("NoPengiriman like '{0}%' order by NoPengiriman desc", _NoCustomer), 1).IsHasResult Then
                '   Berarti yang terakhir No Pendaftaran sudah pernah ada
                '   Baru penggantian angka
                NoPengiriman = _NoCustomer & (CInt(Right(Process_PengirimanPaket_.Row.NoPengiriman, 4)) + 1).ToString.PadLeft(4, "0"c)
            Else
                ' The first shipment of the day for this agent and prefix starts at 0001.
                NoPengiriman = _NoCustomer & "0001"
            End If

            ' Every argument is positional, so their order must match Insert's parameter list
            ' exactly. The new row gets status CommonCode._Status_01, the creating agent, the
            ' commission percent and amount, and the current time. On FAILED the method returns
            ' without writing any tracking row.
            If Process_PengirimanPaket_.Insert(NoPengiriman, DateTime.Now, p_.TipeCustomer, p_.KodeCustomer, p_.NamaCustomer, p_.AlamatCustomer, p_.TelpCustomer, p_.Email, p_.PIC, p_.NamaPenerima, p_.AlamatPenerima, p_.TelpPenerima, p_.KodePickup, p_.KodeDestinasi, p_.KodeProduk, p_.KodeLayanan, p_.PaketKonten, _Qty, _Koli, _PengaliKoli, p_.FlagKoli, _Berat, _Panjang, _Lebar, _Tinggi, _BeratDimensi, _BeratFinal, p_.Asuransi, p_.NilaiBarang, p_.BiayaAsuransi, p_.PersenDiskon, p_.Diskon, p_.PersenDiskonSpesial, p_.DiskonSpesial, p_.BiayaKirimDasar, p_.TotalBiayaTanpaAsuransi, p_.TotalBiayaKirim, CommonCode._Status_01, KodeAgen, PersenPengirimanPaket, TotalPengirimanPaket, KodeAgen, DateTime.Now, Nothing, Nothing, p_.KodeAgenPenerima, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).Result = RESULTTYPE.FAILED Then
                Result_.Result = CommonCode._Failed
                Result_.Message = "Gagal menyimpan data Pengiriman Paket. Periksa kembali data yang di-input"
                Result_.NoPengiriman = String.Empty
                Return Result_
            End If

            Dim Process_Tracking_ As New Process_Tracking(Common.ConnectionString)
            ' Looks for an existing tracking row for this shipment with status 01. If none exists,
            ' one is inserted with the sender's coordinates and a "Diterima Agen" note.
            If Not Process_Tracking_.GetDataFilterTopN(String.Format("NoPengiriman = '{0}' and KodeStatus = '{1}'", NoPengiriman, CommonCode._Status_01), 1).IsHasResult Then
                Process_Tracking_.Insert(NoPengiriman, CommonCode._Status_01, p_.Lintang, p_.Bujur, String.Format("Diterima Agen {0}", NamaAgen), KodeAgen, DateTime.Now, Nothing, Nothing)
            Else
                Dim _Id As Object = Process_Tracking_.Row.Id
                ' BeginUpdate must come before the UpdateRow assignments, and Update() commits
                ' them. Only the coordinates, the note, MB and MO are changed.
                Process_Tracking_.BeginUpdate(_Id)
                Process_Tracking_.UpdateRow.Lintang = p_.Lintang
                Process_Tracking_.UpdateRow.Bujur = p_.Bujur
                Process_Tracking_.UpdateRow.Catatan = String.Format("Diterima Agen {0}", NamaAgen)
                Process_Tracking_.UpdateRow.MB = KodeAgen
                Process_Tracking_.UpdateRow.MO = DateTime.Now
                Process_Tracking_.Update()
            End If

            ' The outcome of the tracking insert or update is not checked. Success is reported as
            ' soon as the shipment row has been inserted.
            Result_.Result = CommonCode._Success
            Result_.Message = String.Empty
            Result_.NoPengiriman = NoPengiriman

            Return Result_


        End If

        ' Reached only when authentication fails. Result is Failed and NoPengiriman is unset.
        Return Result_
    End Function

    ''' <summary>
    ''' Returns the shipments that the given agent created, excluding those with FlagProduk 'M',
    ''' newest first. The filter string itself contains no date condition. The result is an empty
    ''' list when authentication fails or when KodeAgen is not the caller's own code.
    ''' </summary>
    Public Function PengirimanPaketHariIni(KodeAgen As String, UserId As String, Authentication As String, Code As String) As List(Of PengirimanPaketHariIni) Implements I_BRIVETROService.PengirimanPaketHariIni
        Dim Result_ As New List(Of PengirimanPaketHariIni)

        Dim Security_WebUser_ As New Security_WebUser(Common.ConnectionString)

        If Code = CommonCode._ApiKey AndAlso Security_WebUser_.GetDataByKey(UserId).IsHasResult AndAlso Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = Security_WebUser_.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso (Security_WebUser_.Row.Suspended = CommonCode._No And Security_WebUser_.Row.Active = CommonCode._Yes) Then
            'Baru dilakukan pengecekan dengan API Key

            Dim _List_ As New List(Of PengirimanPaketHariIni)

            Dim ViewPengirimanPaketHariIni_ As New ViewPengirimanPaketHariIni(Common.ConnectionString)
            ' A caller may only list its own agent code. The comparison ignores case.
            If Not String.Equals(KodeAgen, Security_WebUser_.Row.EmployeeCode, StringComparison.OrdinalIgnoreCase) Then
                Return Result_
            End If
            ' KodeAgen has its quotes doubled before it enters the filter. The order clause rides
            ' inside the filter string.
            If ViewPengirimanPaketHariIni_.GetDataFilter(String.Format("KodeAgen = '{0}' and FlagProduk <> '{1}' order by TglPengiriman desc", Replace(KodeAgen, "'", "''"), "M")).IsHasResult Then
                For Each _Row As ViewPengirimanPaketHariIniRow In ViewPengirimanPaketHariIni_.Rows
                    Dim _Result As New PengirimanPaketHariIni
                    _Result.NoPengiriman = _Row.NoPengiriman
                    ' TglPengiriman and TotalBiayaKirim are read with .Value, while a missing
                    ' BeratFinal becomes 0 through GetValueOrDefault.
                    _Result.TglPengiriman = _Row.TglPengiriman.Value.ToString("dd-MMM-yyyy HH:mm")
                    _Result.TipeCustomer = _Row.TipeCustomer
                    _Result.NamaCustomer = _Row.NamaCustomer
                    _Result.NamaPenerima = _Row.NamaPenerima
                    _Result.AlamatPenerima = _Row.AlamatPenerima
                    _Result.KodePickup = _Row.KodePickup
                    _Result.PickupPoint = _Row.PickupPoint
                    _Result.KodeDestinasi = _Row.KodeDestinasi
                    _Result.DestinationPoint = _Row.DestinationPoint
                    _Result.KodeProduk = _Row.KodeProduk
                    _Result.NamaProduk = _Row.NamaProduk
                    _Result.Qty = _Row.Qty
                    _Result.BeratFinal = _Row.BeratFinal.GetValueOrDefault()
                    _Result.PaketKonten = _Row.PaketKonten
                    _Result.TotalBiayaKirim = _Row.TotalBiayaKirim.Value
                    _Result.KodeAgen = _Row.KodeAgen
                    _Result.NamaAgenPembuat = _Row.NamaAgenPembuat
                    _Result.KodeAgenPenerima = _Row.KodeAgenPenerima
                    _Result.NamaAgenPenerima = _Row.NamaAgenPenerima
                    _Result.FlagKoli = _Row.FlagKoli
                    _Result.KoliAkhir = _Row.KoliAkhir
                    _List_.Add(_Result)
                Next
            End If

            ' The filled list replaces the empty default, so a caller that passes authentication
            ' but has no rows still gets an empty list.
            Result_ = _List_

            Return Result_


        End If

        ' Reached only when authentication fails, and returns an empty list.
        Return Result_
    End Function

    ''' <summary>
    ''' Returns shipments within a date range that the agent either created or is the receiving
    ''' agent for. TipeCustomer selects all, retail or B2B, matched case-insensitively. Results are
    ''' ordered oldest first.
    ''' </summary>
    Public Function PengirimanPaketRiwayat(KodeAgen As String, TipeCustomer As String, StartDate As String, EndDate As String, UserId As String, Authentication As String, Code As String) As List(Of PengirimanPaketRiwayat) Implements I_BRIVETROService.PengirimanPaketRiwayat
        Dim Result_ As New List(Of PengirimanPaketRiwayat)

        Dim Security_WebUser_ As New Security_WebUser(Common.ConnectionString)

        If Code = CommonCode._ApiKey AndAlso Security_WebUser_.GetDataByKey(UserId).IsHasResult AndAlso Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = Security_WebUser_.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso (Security_WebUser_.Row.Suspended = CommonCode._No And Security_WebUser_.Row.Active = CommonCode._Yes) Then
            'Baru dilakukan pengecekan dengan API Key

            Dim _List_ As New List(Of PengirimanPaketRiwayat)

            Dim ViewPengirimanPaketRiwayat_ As New ViewPengirimanPaketRiwayat(Common.ConnectionString)
            ' As in PengirimanPaketHariIni, a caller may only query its own agent code, and the
            ' comparison ignores case.
            If Not String.Equals(KodeAgen, Security_WebUser_.Row.EmployeeCode, StringComparison.OrdinalIgnoreCase) Then
                Return Result_
            End If
            ' This stays Nothing when TipeCustomer matches none of the three accepted values. In
            ' that case no query runs and the list is returned empty.
            Dim _ExecutionResult As ExecutionResult = Nothing

            ' Both dates are parsed with CDate under the current culture and rewritten as
            ' yyyyMMdd. They are then compared as strings against SQL Server's style-112
            ' conversion, so the range is whole days with EndDate included. A string that cannot
            ' be parsed throws here.
            Dim _StartDate As String = CDate(StartDate).ToString("yyyyMMdd")
            Dim _EndDate As String = CDate(EndDate).ToString("yyyyMMdd")

            If TipeCustomer.ToLower = "all" Then
                ' Placeholder {2} appears twice, so a shipment matches when the agent is either
                ' its creator or its receiving agent.
                _ExecutionResult = ViewPengirimanPaketRiwayat_.GetDataFilter(String.Format("convert(varchar(20), TglPengiriman, 112) >= '{0}' and convert(varchar(20), TglPengiriman, 112) <= '{1}' and (KodeAgen = '{2}' OR KodeAgenPenerima = '{2}') order by TglPengiriman", _StartDate, _EndDate, Replace(KodeAgen, "'", "''")))
            ElseIf TipeCustomer.ToLower = "retail" Then
                ' Retail and B2B use the same filter as the "all" case, with a TipeCustomer
                ' condition added in front.
                _ExecutionResult = ViewPengirimanPaketRiwayat_.GetDataFilter(String.Format("TipeCustomer = '{0}' and convert(varchar(20), TglPengiriman, 112) >= '{1}' and convert(varchar(20), TglPengiriman, 112) <= '{2}' and (KodeAgen = '{3}' OR KodeAgenPenerima = '{3}') order by TglPengiriman", CommonCode._Retail, _StartDate, _EndDate, Replace(KodeAgen, "'", "''")))
            ElseIf TipeCustomer.ToLower = "b2b" Then
                _ExecutionResult = ViewPengirimanPaketRiwayat_.GetDataFilter(String.Format("TipeCustomer = '{0}' and convert(varchar(20), TglPengiriman, 112) >= '{1}' and convert(varchar(20), TglPengiriman, 112) <= '{2}' and (KodeAgen = '{3}' OR KodeAgenPenerima = '{3}') order by TglPengiriman", CommonCode._B2B, _StartDate, _EndDate, Replace(KodeAgen, "'", "''")))
            End If

            ' The result object is checked for Nothing first, so an unrecognized TipeCustomer
            ' skips the loop instead of failing.
            If _ExecutionResult IsNot Nothing AndAlso _ExecutionResult.IsHasResult Then
                ' Each row is mapped field by field exactly as in PengirimanPaketHariIni,
                ' including the date format and the BeratFinal default.
                For Each _Row As ViewPengirimanPaketRiwayatRow In ViewPengirimanPaketRiwayat_.Rows
                    Dim _Result As New PengirimanPaketRiwayat
                    _Result.NoPengiriman = _Row.NoPengiriman
                    _Result.TglPengiriman = _Row.TglPengiriman.Value.ToString("dd-MMM-yyyy HH:mm")
                    _Result.TipeCustomer = _Row.TipeCustomer
                    _Result.NamaCustomer = _Row.NamaCustomer
                    _Result.NamaPenerima = _Row.NamaPenerima
                    _Result.AlamatPenerima = _Row.AlamatPenerima
                    _Result.KodePickup = _Row.KodePickup
                    _Result.PickupPoint = _Row.PickupPoint
                    _Result.KodeDestinasi = _Row.KodeDestinasi
                    _Result.DestinationPoint = _Row.DestinationPoint
                    _Result.KodeProduk = _Row.KodeProduk
                    _Result.NamaProduk = _Row.NamaProduk
                    _Result.Qty = _Row.Qty
                    _Result.BeratFinal = _Row.BeratFinal.GetValueOrDefault()
                    _Result.PaketKonten = _Row.PaketKonten
                    _Result.TotalBiayaKirim = _Row.TotalBiayaKirim.Value
                    _Result.KodeAgen = _Row.KodeAgen
                    _Result.NamaAgenPembuat = _Row.NamaAgenPembuat
                    _Result.KodeAgenPenerima = _Row.KodeAgenPenerima
                    _Result.NamaAgenPenerima = _Row.NamaAgenPenerima
                    _Result.FlagKoli = _Row.FlagKoli
                    _Result.KoliAkhir = _Row.KoliAkhir
                    _List_.Add(_Result)
                Next
            End If

            Result_ = _List_

            Return Result_


        End If

        ' Reached only when authentication fails, and returns an empty list.
        Return Result_
    End Function

End Class
