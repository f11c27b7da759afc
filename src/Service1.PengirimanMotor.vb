Partial Public Class Service1
    Implements I_BRIVETROService


    ''' <summary>
    ''' Looks up one shipment for printing. A caller passes only when all four checks hold: Code
    ''' equals _ApiKey, UserId exists, Authentication matches the stored password once every _Tambah
    ''' and _Spasi is removed from both, and the account is not suspended and is active. The
    ''' shipment must also belong to the caller's own agent code. Discounts come from the process
    ''' record and the disclaimer from app config. If the checks fail, Result stays _Failed and no
    ''' message is set.
    ''' </summary>
    Public Function PrintPengirimanPaket(NoPengiriman As String, UserId As String, Authentication As String, Code As String) As PrintPengirimanPaket Implements I_BRIVETROService.PrintPengirimanPaket

        Dim retVal As New PrintPengirimanPaket
        retVal.Result = _Failed

        Dim User As New Security_WebUser(ConnectionString)
        ' AndAlso keeps User.Row from being read until GetDataByKey has found the user, so the
        ' order of these terms matters. Authentication is dereferenced, so it must not be Nothing.
        If Code = _ApiKey AndAlso
            User.GetDataByKey(UserId).IsHasResult AndAlso
            Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = User.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
            (User.Row.Suspended = _No And User.Row.Active = _Yes) Then

            ' The caller's EmployeeCode is used as the agent code, so a caller only ever sees
            ' shipments that the agent itself created.
            Dim KodeAgen As String = User.Row.EmployeeCode
            Dim View As New ViewTrackingPengirimanPaket(ConnectionString)
            Dim hData As New Process_PengirimanPaket(ConnectionString)
            Dim hAppConfig As New Security_AppConfig(ConnectionString)

            ' Each single quote in NoPengiriman is doubled so it stays inside the SQL literal.
            ' TopN 1 makes View.Row the first match. A shipment that exists but belongs to another
            ' agent gets the same not-found message.
            If Not View.GetDataFilterTopN(String.Format("NoPengiriman = '{0}' and KodeAgen = '{1}'", Replace(NoPengiriman, "'", "''"), KodeAgen), 1).IsHasResult Then
                ' Gagal
                retVal.Result = _Failed
                retVal.Message = "No Pengiriman (No STT) tidak ditemukan"
                Return retVal
            End If
            ' Result turns to _Success only once the shipment row is found; every field below is
            ' copied from that row.
            retVal.Result = _Success
            retVal.Message = String.Empty

            retVal.NoPengiriman = View.Row.NoPengiriman
            retVal.TglPengiriman = String.Empty
            ' An empty string stands in for a null shipment date. Otherwise the date is rendered
            ' as day, abbreviated month, four-digit year and 24-hour time.
            If Not View.Row.TglPengirimanIsNull Then
                retVal.TglPengiriman = View.Row.TglPengiriman.Value.ToString("dd-MMM-yyyy HH:mm")
            End If
            retVal.TipeCustomer = View.Row.TipeCustomer
            retVal.KodeCustomer = View.Row.KodeCustomer
            retVal.NamaCustomer = View.Row.NamaCustomer
            retVal.TelpCustomer = View.Row.TelpCustomer
            retVal.PIC = View.Row.PIC
            retVal.NamaPenerima = View.Row.NamaPenerima
            retVal.AlamatPenerima = View.Row.AlamatPenerima
            retVal.TelpPenerima = View.Row.TelpPenerima
            retVal.PickupPoint = View.Row.PickupPoint
            retVal.DestinationPoint = View.Row.DestinationPoint
            ' GetValueOrDefault turns a null weight into 0. The .Value reads of BiayaAsuransi and
            ' TotalBiayaKirim further down require those columns to be non-null, or they raise
            ' InvalidOperationException.
            retVal.BeratFinal = View.Row.BeratFinal.GetValueOrDefault()
            ' Retail customers are reported by item count (Qty); every other customer type is
            ' reported by final parcel count (KoliAkhir).
            If View.Row.TipeCustomer = _Retail Then
                retVal.QtyOrKoli = View.Row.Qty
            Else
                retVal.QtyOrKoli = View.Row.KoliAkhir
            End If

            With View.Row
                ' A dimension string is built only when all three sides are nonzero, in length,
                ' width, height order. A null side compares as Nothing, which If treats as False,
                ' so that case also yields an empty string.
                If .Panjang <> 0 AndAlso .Lebar <> 0 AndAlso .Tinggi <> 0 Then
                    retVal.Dimensi = String.Format("{0} x {1} x {2}", .Panjang.Value.ToString(), .Lebar.Value.ToString(), .Tinggi.Value.ToString)
                Else
                    retVal.Dimensi = String.Empty
                End If
            End With

            retVal.Produk = View.Row.NamaProduk
            retVal.PaketKonten = View.Row.PaketKonten
            retVal.Layanan = View.Row.NamaLayanan
            retVal.Asuransi = View.Row.Asuransi
            retVal.BiayaAsuransi = View.Row.BiayaAsuransi.Value
            retVal.TotalBiayaKirim = View.Row.TotalBiayaKirim.Value
            retVal.KodeAgenPembuat = View.Row.KodeAgen
            retVal.AgenPembuat = View.Row.NamaAgen
            retVal.KodeAgenPenerima = View.Row.KodeAgenPenerima
            retVal.AgenPenerima = View.Row.NamaAgenPenerima
            ' The disclaimer starts empty and is replaced only if the DisclaimerPengirimanPaket
            ' config key exists.
            retVal.DisclaimerPengirimanPaket = String.Empty

            ' Discounts live in the process table under the same NoPengiriman. If no process
            ' record exists, the four discount fields keep the default values of
            ' PrintPengirimanPaket.
            If hData.GetDataByKey(View.Row.NoPengiriman).IsHasResult Then
                retVal.BesarDiskonSpesial = hData.Row.DiskonSpesial.Value
                retVal.PersenDiskonSpesial = hData.Row.PersenDiskonSpesial.Value
                retVal.BesarDiskonUmum = hData.Row.Diskon.Value
                retVal.PersenDiskonUmum = hData.Row.PersenDiskon.Value
            End If

            If hAppConfig.GetDataByKey("DisclaimerPengirimanPaket").IsHasResult Then
                retVal.DisclaimerPengirimanPaket = hAppConfig.Row.ConfigValue
            End If


            Return retVal
        Else
            ' User not authorized 
            Return retVal
        End If


    End Function

    ''' <summary>
    ''' Builds the setup data a caller needs before creating a motor shipment. It returns the
    ''' caller's agent code, the agent's default pickup point, the products flagged 'M', and pickup
    ''' and destination lists from two resource queries keyed by that agent code. A failed
    ''' credential check returns a fresh PengirimanMotorSetting with no Result or message set, so
    ''' the caller cannot tell it apart from an empty setup.
    ''' </summary>
    Public Function PengirimanMotorSetting(UserId As String, Authentication As String, Code As String) As PengirimanMotorSetting Implements I_BRIVETROService.PengirimanMotorSetting

        ' VB identifiers are case-insensitive, so the retVal used below is this same retval
        ' variable.
        Dim retval As New PengirimanMotorSetting

        Dim User As New Security_WebUser(ConnectionString)
        If Code = _ApiKey AndAlso
            User.GetDataByKey(UserId).IsHasResult AndAlso
            Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = User.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
            (User.Row.Suspended = _No And User.Row.Active = _Yes) Then

            Dim KodeAgen As String = User.Row.EmployeeCode
            retVal.KodeAgen = KodeAgen

            Dim hAgent As New Administration_Agent(ConnectionString)

            retVal.KodePickupDefault = String.Empty
            retVal.PickupDefault = String.Empty
            ' The default pickup is filled only when the agent row exists and has a KodePickup. If
            ' GetPickupPointInformation returns Nothing, the code is set but the name stays empty.
            If hAgent.GetDataByKey(KodeAgen).IsHasResult AndAlso Not hAgent.Row.KodePickupIsNull Then
                retVal.KodePickupDefault = hAgent.Row.KodePickup
                Dim PickupPoint = GetPickupPointInformation(hAgent.Row.KodePickup)
                If Not IsNothing(PickupPoint) Then
                    retVal.PickupDefault = PickupPoint.PickupPoint
                End If
            End If

            Dim produk As New List(Of ProdukList)
            Dim hProduk As New Administration_Produk(ConnectionString)
            ' Only products with Flag 'M' are listed. When there are none, produkList is an empty
            ' list rather than Nothing.
            If hProduk.GetDataFilter(String.Format("Flag = '{0}'", "M")).IsHasResult Then
                For Each row In hProduk.Rows
                    Dim newProduk As New ProdukList
                    newProduk.KodeProduk = row.KodeProduk
                    newProduk.NamaProduk = row.NamaProduk
                    produk.Add(newProduk)
                Next
            End If
            retVal.produkList = produk

            Dim pickupPointList As New List(Of PickupPointList)
            Dim Runner As New SqlRunnerEngine(ConnectionString)

            ' The agent code is substituted into the resource query as placeholder {0}. The result
            ' set must expose KodePickup and PickupPoint columns in its first table.
            Runner.SelectScript(String.Format(My.Resources.Query_PickupPoint_PengirimanMotor, KodeAgen))
            If Runner.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                For i As Integer = 0 To Runner.RunnerDataSet.Tables(0).Rows.Count - 1
                    Dim Pickup As New PickupPointList
                    Pickup.KodePickup = Runner.RunnerDataSet.Tables(0).Rows(i)("KodePickup")
                    Pickup.PickupPoint = Runner.RunnerDataSet.Tables(0).Rows(i)("PickupPoint")

                    pickupPointList.Add(Pickup)
                Next
            End If
            retVal.pickupPointList = pickupPointList

            Dim destinationPointList As New List(Of DestinationPointList)
            Dim Runner2 As New SqlRunnerEngine(ConnectionString)

            ' The same pattern applies to destinations, where the first table must carry
            ' KodeDestinasi and DestinationPoint columns.
            Runner2.SelectScript(String.Format(My.Resources.Query_DestinationPoint_PengirimanMotor, KodeAgen))
            If Runner2.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                For i As Integer = 0 To Runner2.RunnerDataSet.Tables(0).Rows.Count - 1
                    Dim Destination As New DestinationPointList
                    Destination.KodeDestinasi = Runner2.RunnerDataSet.Tables(0).Rows(i)("KodeDestinasi")
                    Destination.DestinationPoint = Runner2.RunnerDataSet.Tables(0).Rows(i)("DestinationPoint")

                    destinationPointList.Add(Destination)
                Next
            End If
            retVal.destinationPointList = destinationPointList


            Return retVal
        Else
            ' User not authorized 
            Return retVal
        End If


    End Function

    ''' <summary>
    ''' Lists the caller's motor shipments (FlagProduk 'M') from the ViewPengirimanPaketHariIni
    ''' view, newest first. Rows are filtered by the EmployeeCode of the authenticated user. An
    ''' unauthorized call returns an empty list, the same shape as having no shipments.
    ''' </summary>
    Public Function PengirimanMotorHariIni(KodeAgen As String, UserId As String, Authentication As String, Code As String) As List(Of PengirimanPaketHariIni) Implements I_BRIVETROService.PengirimanMotorHariIni

        Dim retval As New List(Of PengirimanPaketHariIni)

        Dim User As New Security_WebUser(ConnectionString)
        If Code = _ApiKey AndAlso
            User.GetDataByKey(UserId).IsHasResult AndAlso
            Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = User.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
            (User.Row.Suspended = _No And User.Row.Active = _Yes) Then

            Dim dataPengirimanHariIni As New List(Of PengirimanPaketHariIni)
            Dim KodeAgenUser As String = User.Row.EmployeeCode

            Dim hData As New ViewPengirimanPaketHariIni(ConnectionString)
            ' The order-by clause travels inside the filter text, so ordering by TglPengiriman
            ' descending depends on GetDataFilter appending this text at the end of its WHERE
            ' clause. The agent code has its single quotes doubled.
            If hData.GetDataFilter(String.Format("KodeAgen = '{0}' and FlagProduk = '{1}' order by TglPengiriman desc", Replace(KodeAgenUser, "'", "''"), "M")).IsHasResult Then
                For Each row In hData.Rows
                    Dim newPengirimanHariIni As New PengirimanPaketHariIni

                    newPengirimanHariIni.NoPengiriman = row.NoPengiriman
                    ' The .Value read means every row in this view must have a shipment date; a
                    ' null raises InvalidOperationException. BeratFinal, by contrast, defaults to
                    ' 0.
                    newPengirimanHariIni.TglPengiriman = row.TglPengiriman.Value.ToString("dd-MMM-yyyy HH:mm")
                    newPengirimanHariIni.TipeCustomer = row.TipeCustomer
                    newPengirimanHariIni.NamaCustomer = row.NamaCustomer
                    newPengirimanHariIni.NamaPenerima = row.NamaPenerima
                    newPengirimanHariIni.AlamatPenerima = row.AlamatPenerima
                    newPengirimanHariIni.KodePickup = row.KodePickup
                    newPengirimanHariIni.PickupPoint = row.PickupPoint
                    newPengirimanHariIni.KodeDestinasi = row.KodeDestinasi
                    newPengirimanHariIni.DestinationPoint = row.DestinationPoint
                    newPengirimanHariIni.KodeProduk = row.KodeProduk
                    newPengirimanHariIni.NamaProduk = row.NamaProduk
                    newPengirimanHariIni.Qty = row.Qty
                    newPengirimanHariIni.BeratFinal = row.BeratFinal.GetValueOrDefault()
                    newPengirimanHariIni.PaketKonten = row.PaketKonten
                    newPengirimanHariIni.TotalBiayaKirim = row.TotalBiayaKirim.Value
                    newPengirimanHariIni.KodeAgen = row.KodeAgen
                    newPengirimanHariIni.NamaAgenPembuat = row.NamaAgenPembuat
                    newPengirimanHariIni.KodeAgenPenerima = row.KodeAgenPenerima
                    newPengirimanHariIni.NamaAgenPenerima = row.NamaAgenPenerima
                    newPengirimanHariIni.FlagKoli = row.FlagKoli
                    newPengirimanHariIni.KoliAkhir = row.KoliAkhir

                    dataPengirimanHariIni.Add(newPengirimanHariIni)
                Next
            End If

            ' The built list replaces the empty list created at the start. When no rows match, it
            ' is still an empty list.
            retVal = dataPengirimanHariIni

            Return retVal
        Else
            ' User not authorized 
            Return retVal
        End If

    End Function

    ''' <summary>
    ''' Quotes the price of a motor shipment. It takes the unit price from the price list on pickup,
    ''' destination, product and service, adds optional insurance, finds a destination agent that
    ''' both sends and receives parcels, and lists available trips. There are three outcomes:
    ''' _Failed when no price exists, the literal "Tidak Ada Agen Tujuan" when no destination agent
    ''' exists, and _Success otherwise. The trip list is returned in all three cases.
    ''' </summary>
    Public Function CekTarifPengirimanMotor(p_ As CekTarifPengirimanMotor) As CekTarifPengirimanMotor_Execution Implements I_BRIVETROService.CekTarifPengirimanMotor

        Dim retVal As New CekTarifPengirimanMotor_Execution
        retVal.Result = _Failed

        Dim User As New Security_WebUser(ConnectionString)
        If p_.Code = _ApiKey AndAlso
            User.GetDataByKey(p_.UserId).IsHasResult AndAlso
            p_.Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = User.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
            (User.Row.Suspended = _No And User.Row.Active = _Yes) Then

            Dim KodeAgen As String = User.Row.EmployeeCode

            ' get NamaProduk
            Dim namaProduk As String = String.Empty
            ' GetProductInformation may return Nothing, in which case the product name stays
            ' empty.
            Dim rowProduk = GetProductInformation(p_.KodeProduk)
            If Not IsNothing(rowProduk) Then
                namaProduk = rowProduk.NamaProduk
            End If

            ' get harga pengiriman
            Dim hargaPengiriman As Decimal = 0
            Dim totalBiayaTanpaAsuransi As Decimal = 0

            Dim hPriceList As New Administration_PriceListPengirimanMotor(ConnectionString)
            ' All four keys are quote-escaped and must match together; only the first match is
            ' used. When no row matches, hargaPengiriman stays 0 and later selects the failure
            ' branch. A listed price of 0 is treated the same way.
            If hPriceList.GetDataFilterTopN(String.Format("KodePickup = '{0}' and KodeDestinasi = '{1}' and KodeProduk = '{2}' and KodeLayanan = '{3}'", Replace(p_.KodePickup, "'", "''"), Replace(p_.KodeDestinasi, "'", "''"), Replace(p_.KodeProduk, "'", "''"), Replace(p_.KodeLayanan, "'", "''")), 1).IsHasResult Then
                hargaPengiriman = hPriceList.Row.HargaPengiriman.Value
                totalBiayaTanpaAsuransi = p_.Qty * hPriceList.Row.HargaPengiriman
            End If

            ' Hitung biaya asuransi jika ada
            Dim BiayaAsuransi As Decimal = 0
            If p_.Asuransi = _Yes Then
                ' The insurance percentage and the admin fee come from app config and are
                ' converted to Decimal on assignment, so both config values must be numeric.
                Dim PersentaseAsuransi As Decimal = GetAppConfig("PersentaseAsuransi")
                Dim BiayaAdminAsuransi As Decimal = GetAppConfig("BiayaAdminAsuransi")
                ' The percentage is of the declared goods value, plus a flat fee. With 0.2
                ' percent, NilaiBarang 1,000,000 and an admin fee of 5,000, this gives 0.002 ×
                ' 1,000,000 + 5,000 = 7,000.
                BiayaAsuransi = ((PersentaseAsuransi / 100) * p_.NilaiBarang) + BiayaAdminAsuransi
            End If

            ' Last Date
            Dim LastUpdateTime As String = Date.Now.ToString("yyyyMMdd")

            ' Hitung diskon
            Dim DiskonUmum As Decimal = 0
            Dim PersenDiskonUmum As Decimal = 0
            Dim DiskonSpesial As Decimal = 0
            Dim PersenDiskonSpesial As Decimal = 0
            Dim TotalDiskon As Decimal = 0
            Dim Catatan As String = String.Empty
            Dim BiayaKirimDasar As Decimal = 0
            Dim TotalBiayaKirim As Decimal = 0

            BiayaKirimDasar = hargaPengiriman
            BiayaKirimDasar = p_.Qty * BiayaKirimDasar
            ' Qty 2 at a unit price of 15,000 with 7,000 insurance gives BiayaKirimDasar 30,000
            ' and TotalBiayaKirim 37,000.
            TotalBiayaKirim = (p_.Qty * hargaPengiriman) + BiayaAsuransi

            Dim KodeAgenTujuan As String = String.Empty
            Dim NamaAgenTujuan As String = String.Empty

            Dim agent As New Administration_Agent(ConnectionString)
            ' The destination agent is the first agent at KodeDestinasi with both PengirimanPaket
            ' and PenerimaanPaket set to Yes. If none is found, KodeAgenTujuan stays empty, which
            ' selects the "Tidak Ada Agen Tujuan" result.
            If agent.GetDataFilterTopN(String.Format("KodeDestinasi = '{0}' AND PengirimanPaket = 'Yes' AND PenerimaanPaket = 'Yes'", Replace(p_.KodeDestinasi, "'", "''")), 1).IsHasResult Then
                KodeAgenTujuan = agent.Row.KodeAgen
                NamaAgenTujuan = agent.Row.NamaAgen
            End If

            ' Cari ada kendaraan berangkat / tersedia dari pickup point
            Dim KodePickupAgen As String = String.Empty
            ' The same agent object is reused, so agent.Row now holds the caller's own row. The
            ' destination agent's code and name had to be copied out first. If the caller's agent
            ' lacks either flag, KodePickupAgen stays empty.
            If agent.GetDataFilterTopN($"KodeAgen = '{KodeAgen}' AND PengirimanPaket = 'Yes' AND PenerimaanPaket = 'Yes'", 1).IsHasResult Then
                KodePickupAgen = agent.Row.KodePickup
            End If

            ' Check DaftarPerjalanan
            Dim daftarPerjalananTersediaList As New List(Of DaftarPerjalananTersedia)

            Dim Runner As New SqlRunnerEngine(ConnectionString)
            ' Placeholders are filled in this order: {0} caller agent code, {1} escaped
            ' destination, {2} caller pickup code. Trips are collected before the price check so
            ' that every branch can return them.
            Runner.SelectScript(String.Format(My.Resources.Query_JadwalPerjalanan_Tersedia_PengirimanMotor, KodeAgen, Replace(p_.KodeDestinasi, "'", "''"), KodePickupAgen))
            If Runner.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                For i As Integer = 0 To Runner.RunnerDataSet.Tables(0).Rows.Count - 1
                    Dim daftarPerjalananTersedia As New DaftarPerjalananTersedia
                    daftarPerjalananTersedia.KodePerjalanan = Runner.RunnerDataSet.Tables(0).Rows(i)("KodePerjalanan")
                    daftarPerjalananTersedia.OriginDestination = Runner.RunnerDataSet.Tables(0).Rows(i)("OriginDestination")
                    ' WaktuKeberangkatan must be convertible by CDate. It is returned as text in
                    ' day-month-year, 24-hour form.
                    daftarPerjalananTersedia.WaktuKeberangkatan = CDate(Runner.RunnerDataSet.Tables(0).Rows(i)("WaktuKeberangkatan")).ToString("dd-MMM-yyyy HH:mm")
                    daftarPerjalananTersedia.TipeBus = Runner.RunnerDataSet.Tables(0).Rows(i)("TipeBus")
                    daftarPerjalananTersedia.NoPlatKendaraan = Runner.RunnerDataSet.Tables(0).Rows(i)("NoPlatKendaraan")

                    daftarPerjalananTersediaList.Add(daftarPerjalananTersedia)
                Next
            End If

            ' With no price, every amount is zeroed and the product, note and agent fields are
            ' emptied, but the trip list is still attached.
            If hargaPengiriman = 0 Then
                retVal.Result = _Failed
                retVal.Message = "Maaf. Price List belum tersedia"
                retVal.KodeProduk = String.Empty
                retVal.Produk = String.Empty
                retVal.BiayaAsuransi = 0
                retVal.PersenDiskonSpesial = 0
                retVal.NilaiDiskonSpesial = 0
                retVal.PersenDiskonUmum = 0
                retVal.NilaiDiskonUmum = 0
                retVal.BiayaKirimDasar = 0
                retVal.TotalBiayaTanpaAsuransi = 0
                retVal.TotalBiayaKirim = 0
                retVal.Catatan = String.Empty
                retVal.KodeAgenTujuan = String.Empty
                retVal.AgenTujuan = String.Empty
                retVal.daftarPerjalananTersediaList = daftarPerjalananTersediaList
                Return retVal

            Else

                ' When a price exists but no destination agent does, Result carries this literal
                ' text rather than _Success or _Failed. The product code and name are kept while
                ' all amounts are zeroed.
                If KodeAgenTujuan = String.Empty Then
                    retVal.Result = "Tidak Ada Agen Tujuan"
                    retVal.Message = "Belum ada Agent yang meng-handle di Destinasi Point"
                    retVal.KodeProduk = p_.KodeProduk
                    retVal.Produk = namaProduk
                    retVal.BiayaAsuransi = 0
                    retVal.PersenDiskonSpesial = 0
                    retVal.NilaiDiskonSpesial = 0
                    retVal.PersenDiskonUmum = 0
                    retVal.NilaiDiskonUmum = 0
                    retVal.BiayaKirimDasar = 0
                    retVal.TotalBiayaTanpaAsuransi = 0
                    retVal.TotalBiayaKirim = 0
                    retVal.Catatan = String.Empty
                    retVal.KodeAgenTujuan = KodeAgenTujuan
                    retVal.AgenTujuan = NamaAgenTujuan
                    retVal.daftarPerjalananTersediaList = daftarPerjalananTersediaList
                    Return retVal
                Else
                    ' In the success case, BiayaKirimDasar receives the unit price,
                    ' TotalBiayaTanpaAsuransi receives Qty × unit price, and TotalBiayaKirim adds
                    ' the insurance. With the figures above, these are 15,000, 30,000 and 37,000.
                    retVal.Result = _Success
                    retVal.Message = String.Empty
                    retVal.KodeProduk = p_.KodeProduk
                    retVal.Produk = namaProduk
                    retVal.BiayaAsuransi = BiayaAsuransi
                    retVal.PersenDiskonSpesial = PersenDiskonSpesial
                    retVal.NilaiDiskonSpesial = DiskonSpesial
                    retVal.PersenDiskonUmum = PersenDiskonUmum
                    retVal.NilaiDiskonUmum = DiskonUmum
                    retVal.BiayaKirimDasar = hargaPengiriman
                    retVal.TotalBiayaTanpaAsuransi = BiayaKirimDasar
                    retVal.TotalBiayaKirim = TotalBiayaKirim
                    retVal.Catatan = Catatan
                    retVal.KodeAgenTujuan = KodeAgenTujuan
                    retVal.AgenTujuan = NamaAgenTujuan
                    retVal.daftarPerjalananTersediaList = daftarPerjalananTersediaList
                    Return retVal
                End If
            End If

        Else
            ' User not authorized 
            Return retVal
        End If

    End Function
End Class
