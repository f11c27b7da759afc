Option Strict Off
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.IO
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Runtime.Serialization.Json

Partial Public Class Service1
    Implements I_BRIVETROService

    Public Function TrackingPengirimanPaket(NoPengiriman As String, UserId As String, Authentication As String, Code As String) As TrackingPengirimanPaket Implements I_BRIVETROService.TrackingPengirimanPaket
        Dim RtnOutput As New TrackingPengirimanPaket
        ' Result is preset to _Failed so that both the rejected-credentials path and the not-found
        ' path return a failure without setting it again; only the found path switches it to
        ' _Success.
        RtnOutput.Result = _Failed

        Dim SecurityWebUser As New Security_WebUser(ConnectionString)
        ' This credential gate is repeated in every endpoint here. Code must equal _ApiKey, UserId
        ' must load a Security_WebUser row, Authentication must equal the stored Password once
        ' every _Tambah and _Spasi is stripped from both sides, and the account must be not
        ' suspended and active. AndAlso stops at the first failed test, so Row is only read after
        ' GetDataByKey found the user. The last two flags are joined with And, so both are always
        ' evaluated.
        If Code = _ApiKey AndAlso SecurityWebUser.GetDataByKey(UserId).IsHasResult AndAlso
            Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = SecurityWebUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
            (SecurityWebUser.Row.Suspended = _No And
            SecurityWebUser.Row.Active = _Yes) Then

            Dim ViewTrackingPengirimanPaket As New ViewTrackingPengirimanPaket(ConnectionString)
            ' Single quotes in the shipment number are doubled before it is placed in the filter
            ' text. A Nothing number becomes an empty literal through ?. instead of throwing. TopN
            ' 1 keeps only the first matching row.
            If Not ViewTrackingPengirimanPaket.GetDataFilterTopN($"NoPengiriman = '{NoPengiriman?.Replace("'", "''")}'", 1).IsHasResult Then
                RtnOutput.Result = _Failed
                ' On this path the not-found text is returned in the NoPengiriman field, and
                ' Message is left unset.
                RtnOutput.NoPengiriman = $"No Pengiriman {NoPengiriman} tidak ditemukan"
                Return RtnOutput
            Else
                ' no problemo berhasil

                RtnOutput.Result = _Success
                RtnOutput.Message = String.Empty
                RtnOutput.NoPengiriman = ViewTrackingPengirimanPaket.Row.NoPengiriman
                ' Dates are formatted with the current culture's month abbreviations. Under an
                ' English culture, 12 March 2020 14:05 becomes "12-Mar-2020 14:05".
                RtnOutput.TglPengiriman = ViewTrackingPengirimanPaket.Row.TglPengiriman.Value.ToString("dd-MMM-yyyy HH:mm")
                RtnOutput.TipeCustomer = ViewTrackingPengirimanPaket.Row.TipeCustomer
                RtnOutput.KodeCustomer = ViewTrackingPengirimanPaket.Row.KodeCustomer
                RtnOutput.NamaCustomer = ViewTrackingPengirimanPaket.Row.NamaCustomer
                RtnOutput.AlamatCustomer = ViewTrackingPengirimanPaket.Row.AlamatCustomer
                RtnOutput.TelpCustomer = ViewTrackingPengirimanPaket.Row.TelpCustomer
                RtnOutput.PIC = ViewTrackingPengirimanPaket.Row.PIC
                RtnOutput.NamaPenerima = ViewTrackingPengirimanPaket.Row.NamaPenerima
                RtnOutput.AlamatPenerima = ViewTrackingPengirimanPaket.Row.AlamatPenerima
                RtnOutput.TelpPenerima = ViewTrackingPengirimanPaket.Row.TelpPenerima
                RtnOutput.KodePickup = ViewTrackingPengirimanPaket.Row.KodePickup
                RtnOutput.PickupPoint = ViewTrackingPengirimanPaket.Row.PickupPoint
                RtnOutput.KodeDestinasi = ViewTrackingPengirimanPaket.Row.KodeDestinasi
                RtnOutput.DestinationPoint = ViewTrackingPengirimanPaket.Row.DestinationPoint
                RtnOutput.KodeProduk = ViewTrackingPengirimanPaket.Row.KodeProduk
                RtnOutput.NamaProduk = ViewTrackingPengirimanPaket.Row.NamaProduk

                RtnOutput.KodeLayanan = ViewTrackingPengirimanPaket.Row.KodeLayanan
                RtnOutput.NamaLayanan = ViewTrackingPengirimanPaket.Row.NamaLayanan
                RtnOutput.PaketKonten = ViewTrackingPengirimanPaket.Row.PaketKonten
                ' A retail customer reports Qty, and every other TipeCustomer reports KoliAkhir.
                ' The list endpoint further down makes the same choice but compares against the
                ' literal "Retail" instead of _Retail.
                If ViewTrackingPengirimanPaket.Row.TipeCustomer = _Retail Then
                    RtnOutput.QtyOrKoli = ViewTrackingPengirimanPaket.Row.Qty
                Else
                    RtnOutput.QtyOrKoli = ViewTrackingPengirimanPaket.Row.KoliAkhir
                End If
                RtnOutput.BeratFinal = ViewTrackingPengirimanPaket.Row.BeratFinal
                RtnOutput.Asuransi = ViewTrackingPengirimanPaket.Row.Asuransi
                RtnOutput.NilaiBarang = ViewTrackingPengirimanPaket.Row.NilaiBarang
                RtnOutput.BiayaAsuransi = ViewTrackingPengirimanPaket.Row.BiayaAsuransi
                RtnOutput.BiayaKirimDasar = ViewTrackingPengirimanPaket.Row.BiayaKirimDasar
                RtnOutput.Diskon = ViewTrackingPengirimanPaket.Row.Diskon
                RtnOutput.TotalBiayaKirim = ViewTrackingPengirimanPaket.Row.TotalBiayaKirim

                RtnOutput.KodeStatus = ViewTrackingPengirimanPaket.Row.KodeStatus
                RtnOutput.NamaStatus = ViewTrackingPengirimanPaket.Row.NamaStatus
                ' A nullable date is left as an empty string when the column is null and is
                ' formatted only when a value exists. TglSuratJalan, TglKonfirmasiKenek and
                ' TglKonfirmasi below follow the same pattern.
                RtnOutput.TglStatus = String.Empty
                If Not ViewTrackingPengirimanPaket.Row.TglStatusIsNull Then
                    RtnOutput.TglStatus = ViewTrackingPengirimanPaket.Row.TglStatus.Value.ToString("dd-MMM-yyyy HH:mm")
                End If
                RtnOutput.KodeAgen = ViewTrackingPengirimanPaket.Row.KodeAgen
                RtnOutput.NamaAgen = ViewTrackingPengirimanPaket.Row.NamaAgen
                RtnOutput.NoSuratJalan = ViewTrackingPengirimanPaket.Row.NoSuratJalan
                RtnOutput.TglSuratJalan = String.Empty
                If Not ViewTrackingPengirimanPaket.Row.TglSuratJalanIsNull Then
                    RtnOutput.TglSuratJalan = ViewTrackingPengirimanPaket.Row.TglSuratJalan.Value.ToString("dd-MMM-yyyy HH:mm")
                End If
                RtnOutput.KodeAgenPenerima = ViewTrackingPengirimanPaket.Row.KodeAgenPenerima
                RtnOutput.NamaAgenPenerima = ViewTrackingPengirimanPaket.Row.NamaAgenPenerima
                RtnOutput.NoKonfirmasiKenek = ViewTrackingPengirimanPaket.Row.NoKonfirmasiKenek
                RtnOutput.TglKonfirmasiKenek = String.Empty
                If Not ViewTrackingPengirimanPaket.Row.TglKonfirmasiKenekIsNull Then
                    RtnOutput.TglKonfirmasiKenek = ViewTrackingPengirimanPaket.Row.TglKonfirmasiKenek.Value.ToString("dd-MMM-yyyy HH:mm")
                End If
                RtnOutput.NoKonfirmasiSuratJalan = ViewTrackingPengirimanPaket.Row.NoKonfirmasiSuratJalan
                RtnOutput.TglKonfirmasi = String.Empty
                If Not ViewTrackingPengirimanPaket.Row.TglKonfirmasiIsNull Then
                    RtnOutput.TglKonfirmasi = ViewTrackingPengirimanPaket.Row.TglKonfirmasi.Value.ToString("dd-MMM-yyyy HH:mm")
                End If

                ' The history list is always assigned, even when no tracking rows exist, so
                ' callers receive an empty list rather than Nothing.
                Dim DaftarTrackingStatus As New List(Of DaftarTrackingStatus)
                Dim ProcessTracking As New Process_Tracking(ConnectionString)
                Dim AdministrationStatus As New Administration_Status(ConnectionString)
                ' Tracking rows are fetched by the number read back from the view row and sorted
                ' by CO descending, so the latest entry comes first in DaftarTrackingStatus.
                If ProcessTracking.GetDataFilter($"NoPengiriman = '{ViewTrackingPengirimanPaket.Row.NoPengiriman}' order by CO desc").IsHasResult Then
                    For Each Row As Process_TrackingRow In ProcessTracking.Rows
                        Dim DaftarTrackingStatusOutput As New DaftarTrackingStatus
                        DaftarTrackingStatusOutput.NoPengiriman = Row.NoPengiriman
                        DaftarTrackingStatusOutput.KodeStatus = Row.KodeStatus
                        DaftarTrackingStatusOutput.NamaStatus = String.Empty
                        ' One Administration_Status object is reused for every row, with a lookup
                        ' per status code. NamaStatus stays empty when a code has no matching
                        ' status row.
                        If AdministrationStatus.GetDataByKey(Row.KodeStatus).IsHasResult Then
                            DaftarTrackingStatusOutput.NamaStatus = AdministrationStatus.Row.NamaStatus
                        End If
                        DaftarTrackingStatusOutput.Lintang = Row.Lintang
                        DaftarTrackingStatusOutput.Bujur = Row.Bujur
                        DaftarTrackingStatusOutput.Catatan = Row.Catatan
                        DaftarTrackingStatusOutput.CB = Row.CB
                        DaftarTrackingStatusOutput.CO = Row.CO.Value.ToString("dd-MMM-yyyy HH:mm")
                        DaftarTrackingStatus.Add(DaftarTrackingStatusOutput)
                    Next
                End If
                RtnOutput.DaftarTrackingStatus = DaftarTrackingStatus

                ' Both image fields default to empty strings. They are filled only when the
                ' current KodeStatus equals _Status_05 and the matching file exists and reads
                ' without error.
                RtnOutput.SignatureBase64String = String.Empty
                RtnOutput.FotoBase64String = String.Empty

                If ViewTrackingPengirimanPaket.Row.KodeStatus = _Status_05 Then
                    ' The path is plain concatenation of the folder returned by
                    ' GetSignaturePenerimaanPaketImageUrl, the shipment number and ".jpg". For
                    ' example, folder "D:\sig\" and number "KT1" give "D:\sig\KT1.jpg", so the
                    ' folder value must already end with a separator.
                    Dim FileSignaturePhysicalPath As String = $"{GetSignaturePenerimaanPaketImageUrl()}{ViewTrackingPengirimanPaket.Row.NoPengiriman}.jpg"
                    If File.Exists(FileSignaturePhysicalPath) Then
                        Try
                            Using FileSignatureContent = New BinaryReader(File.OpenRead(FileSignaturePhysicalPath))
                            ' The whole file is read in one call, with the Long stream length
                            ' narrowed to ReadBytes' Integer count under Option Strict Off. Any
                            ' exception leaves SignatureBase64String empty and does not affect the
                            ' photo step.
                            Dim FileBinaryString() As Byte = FileSignatureContent.ReadBytes(FileSignatureContent.BaseStream.Length)
                            RtnOutput.SignatureBase64String = Convert.ToBase64String(FileBinaryString, 0, FileBinaryString.Length)
                            End Using
                        Catch ex As Exception
                        End Try
                    End If

                    ' The photo is looked up independently of the signature, under the folder from
                    ' GetFotoPenerimaanPaketImageUrl with the same shipment-number-plus-".jpg"
                    ' naming, so either image can be present without the other.
                    Dim FileFotoPhysicalPath As String = $"{GetFotoPenerimaanPaketImageUrl()}{ViewTrackingPengirimanPaket.Row.NoPengiriman}.jpg"
                    If File.Exists(FileFotoPhysicalPath) Then
                        Try
                            Using FileFotoContent = New BinaryReader(File.OpenRead(FileFotoPhysicalPath))
                            Dim FileBinaryString() As Byte = FileFotoContent.ReadBytes(FileFotoContent.BaseStream.Length)
                            RtnOutput.FotoBase64String = Convert.ToBase64String(FileBinaryString, 0, FileBinaryString.Length)
                            End Using
                        Catch ex As Exception
                        End Try
                    End If

                End If

                Return RtnOutput
            End If
        Else
            Return RtnOutput
        End If
    End Function

    ''' <summary>
    ''' Returns commission totals for one KodeKenek for the current calendar month and the previous
    ''' one. It runs Query_KomisiPaketKenek twice with different date ranges. If the credentials
    ''' fail, the object comes back with every field at its default.
    ''' </summary>
    Public Function KomisiPaketKenek(KodeKenek As String, UserId As String, Authentication As String, Code As String) As KomisiPaketKenek Implements I_BRIVETROService.KomisiPaketKenek
        Dim RtnOutput As New KomisiPaketKenek

        Dim SecurityWebUser As New Security_WebUser(ConnectionString)
        If Code = _ApiKey AndAlso SecurityWebUser.GetDataByKey(UserId).IsHasResult AndAlso
            Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = SecurityWebUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
            (SecurityWebUser.Row.Suspended = _No And
            SecurityWebUser.Row.Active = _Yes) Then

            ' query dibagi dua
            ' 1. per bulan ini
            ' 2. per bulan lalu
            Dim SekarangTanggalAwalString As String = Nothing
            Dim SekarangTanggalAkhirString As String = Nothing

            Dim LaluTanggalAwalString As String = Nothing
            Dim LaluTanggalAkhirString As String = Nothing

            Dim Sekarang As Date = Date.Now
            ' Only Year and Month of Lalu are used later, so AddMonths' day clamping does not
            ' matter. For example, 31 March becomes the end of February. In January, Lalu falls in
            ' December of the previous year.
            Dim Lalu As Date = Date.Now.AddMonths(-1)

            ' logika end of the month
            'Tanggal Awal = tiap tanggal 1

            SekarangTanggalAwalString = $"{Sekarang.ToString("yyyy")}{Sekarang.ToString("MM")}01"
            ' The last day comes from DaysInMonth, while the first day is always the literal "01".
            ' For February 2024 the range is "20240201" to "20240229".
            Dim SekarangTanggalAkhirDateInt As Integer = Date.DaysInMonth(Sekarang.Year, Sekarang.Month)
            Dim SekarangTanggalAkhirDate As New Date(Sekarang.Year, Sekarang.Month, SekarangTanggalAkhirDateInt)
            SekarangTanggalAkhirString = SekarangTanggalAkhirDate.ToString("yyyyMMdd")

            ' The previous-month range is built the same way. When Now is 15 January 2025, Lalu is
            ' 15 December 2024 and the range is "20241201" to "20241231".
            LaluTanggalAwalString = $"{Lalu.ToString("yyyy")}{Lalu.ToString("MM")}01"
            Dim LaluTanggalAkhirDateInt As Integer = Date.DaysInMonth(Lalu.Year, Lalu.Month)
            Dim LaluTanggalAkhirDate As New Date(Lalu.Year, Lalu.Month, LaluTanggalAkhirDateInt)
            LaluTanggalAkhirString = LaluTanggalAkhirDate.ToString("yyyyMMdd")

            RtnOutput.KodeKenek = KodeKenek

            ' The id-ID culture is used only to name the months in BulanLalu and BulanIni, for
            ' example "Desember 2024".
            Dim Id As New System.Globalization.CultureInfo("id-ID") 'Create a new culture for Indonesia

            Dim sqlRunner As New SqlRunnerEngine(ConnectionString)

            RtnOutput.BulanLalu = LaluTanggalAkhirDate.ToString("MMMM yyyy", Id) 'Set to desired culture
            RtnOutput.NominalBulanLalu = 0D
            ' The template receives the quote-doubled agent code as {0} and the yyyyMMdd start and
            ' end dates as {1} and {2}. The same runner is reused for both months, so each result
            ' must be read straight after its own SelectScript call. The nominal stays 0 when no
            ' row comes back.
            sqlRunner.SelectScript(String.Format(My.Resources.Query_KomisiPaketKenek, KodeKenek?.Replace("'", "''"), LaluTanggalAwalString, LaluTanggalAkhirString))
            If sqlRunner.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                ' The first row's TotalKomisi value is converted to the Decimal property by late
                ' binding under Option Strict Off.
                RtnOutput.NominalBulanLalu = sqlRunner.RunnerDataSet.Tables(0).Rows(0)("TotalKomisi")
            End If

            RtnOutput.BulanIni = SekarangTanggalAkhirDate.ToString("MMMM yyyy", Id) 'Set to desired culture
            RtnOutput.NominalBulanIni = 0D
            ' The current month is queried second, so after this call RunnerDataSet holds the
            ' current month's rows and no longer holds last month's rows.
            sqlRunner.SelectScript(String.Format(My.Resources.Query_KomisiPaketKenek, KodeKenek?.Replace("'", "''"), SekarangTanggalAwalString, SekarangTanggalAkhirString))
            If sqlRunner.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                RtnOutput.NominalBulanIni = sqlRunner.RunnerDataSet.Tables(0).Rows(0)("TotalKomisi")
            End If

            Return RtnOutput

        Else
            Return RtnOutput
        End If
    End Function

    ''' <summary>
    ''' Computes an agent's retail and B2B totals over a caller-supplied date range and reduces them
    ''' to net amounts with a direction label. All work sits inside the Try block, so any exception
    ''' falls through to the final Return with whatever fields were already set.
    ''' </summary>
    Public Function KomisiPaketAgen(KodeAgen As String, TglAwal As String, TglAkhir As String, UserId As String, Authentication As String, Code As String) As KomisiPaketAgen Implements I_BRIVETROService.KomisiPaketAgen
        Dim RtnOutput As New KomisiPaketAgen

        Dim SecurityWebUser As New Security_WebUser(ConnectionString)
        If Code = _ApiKey AndAlso SecurityWebUser.GetDataByKey(UserId).IsHasResult AndAlso
            Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = SecurityWebUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
            (SecurityWebUser.Row.Suspended = _No And
            SecurityWebUser.Row.Active = _Yes) Then

            ' set retail terlebih dahulu

            Try

                ' For strings, VB treats = Nothing as true for both Nothing and "", so a missing
                ' or empty argument returns an object with nothing filled in. Or evaluates all
                ' three tests.
                If KodeAgen = Nothing Or TglAwal = Nothing Or TglAkhir = Nothing Then
                    Return RtnOutput
                End If

                RtnOutput.KodeAgen = KodeAgen

                ' tanggal yyyy-MM-dd
                Dim id As New System.Globalization.CultureInfo("id-ID") 'Create a new culture for Indonesia
                ' Only the exact form yyyy-MM-dd parses, for example "2020-03-12". An input such
                ' as "2020-3-12" throws, the Catch absorbs the error, and the caller receives an
                ' object with only KodeAgen set.
                Dim ConvTglAwal As Date = Date.ParseExact(TglAwal, "yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)
                Dim ConvTglAkhir As Date = Date.ParseExact(TglAkhir, "yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)
                ' The echoed dates use id-ID month abbreviations, while the query further down
                ' receives the same dates reformatted as yyyyMMdd.
                RtnOutput.TglAwal = ConvTglAwal.ToString("dd-MMM-yyyy", id)
                RtnOutput.TglAkhir = ConvTglAkhir.ToString("dd-MMM-yyyy", id)
                Dim SqlRunner As New SqlRunnerEngine(ConnectionString)

                ' RETAIL
                ' JumlahRetail
                ' - JumlahRetailKirim - JumlahRetailTerima
                ' NominalSetorRetail
                ' - NominalSetorRetail - NominalTerimaRetail
                Dim JumlahRetailKirim As Decimal = 0D
                Dim NominalSetorRetail As Decimal = 0D
                Dim JumlahRetailTerima As Decimal = 0D
                Dim NominalTerimaRetail As Decimal = 0D
                Dim TotalAkhirRetail As Decimal = 0D
                Dim StatusAkhirRetail As String = String.Empty

                ' The retail template takes the same three placeholders: quote-doubled agent code,
                ' start date and end date. All four amounts stay 0 when the query returns no row.
                SqlRunner.SelectScript(String.Format(My.Resources.Query_KomisiPaketAgen_Retail, KodeAgen?.Replace("'", "''"), ConvTglAwal.ToString("yyyyMMdd"), ConvTglAkhir.ToString("yyyyMMdd")))
                If SqlRunner.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                    JumlahRetailKirim = SqlRunner.RunnerDataSet.Tables(0).Rows(0)("JumlahRetailKirim")
                    NominalSetorRetail = SqlRunner.RunnerDataSet.Tables(0).Rows(0)("NominalSetorRetail")
                    JumlahRetailTerima = SqlRunner.RunnerDataSet.Tables(0).Rows(0)("JumlahRetailTerima")
                    NominalTerimaRetail = SqlRunner.RunnerDataSet.Tables(0).Rows(0)("NominalTerimaRetail")
                End If

                ' The retail net is Setor minus Terima. TotalAkhirRetail is always its absolute
                ' value, and the status gives the direction. For example, Setor 150000 and Terima
                ' 100000 give 50000 "Setor", and the reverse gives 50000 "Terima".
                If NominalSetorRetail - NominalTerimaRetail = 0D Then
                    TotalAkhirRetail = 0D
                    StatusAkhirRetail = "Tidak Setor & Tidak Terima"
                ElseIf NominalSetorRetail - NominalTerimaRetail > 0D Then
                    TotalAkhirRetail = NominalSetorRetail - NominalTerimaRetail
                    StatusAkhirRetail = "Setor"
                Else
                    TotalAkhirRetail = NominalTerimaRetail - NominalSetorRetail
                    StatusAkhirRetail = "Terima"
                End If

                RtnOutput.JumlahRetailKirim = JumlahRetailKirim
                RtnOutput.NominalSetorRetail = NominalSetorRetail
                RtnOutput.JumlahRetailTerima = JumlahRetailTerima
                RtnOutput.NominalTerimaRetail = NominalTerimaRetail
                RtnOutput.TotalAkhirRetail = TotalAkhirRetail
                RtnOutput.StatusAkhirRetail = StatusAkhirRetail

                ' B2B
                ' JumlahB2B
                ' - JumlahB2BKirim - JumlahB2BTerima
                ' NominalTerimaB2B
                ' - NominalTerimaB2BKirim - NominalTerimaB2BTerima
                Dim JumlahB2BKirim As Decimal = 0D
                Dim NominalTerimaB2BKirim As Decimal = 0D
                Dim JumlahB2BTerima As Decimal = 0D
                Dim NominalTerimaB2BTerima As Decimal = 0D
                Dim TotalAkhirB2B As Decimal = 0D
                Dim StatusAkhirB2B As String = String.Empty

                ' The B2B query reuses the runner, and the retail values were already copied into
                ' locals above, so overwriting RunnerDataSet here loses nothing.
                SqlRunner.SelectScript(String.Format(My.Resources.Query_KomisiPaketAgen_B2B, KodeAgen?.Replace("'", "''"), ConvTglAwal.ToString("yyyyMMdd"), ConvTglAkhir.ToString("yyyyMMdd")))
                If SqlRunner.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                    JumlahB2BKirim = SqlRunner.RunnerDataSet.Tables(0).Rows(0)("JumlahB2BKirim")
                    NominalTerimaB2BKirim = SqlRunner.RunnerDataSet.Tables(0).Rows(0)("NominalTerimaB2BKirim")
                    JumlahB2BTerima = SqlRunner.RunnerDataSet.Tables(0).Rows(0)("JumlahB2BTerima")
                    NominalTerimaB2BTerima = SqlRunner.RunnerDataSet.Tables(0).Rows(0)("NominalTerimaB2BTerima")
                End If

                ' The two B2B received amounts are added together. The status reads "Tidak Terima
                ' Apa-Apa" only when that sum is exactly zero, and "Terima" otherwise.
                TotalAkhirB2B = NominalTerimaB2BKirim + NominalTerimaB2BTerima
                If TotalAkhirB2B = 0D Then
                    StatusAkhirB2B = "Tidak Terima Apa-Apa"
                Else
                    StatusAkhirB2B = "Terima"
                End If


                RtnOutput.JumlahB2BKirim = JumlahB2BKirim
                RtnOutput.NominalTerimaB2BKirim = NominalTerimaB2BKirim
                RtnOutput.JumlahB2BTerima = JumlahB2BTerima
                RtnOutput.NominalTerimaB2BTerima = NominalTerimaB2BTerima
                RtnOutput.TotalAkhirB2B = TotalAkhirB2B
                RtnOutput.StatusAkhirB2B = StatusAkhirB2B

                ' TOTAL AKHIR KESELURUHAN

                Dim TotalAkhirKeseluruhan As Decimal = 0D
                Dim StatusAkhirKeseluruhan As String = String.Empty
                ' The overall net sets retail Setor against all three received amounts. For
                ' example, Setor 150000, TerimaRetail 100000, B2B Kirim 30000 and B2B Terima 40000
                ' give 150000 − 170000 = −20000, so the result is 20000 with status "Terima".
                If NominalSetorRetail - (NominalTerimaRetail + NominalTerimaB2BKirim + NominalTerimaB2BTerima) = 0D Then
                    TotalAkhirKeseluruhan = 0D
                    StatusAkhirKeseluruhan = "Tidak Setor & Tidak Terima"
                ElseIf NominalSetorRetail - (NominalTerimaRetail + NominalTerimaB2BKirim + NominalTerimaB2BTerima) > 0D Then
                    TotalAkhirKeseluruhan = NominalSetorRetail - (NominalTerimaRetail + NominalTerimaB2BKirim + NominalTerimaB2BTerima)
                    StatusAkhirKeseluruhan = "Setor"
                Else
                    TotalAkhirKeseluruhan = (NominalTerimaRetail + NominalTerimaB2BKirim + NominalTerimaB2BTerima) - NominalSetorRetail
                    StatusAkhirKeseluruhan = "Terima"
                End If
                RtnOutput.TotalAkhirKeseluruhan = TotalAkhirKeseluruhan
                RtnOutput.StatusAkhirKeseluruhan = StatusAkhirKeseluruhan

                Return RtnOutput
            Catch ex As Exception

            End Try

        End If

        ' This return is reached when the credentials fail or when an exception was caught above.
        ' The object may be empty or only partly filled.
        Return RtnOutput
    End Function

    ''' <summary>
    ''' Lists the shipments assigned to a receiving agent whose KodeStatus equals _Status_04 and
    ''' whose confirmation date is before today, oldest shipment first. An empty list is returned on
    ''' rejection or when nothing matches.
    ''' </summary>
    Public Function DaftarPengirimanBelumDiambil(KodeAgen As String, UserId As String, Authentication As String, Code As String) As List(Of DaftarPengirimanBelumDiambil) Implements I_BRIVETROService.DaftarPengirimanBelumDiambil
        Dim RtnOutput As New List(Of DaftarPengirimanBelumDiambil)
        Dim SecurityWebUser As New Security_WebUser(ConnectionString)
        If Code = _ApiKey AndAlso SecurityWebUser.GetDataByKey(UserId).IsHasResult AndAlso
            Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = SecurityWebUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
            (SecurityWebUser.Row.Suspended = _No And
            SecurityWebUser.Row.Active = _Yes) Then

            Dim DaftarPengiriman As New List(Of DaftarPengirimanBelumDiambil)
            Dim ViewTrackingPengirimanPaket As New ViewTrackingPengirimanPaket(ConnectionString)
            ' KodeAgen must equal the caller's own EmployeeCode, so users can only list their own
            ' agent code. Style 112 turns TglKonfirmasi into yyyyMMdd text, and fixed-width text
            ' compares in date order. A confirmation on 20240314 is listed on 20240315, but one
            ' confirmed today is not. Rows with a null TglKonfirmasi yield NULL and are never
            ' matched.
            If KodeAgen <> SecurityWebUser.Row.EmployeeCode OrElse Not ViewTrackingPengirimanPaket.GetDataFilter($"KodeAgenPenerima = '{KodeAgen?.Replace("'", "''")}' and convert(varchar(20), TglKonfirmasi, 112) < '{Date.Now.ToString("yyyyMMdd")}' and KodeStatus = '{_Status_04}' order by TglPengiriman").IsHasResult Then
                Return RtnOutput
            End If
            For Each Row As ViewTrackingPengirimanPaketRow In ViewTrackingPengirimanPaket.Rows
                Dim Item As New DaftarPengirimanBelumDiambil
                Item.NoPengiriman = Row.NoPengiriman
                Item.TglPengiriman = String.Empty
                ' Unlike the single-shipment endpoint, this one checks TglPengiriman for null and
                ' leaves it empty rather than formatting it.
                If Not Row.TglPengirimanIsNull Then
                    Item.TglPengiriman = Row.TglPengiriman.Value.ToString("dd-MMM-yyyy HH:mm")
                End If
                Item.TipeCustomer = Row.TipeCustomer
                Item.KodeCustomer = Row.KodeCustomer
                Item.NamaCustomer = Row.NamaCustomer
                Item.AlamatCustomer = Row.AlamatCustomer
                Item.TelpCustomer = Row.TelpCustomer
                Item.NamaPenerima = Row.NamaPenerima
                Item.AlamatPenerima = Row.AlamatPenerima
                Item.TelpPenerima = Row.TelpPenerima
                Item.PIC = Row.PIC
                Item.KodePickup = Row.KodePickup
                Item.PickupPoint = Row.PickupPoint
                Item.KodeDestinasi = Row.KodeDestinasi
                Item.DestinationPoint = Row.DestinationPoint
                If Row.TipeCustomer = "Retail" Then
                    Item.QtyOrKoli = Row.Qty
                Else
                    Item.QtyOrKoli = Row.KoliAkhir
                End If
                ' The item carries the product name under Produk and does not include the product
                ' code.
                Item.Produk = Row.NamaProduk
                Item.PaketKonten = Row.PaketKonten
                Item.NoKonfirmasiSuratJalan = Row.NoKonfirmasiSuratJalan
                Item.TglKonfirmasi = String.Empty
                If Not Row.TglKonfirmasiIsNull Then
                    Item.TglKonfirmasi = Row.TglKonfirmasi.Value.ToString("dd-MMM-yyyy HH:mm")
                End If
                DaftarPengiriman.Add(Item)
            Next
            ' The filled list replaces the empty default only after every row has been mapped.
            RtnOutput = DaftarPengiriman
            Return RtnOutput

        Else
            Return RtnOutput
        End If
    End Function

    ''' <summary>
    ''' Calls PostGatePuloGebang directly with a fixed token string and fixed ticket arguments. It
    ''' bypasses both the config switch in TTPG and the authentication and destination lookups in
    ''' SendInformationToTtpgApi.
    ''' </summary>
    Function TestTTPG() As String
        Return TtpgApi.PostGatePuloGebang("YOUR_TTPG_AUTH_TOKEN", "KT2002206321149", "701", "2020-03-12", "12:00:00", "Andi Wijaya")
    End Function

    ''' <summary>
    ''' Builds a one-passenger list from fixed string values and returns the raw response of
    ''' DipassTicketReservation for that list.
    ''' </summary>
    Function TestDipass() As String
        Dim PenumpangList As New List(Of DipassPenumpang)

        Dim Penumpang As New DipassPenumpang
        Penumpang.Pnr = "ABCDS6KA"
        Penumpang.Nama = "John"
        Penumpang.Nik = "123456789"
        Penumpang.Jekel = "laki - laki"
        Penumpang.Phone = "132456789"
        Penumpang.Umur = "25"
        Penumpang.KotaAsal = "Pariaman"
        Penumpang.KotaTiba = "Jambi"
        Penumpang.WaktuAsal = "2626-07-08"
        Penumpang.Jam = "12:00"
        Penumpang.Kursi = "9"
        PenumpangList.Add(Penumpang)

        Return DipassApi.DipassTicketReservation("YOUR_DIPASS_KEY", PenumpangList)
    End Function


    ''' <summary>
    ''' Sends ticket data onward only when the Security_AppConfig entry "Use Post Gate Pulo Gebang"
    ''' exists and its ConfigValue equals "Yes". It returns Nothing when the entry is missing, has
    ''' any other value, or when the send throws.
    ''' </summary>
    Public Function TTPG(cityName As String, ticketId As String, dateDepart As String, timeDepart As String, name As String) As String

        Dim RtnOutput As String = Nothing

        ' switch

        Dim AppConfig As New Security_AppConfig(ConnectionString)
        If AppConfig.GetDataByKey("Use Post Gate Pulo Gebang").IsHasResult Then

            If AppConfig.Row.ConfigValue = "Yes" Then
                ' execute
                Try
                    RtnOutput = SendInformationToTtpgApi(cityName, ticketId, dateDepart, timeDepart, name)
                Catch ex As Exception

                End Try
            End If

        End If

        Return RtnOutput

    End Function

    ''' <summary>
    ''' Runs three calls in order: get a token, resolve cityName to a destination id with that
    ''' token, then post the ticket. The first two responses are checked for the substring "false"
    ''' anywhere in the text, and either match stops the sequence with Nothing.
    ''' </summary>
    Public Function SendInformationToTtpgApi(cityName As String, ticketId As String, dateDepart As String, timeDepart As String, name As String) As String
        Dim RtnOutput As String = Nothing
        Dim Authentication As String = TtpgApi.GetAuthentication()
        If Authentication.Contains("false") Then
            Return RtnOutput
        End If

        Dim DestinationID As String = CType(TtpgApi.GetDestinationId(Authentication, cityName), String)
        If DestinationID.Contains("false") Then
            Return RtnOutput
        End If

        ' The response from the post is returned unchanged, whatever it contains.
        RtnOutput = TtpgApi.PostGatePuloGebang(Authentication, ticketId, DestinationID, dateDepart, timeDepart, name)
        Return RtnOutput
    End Function

    ''' <summary>
    ''' Returns the vehicle plate of the caller's next trip and a per-route manifest from
    ''' QueryManifestPerjalananDriver. ManifestDetail starts as an empty list, so a rejected or
    ''' empty call still returns a list.
    ''' </summary>
    Public Function ManifestPerjalananDriver(UserId As String, Authentication As String, Code As String) As ManifestPerjalananDriver Implements I_BRIVETROService.ManifestPerjalananDriver
        Dim Rtn As New ManifestPerjalananDriver
        Rtn.ManifestDetail = New List(Of ManifestPerjalananDriverDetail)

        Dim SecurityWebUser As New Security_WebUser(ConnectionString)
        Dim ViewTrip As New ViewTrip(ConnectionString)

        Dim ProcessTest As New Process_Test(ConnectionString)
        Dim Sql As New SqlRunnerEngine(ConnectionString)

        ' Each request is logged with a timestamp before the credential check, so rejected calls
        ' are recorded too. Authentication and code are written as *** in the log text.
        ProcessTest.Insert(Date.Now, $"ManifestPerjalananDriver/?userid={UserId}&authentication=***&code=***")
        If Code = _ApiKey AndAlso SecurityWebUser.GetDataByKey(UserId).IsHasResult AndAlso
           Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = SecurityWebUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
           (SecurityWebUser.Row.Suspended = _No And
           SecurityWebUser.Row.Active = _Yes) Then

            ' cek trip
            If ViewTrip.GetDataFilterTopN($"WaktuSampai >= GETDATE() and (KodeDriver = '{SecurityWebUser.Row.EmployeeCode}' OR KodeDriver2 = '{SecurityWebUser.Row.EmployeeCode}')", 1).IsHasResult Then
                ' The trip lookup takes the first trip whose WaktuSampai has not yet passed and
                ' where the caller is KodeDriver or KodeDriver2. The plate falls back to "-" when
                ' the plate column is null or no such trip exists.
                Rtn.BusId = IIf(ViewTrip.Row.NoPlatKendaraanIsNull, "-", ViewTrip.Row.NoPlatKendaraan)
            Else
                Rtn.BusId = "-"
            End If

            ' The template's single placeholder receives the caller's EmployeeCode. Each returned
            ' row becomes one detail with its Route, NamaAgen and Jumlah columns.
            Sql.SelectScript(String.Format(My.Resources.QueryManifestPerjalananDriver, SecurityWebUser.Row.EmployeeCode))
            If Sql.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                For i = 0 To Sql.RunnerDataSet.Tables(0).Rows.Count - 1
                    Dim Item As New ManifestPerjalananDriverDetail
                    Item.Route = Sql.RunnerDataSet.Tables(0).Rows(i)("Route")
                    Item.NamaAgen = Sql.RunnerDataSet.Tables(0).Rows(i)("NamaAgen")
                    Item.Jumlah = Sql.RunnerDataSet.Tables(0).Rows(i)("Jumlah")
                    Rtn.ManifestDetail.Add(Item)
                Next
            End If

        End If

        Return Rtn

    End Function

End Class
