Imports System.Data.SqlClient
Imports System.Math
Imports System.Net.Mail
Imports System.Web.Script.Serialization

Partial Public Class Service1
    Implements I_BRIVETROService

#Region " --- [MAIN][Transaction][CekTarifRetail] --- "

    ''' <summary>
    ''' If the key, user, password or status check fails, _r carries only Result = _Failed: no
    ''' weight or price is computed and no message is set. Otherwise the steps run in a fixed order:
    ''' chargeable weight, tiered price, insurance, discounts, rounding, agent lookups and trip
    ''' list. The reply is then chosen from hargabarang and the destination agent.
    ''' </summary>
    Public Function CekTarifRetail(p_ As CekTarifRetail) As CekTarifRetail_Execution Implements I_BRIVETROService.CekTarifRetail

        Dim _r As New CekTarifRetail_Execution
        _r.Result = _Failed

        Dim user As New Security_WebUser(ConnectionString)
        Dim CekAgenTujuan As New Administration_Agent(ConnectionString)

        ' AndAlso keeps user.Row from being read unless GetDataByKey found the user. The password
        ' test strips every _Tambah and _Spasi from both sides before comparing. The final pair
        ' uses And, so both status comparisons are evaluated.
        If p_.Code = _ApiKey AndAlso
            user.GetDataByKey(p_.UserId).IsHasResult AndAlso
            p_.Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = user.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) _
            AndAlso (user.Row.Suspended = _No And user.Row.Active = _Yes) Then

            ' The caller's EmployeeCode serves as the agent code for the special-discount lookup,
            ' the pickup-point lookup and the trip query below.
            Dim _KodeAgen As String = user.Row.EmployeeCode

            'Menentukan Besar-nya Berat Dimensi
            Dim BeratDimensi As Decimal
            ' Volume is divided by the configured divisor, then Math.Round rounds halves to even.
            ' With a divisor of 6000, a 30 x 40 x 50 parcel gives 60000 / 6000 = 10, while 2.5
            ' would become 2 and 3.5 would become 4. The dimensional weight is not multiplied by
            ' Qty.
            BeratDimensi = (p_.Panjang * p_.Lebar * p_.Tinggi) / CommonAppConfig.Get_PembagianBeratDimensi
            BeratDimensi = Math.Round(BeratDimensi)

            'Menentukan Berat Final
            'Rumus :
            '   1.  Jika Berat Dimensi lebih besar dari Berat Real, maka di bawah ini yang di pakai
            '       Berat Final = Berat Dimensi
            '   2.  Jika Berat Dimensi lebih kecil dari Berat Real, maka di bawah ini yang di pakai
            '       Berat Final = Berat Real
            Dim BeratFinal As Decimal
            ' Real weight covers the whole quantity, and the larger of the two weights wins. Berat
            ' 2 and Qty 3 give 6, and a dimensional weight of 10 then replaces it with 10.
            BeratFinal = p_.Berat * p_.Qty
            If BeratDimensi > BeratFinal Then
                BeratFinal = BeratDimensi
            End If

            ' The charge from the first price row goes to _BiayaPickup, and every later row's
            ' charge goes to _BiayaDelivery. Both discounts below are computed from _BiayaDelivery
            ' only.
            Dim _BiayaPickup As Decimal = 0
            Dim _BiayaDelivery As Decimal = 0

            'Pencarian Tarif Kecamatan
            Dim PriceList As New Administration_PriceListRetail(ConnectionString)
            Dim KodeProduk As String = p_.KodeProduk

            Dim NamaProduk As String = String.Empty
            Dim DataProduk As Administration_ProdukRow = GetProductInformation(KodeProduk)
            If Not IsNothing(DataProduk) Then
                NamaProduk = DataProduk.NamaProduk
            End If

            ' hargabarang stays 0 when no price row matches. The final branch treats that 0 as
            ' "price list not available", whatever totalbiaya holds.
            Dim hargabarang As Decimal = 0
            Dim totalbiaya As Decimal = 0
            If KodeProduk = _Kode_Produk_Dokumen Then

                If BeratFinal = 1 Then
                    With PriceList
                        ' SqlText doubles single quotes so each code stays inside its quoted
                        ' literal. The weight 1 is also passed as a quoted value.
                        If .GetDataFilterTopN(String.Format("KodePickup = '{0}' and KodeDestinasi = '{1}' and KodeLayanan = '{2}' and BeratMin <= '{3}' and BeratMax >= '{3}'", SqlText(p_.KodePickup), SqlText(p_.KodeDestinasi), SqlText(p_.KodeLayanan), 1), 1).IsHasResult Then

                            hargabarang = CType(.Row.TarifMinDokumen, Decimal)

                            totalbiaya = p_.Qty * (BeratFinal * hargabarang)

                        End If

                    End With
                Else
                    With PriceList
                        ' CType to Integer rounds halves to even, so a fractional real weight such
                        ' as 2.5 becomes 2 here.
                        Dim _beratAwal As Integer = CType(BeratFinal, Integer)

                        ' The first kilo is priced from the weight-1 row of the document tariff
                        ' and multiplied by Qty. One kilo is taken off the remaining weight only
                        ' when that row exists.
                        If .GetDataFilterTopN(String.Format("KodePickup = '{0}' and KodeDestinasi = '{1}' and KodeLayanan = '{2}' and BeratMin <= '{3}' and BeratMax >= '{3}'", SqlText(p_.KodePickup), SqlText(p_.KodeDestinasi), SqlText(p_.KodeLayanan), 1), 1).IsHasResult Then

                            hargabarang = CType(.Row.TarifMinDokumen, Decimal)

                            totalbiaya = p_.Qty * (1 * hargabarang)

                            _beratAwal -= 1

                        End If

                        Dim hargaPerKg As Integer

                        ' Remaining kilos are charged with the parcel product's tiers, not the
                        ' document's. The query takes every row whose BeratMin is at most the
                        ' final weight, in ascending BeratMax order.
                        If .GetDataFilter(String.Format("KodePickup = '{0}' and KodeDestinasi = '{1}' and KodeProduk = '{2}' and KodeLayanan = '{3}' AND BeratMin <= '{4}' ORDER BY BeratMax ASC", SqlText(p_.KodePickup), SqlText(p_.KodeDestinasi), _Kode_Produk_Paket, SqlText(p_.KodeLayanan), BeratFinal)).IsHasResult Then

                            ' This replaces the first-kilo price, so the value later reported as
                            ' BiayaKirimDasar comes from the parcel query's row.
                            hargabarang = CType(.Row.TarifMinDokumen, Decimal)

                            hargaPerKg = CType(hargabarang, Integer)

                            ' Each row except the last consumes its full band, BeratMax - BeratMin
                            ' + 1 kilos, at its HargaPerKg, and the last row takes whatever weight
                            ' remains. With 14 kilos left and rows 1-5 at 1000, 6-10 at 900 and
                            ' 11-20 at 800: 5000 goes to pickup and 4500 to delivery. The last row
                            ' then charges 14 - 10 = 4 kilos, 4 x 800 = 3200, to delivery, adding
                            ' 12700 in all.
                            For i As Integer = 0 To .RowCount - 1

                                hargaPerKg = CType(.Rows(i).HargaPerKg, Integer)

                                Dim Jarak = .Rows(i).BeratMax - .Rows(i).BeratMin
                                Dim Jadi = Jarak + 1

                                Dim _GabunganBerat As Integer = CType(Jadi, Integer)

                                If i = .RowCount - 1 Then
                                    ' A single matching row is both first and last, so its whole
                                    ' charge counts as pickup cost. The delivery-based discounts
                                    ' then get nothing from it.
                                    If i = 0 Then
                                        _BiayaPickup += (_beratAwal * hargaPerKg)
                                    Else
                                        _BiayaDelivery += (_beratAwal * hargaPerKg)
                                    End If
                                    totalbiaya += (_beratAwal * hargaPerKg)

                                    _beratAwal = 0
                                Else
                                    If i = 0 Then
                                        _BiayaPickup += (_GabunganBerat * hargaPerKg)
                                    Else
                                        _BiayaDelivery += (_GabunganBerat * hargaPerKg)
                                    End If
                                    totalbiaya += (_GabunganBerat * hargaPerKg)

                                    _beratAwal -= _GabunganBerat
                                End If

                            Next
                        End If
                    End With
                End If

            Else
                ' Non-document products use their own tiers: rows whose BeratMin is at most the
                ' final weight, ascending by BeratMax.
                If PriceList.GetDataFilter(String.Format("KodePickup = '{0}' and KodeDestinasi = '{1}' and KodeProduk = '{2}' and KodeLayanan = '{3}' AND BeratMin <= '{4}' ORDER BY BeratMax ASC", SqlText(p_.KodePickup), SqlText(p_.KodeDestinasi), SqlText(KodeProduk), SqlText(p_.KodeLayanan), BeratFinal)).IsHasResult Then

                    ' The first row's FlagPrice decides whether the reported base cost is the flat
                    ' HargaPer5Kg or HargaPerKg.
                    If PriceList.Rows(0).FlagPrice = True Then
                        hargabarang = CType(PriceList.Row.HargaPer5Kg, Decimal)
                    Else

                        hargabarang = CType(PriceList.Row.HargaPerKg, Decimal)
                    End If
                    Dim _BeratMax As Integer = CType(BeratFinal, Integer)
                    Dim _HargaPerKg As Integer = CType(PriceList.Row.HargaPerKg, Integer)

                    ' This is the same band walk as the document branch, except that a flagged
                    ' first row adds its flat HargaPer5Kg instead of band x price. Final weight 7
                    ' with rows 1-5 flagged at 20000 and 6-10 at 3000: 20000 goes to pickup and
                    ' total, leaving 7 - 5 = 2 kilos. The last row then adds 2 x 3000 = 6000 to
                    ' delivery, for a total of 26000.
                    For i As Integer = 0 To PriceList.RowCount - 1
                        _HargaPerKg = CType(PriceList.Rows(i).HargaPerKg, Integer)
                        Dim Jarak = PriceList.Rows(i).BeratMax - PriceList.Rows(i).BeratMin
                        Dim Jadi = Jarak + 1
                        Dim GabunganBerat As Integer = CType(Jadi, Integer)


                        If i = PriceList.RowCount - 1 Then
                            If i = 0 Then
                                If PriceList.Rows(i).FlagPrice = True Then

                                    _BiayaPickup += PriceList.Row.HargaPer5Kg

                                Else
                                    _BiayaPickup += _BeratMax * _HargaPerKg
                                End If
                            Else
                                _BiayaDelivery += _BeratMax * _HargaPerKg
                            End If

                            If i = 0 And PriceList.Rows(i).FlagPrice = True Then

                                totalbiaya += PriceList.Rows(i).HargaPer5Kg

                            Else
                                totalbiaya += _BeratMax * _HargaPerKg

                            End If
                            _BeratMax = 0

                        Else
                            If i = 0 Then
                                If PriceList.Rows(i).FlagPrice = True Then
                                    _BiayaPickup += PriceList.Row.HargaPer5Kg
                                Else
                                    _BiayaPickup += GabunganBerat * _HargaPerKg
                                End If
                            Else
                                _BiayaDelivery += GabunganBerat * _HargaPerKg

                            End If

                            If i = 0 And PriceList.Rows(i).FlagPrice = True Then
                                totalbiaya += PriceList.Rows(i).HargaPer5Kg
                            Else
                                totalbiaya += GabunganBerat * _HargaPerKg

                            End If
                            _BeratMax -= GabunganBerat
                        End If
                    Next

                End If
            End If

            'Pencarian Tarif Asuransi
            Dim BiayaAsuransi As Decimal = Decimal.Zero
            ' Insurance is a percentage of the declared value plus a flat admin fee, both read
            ' from app config. A missing key becomes 0 through CType. With 0.2 and 5000, goods
            ' worth 1,000,000 cost 2,000 + 5,000 = 7,000.
            If p_.Asuransi = _Yes Then

                Dim PersentaseAsuransi As Decimal = CType(GetAppConfig("PersentaseAsuransi"), Decimal)
                Dim BiayaAdminAsuransi As Decimal = CType(GetAppConfig("BiayaAdminAsuransi"), Decimal)

                BiayaAsuransi = (PersentaseAsuransi / 100 * p_.NilaiBarang) + BiayaAdminAsuransi

            End If

            '[Diskon Umum]
            Dim _TanggalSekarang As String = Date.Now.ToString("yyyyMMdd")

            Dim PersenDiskon As Decimal = 0
            Dim NilaiDiskon As Decimal = 0
            Dim _Diskon As New Administration_Diskon(ConnectionString)

            ' The general discount applies only to parcel products and uses the first row whose
            ' range covers today. It is the ceiling of a percentage of delivery cost: 10 percent
            ' of 12,345 is 1,234.5, which rounds up to 1,235 and is taken off the total.
            If p_.KodeProduk = _Kode_Produk_Paket Then

                If _Diskon.GetDataFilterTopN(String.Format("convert(varchar(20), TglMulai, 112) <= '{0}' and convert(varchar(20), TglAkhir, 112) >= '{1}'", _TanggalSekarang, _TanggalSekarang), 1).IsHasResult Then

                    PersenDiskon = CType(_Diskon.Row.PersentaseDiskon, Decimal)

                    NilaiDiskon = Ceiling((PersenDiskon / 100) * _BiayaDelivery)

                    totalbiaya = totalbiaya - NilaiDiskon

                End If
            End If

            '[Diskon Khusus]
            Dim PersenDiskonSpesial As Decimal = 0
            Dim NilaiDiskonSpesial As Decimal = 0
            Dim _DiskonSpesial As New Administration_DiskonSpesial(ConnectionString)
            Dim Catatan As String = String.Empty

            If p_.KodeProduk = _Kode_Produk_Paket Then

                ' The special discount is matched on the caller's agent code and stacks with the
                ' general one. Both are computed from the same delivery cost.
                If _DiskonSpesial.GetDataFilterTopN(String.Format("KodeAgen = '{0}' and convert(varchar(20), TglMulai, 112) <= '{1}' and convert(varchar(20), TglAkhir, 112) >= '{2}'", SqlText(_KodeAgen), _TanggalSekarang, _TanggalSekarang), 1).IsHasResult Then

                    PersenDiskonSpesial = CType(_DiskonSpesial.Row.PersentaseDiskon, Decimal)

                    NilaiDiskonSpesial = Ceiling((PersenDiskonSpesial / 100) * _BiayaDelivery)

                    totalbiaya = totalbiaya - NilaiDiskonSpesial

                    Catatan = "Dapat diskon spesial"

                End If
            End If

            Dim _TotalBiaya As Decimal = totalbiaya
            Dim _total_biaya_total_ As Decimal
            ' The pre-insurance total is rounded in steps of 500. A remainder up to 200 is
            ' dropped, 201-500 rounds up to 500, and anything above 500 rounds up to the next
            ' thousand: 12,150 gives 12,000, 12,300 gives 12,500 and 12,700 gives 13,000. Decimal
            ' Mod keeps fractions, so a remainder of 200.5 rounds up. A negative total has a
            ' negative remainder, matches no branch and stays unchanged.
            _total_biaya_total_ = _TotalBiaya Mod 1000

            If _total_biaya_total_ >= 0 And _total_biaya_total_ <= 200 Then

                _TotalBiaya -= _total_biaya_total_

            ElseIf _total_biaya_total_ > 200 And _total_biaya_total_ <= 500 Then
                Dim AngkaTambahan As Decimal

                AngkaTambahan = 500 - _total_biaya_total_
                _TotalBiaya += AngkaTambahan

            ElseIf _total_biaya_total_ > 500 And _total_biaya_total_ < 1000 Then

                Dim AngkaTambahan As Decimal

                AngkaTambahan = 1000 - _total_biaya_total_


                _TotalBiaya += AngkaTambahan

            End If

            ' Insurance is added to the unrounded total, which is then rounded on its own. So
            ' 12,150 + 7,000 = 19,150 becomes 19,000, while the figure without insurance is
            ' 12,000.
            totalbiaya += BiayaAsuransi

            Dim _total_biaya_total_pakeasuransi As Decimal
            _total_biaya_total_pakeasuransi = totalbiaya Mod 1000

            If _total_biaya_total_pakeasuransi >= 0 And _total_biaya_total_pakeasuransi <= 200 Then

                totalbiaya -= _total_biaya_total_pakeasuransi

            ElseIf _total_biaya_total_pakeasuransi > 200 And _total_biaya_total_pakeasuransi <= 500 Then
                Dim AngkaTambahan As Decimal

                AngkaTambahan = 500 - _total_biaya_total_pakeasuransi
                totalbiaya += AngkaTambahan

            ElseIf _total_biaya_total_pakeasuransi > 500 And _total_biaya_total_pakeasuransi < 1000 Then

                Dim AngkaTambahan As Decimal

                AngkaTambahan = 1000 - _total_biaya_total_pakeasuransi

                totalbiaya += AngkaTambahan

            End If

            Dim _KodePickup As String = String.Empty
            ' CekAgenTujuan is reused for the next lookup, so KodePickup must be copied out before
            ' that query replaces Row. The newest agent row by CO with both parcel flags set to
            ' Yes wins.
            If CekAgenTujuan.GetDataFilterTopN(String.Format("KodeAgen = '{0}' AND PengirimanPaket = 'Yes' AND PenerimaanPaket = 'Yes' ORDER BY CO DESC", SqlText(_KodeAgen)), 1).IsHasResult Then
                _KodePickup = CekAgenTujuan.Row.KodePickup
            End If

            Dim _AgentTujuan As String = String.Empty
            Dim _AgentTujuanNama As String = String.Empty
            ' The destination agent is the newest one serving the destination with both parcel
            ' flags set. If none exists, the reply reports that there is no destination agent.
            If CekAgenTujuan.GetDataFilterTopN(String.Format("KodeDestinasi = '{0}' AND PengirimanPaket = 'Yes' AND PenerimaanPaket = 'Yes' ORDER BY CO DESC", SqlText(p_.KodeDestinasi)), 1).IsHasResult Then

                _AgentTujuan = CekAgenTujuan.Row.KodeAgen
                _AgentTujuanNama = CekAgenTujuan.Row.NamaAgen
            End If

            Dim DisplayReculer As New List(Of DaftarPerjalananTersedia)
            Dim DaftarPerjalananTersedia As New SqlRunnerEngine(ConnectionString)

            ' The resource query receives the agent code, destination and pickup code in that
            ' order. The pickup code is empty when no agent row was found.
            DaftarPerjalananTersedia.SelectScript(String.Format(My.Resources.Query_JadwalPerjalanan_Tersedia_PengirimanPaket, SqlText(_KodeAgen), SqlText(p_.KodeDestinasi), SqlText(_KodePickup)))

            If DaftarPerjalananTersedia.RunnerDataSet.Tables(0).Rows.Count > 0 Then

                For i As Integer = 0 To DaftarPerjalananTersedia.RunnerDataSet.Tables(0).Rows.Count - 1
                    Dim _newData As New DaftarPerjalananTersedia

                    _newData.KodePerjalanan = CType(DaftarPerjalananTersedia.RunnerDataSet.Tables(0).Rows(i)("KodePerjalanan"), String)
                    _newData.OriginDestination = CType(DaftarPerjalananTersedia.RunnerDataSet.Tables(0).Rows(i)("OriginDestination"), String)
                    ' Departure time is sent as text in dd-MMM-yyyy HH:mm form, with the month
                    ' abbreviation taken from the current culture.
                    _newData.WaktuKeberangkatan = CType(DaftarPerjalananTersedia.RunnerDataSet.Tables(0).Rows(i)("WaktuKeberangkatan"), Date).ToString("dd-MMM-yyyy HH:mm")
                    _newData.TipeBus = CType(DaftarPerjalananTersedia.RunnerDataSet.Tables(0).Rows(i)("TipeBus"), String)
                    _newData.NoPlatKendaraan = CType(DaftarPerjalananTersedia.RunnerDataSet.Tables(0).Rows(i)("NoPlatKendaraan"), String)
                    DisplayReculer.Add(_newData)
                Next

            End If

            ' The outcome depends on two values. No base price gives _Failed with zeroed fields. A
            ' missing destination agent gives a separate Result text, with weights filled in but
            ' zero costs. Otherwise every computed figure is returned, and the trip list is
            ' attached in all three cases.
            If hargabarang = 0 Then

                _r.Result = _Failed
                _r.Message = "Maaf. Price List belum tersedia"
                _r.KodeProduk = String.Empty
                _r.Produk = String.Empty
                _r.Berat = Decimal.Zero
                _r.BeratDimensi = Decimal.Zero
                _r.BeratFinal = Decimal.Zero
                _r.BiayaAsuransi = Decimal.Zero
                _r.PersenDiskonSpesial = Decimal.Zero
                _r.NilaiDiskonSpesial = Decimal.Zero
                _r.PersenDiskonUmum = Decimal.Zero
                _r.NilaiDiskonUmum = Decimal.Zero
                _r.BiayaKirimDasar = Decimal.Zero
                _r.TotalBiayaTanpaAsuransi = Decimal.Zero
                _r.TotalBiayaKirim = Decimal.Zero
                _r.Catatan = String.Empty
                _r.KodeAgenTujuan = String.Empty
                _r.AgenTujuan = String.Empty
                _r.daftarPerjalananTersediaList = DisplayReculer

            Else
                If _AgentTujuan = String.Empty Then
                    _r.Result = "Tidak Ada Agen Tujuan"
                    _r.Message = "Belum ada Agent yang meng-handle di Destinasi Point"
                    _r.KodeProduk = KodeProduk
                    _r.Produk = NamaProduk
                    _r.Berat = p_.Berat
                    _r.BeratDimensi = BeratDimensi
                    _r.BeratFinal = BeratFinal
                    _r.BiayaAsuransi = Decimal.Zero
                    _r.PersenDiskonSpesial = Decimal.Zero
                    _r.NilaiDiskonSpesial = Decimal.Zero
                    _r.PersenDiskonUmum = Decimal.Zero
                    _r.NilaiDiskonUmum = Decimal.Zero
                    _r.BiayaKirimDasar = Decimal.Zero
                    _r.TotalBiayaTanpaAsuransi = Decimal.Zero
                    _r.TotalBiayaKirim = Decimal.Zero
                    _r.Catatan = String.Empty
                    _r.KodeAgenTujuan = _AgentTujuan
                    _r.AgenTujuan = _AgentTujuanNama
                    _r.daftarPerjalananTersediaList = DisplayReculer
                Else
                    _r.Result = _Success
                    _r.Message = String.Empty
                    _r.KodeProduk = KodeProduk
                    _r.Produk = NamaProduk
                    _r.Berat = p_.Berat
                    _r.BeratDimensi = BeratDimensi
                    _r.BeratFinal = BeratFinal
                    _r.BiayaAsuransi = BiayaAsuransi
                    _r.PersenDiskonSpesial = PersenDiskonSpesial
                    _r.NilaiDiskonSpesial = NilaiDiskonSpesial
                    _r.PersenDiskonUmum = PersenDiskon
                    _r.NilaiDiskonUmum = NilaiDiskon
                    _r.BiayaKirimDasar = hargabarang
                    _r.TotalBiayaTanpaAsuransi = _TotalBiaya
                    _r.TotalBiayaKirim = totalbiaya
                    _r.Catatan = Catatan
                    _r.KodeAgenTujuan = _AgentTujuan
                    _r.AgenTujuan = _AgentTujuanNama
                    _r.daftarPerjalananTersediaList = DisplayReculer
                End If
            End If
        End If

        Return _r

    End Function

    ''' <summary>
    ''' Returns the product row for the code, or Nothing when the key lookup finds no row.
    ''' </summary>
    Private Function GetProductInformation(KodeProduk As String) As Administration_ProdukRow
        Dim _Result As Administration_ProdukRow

        Dim _data As New Administration_Produk(ConnectionString)

        If _data.GetDataByKey(KodeProduk).IsHasResult Then
            _Result = _data.Row
        Else
            _Result = Nothing
        End If

        Return _Result
    End Function

    ''' <summary>
    ''' Doubling each single quote keeps a value inside its SQL string literal. Nothing passes
    ''' through unchanged, and String.Format renders it as an empty string.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

#End Region


End Class
