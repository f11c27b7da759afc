Imports System.IO
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.ServiceModel.Description

Imports System.ServiceModel.Web

Partial Public Class Service1
    Implements I_BRIVETROService

    ''' <summary>
    ''' Exposes service methods that first authenticate the caller through the Security_WebUser
    ''' table, then read or write bus schedule, driver report, passenger log and money deposit
    ''' records through table classes built on ConnectionString. Most methods share one gate: Code
    ''' must equal _ApiKey, the user must exist, the supplied Authentication must equal the stored
    ''' Password once _Tambah and _Spasi are stripped from both, and the user must be not suspended
    ''' and active. Insert methods build a new key by reading the highest existing key for a prefix
    ''' plus yyMM stem and adding one to its last four digits. Failures come back as results preset
    ''' to _Failed, empty lists, or Nothing.
    ''' </summary>
    Public Function ReminderServiceBus(UserId As String, Authentication As String, Code As String) As ReminderServiceBus Implements I_BRIVETROService.ReminderServiceBus
        ' N is returned only on the success path further down.
        Dim N As New ReminderServiceBus
        N.Result = _Failed
        N.Message = String.Empty
        ' Every path that does not reach the success return ends at a Return Nothing. That covers
        ' a wrong code, failed credentials, no trip today, no service row and any exception, so
        ' callers must treat Nothing as "no reminder".
        If Code = _ApiKey Then
            Try
                Dim oSecUser As New Security_WebUser(ConnectionString)
                Dim oView_Jadwal As New View_Jadwal(ConnectionString)
                Dim oAdministration_Bus As New Administration_Bus(ConnectionString)
                Dim oProcess_Service As New Process_Service(ConnectionString)
                Dim oSqlEngine As New SqlRunnerEngine(ConnectionString)
                If oSecUser.GetDataByKey(UserId).IsHasResult Then
                    ' Both sides have every _Tambah and _Spasi removed before the comparison, so a
                    ' stored value and a supplied one that differ only by those substrings still
                    ' match.
                    If Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = oSecUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) Then
                        If oSecUser.Row.Suspended = _No And oSecUser.Row.Active = _Yes Then
                            Dim KodeSupir As String = oSecUser.Row.EmployeeCode
                            Dim KodeBus As String = String.Empty
                            ' SQL Server convert style 112 yields yyyyMMdd, which matches the
                            ' format string here, so only trips departing today are considered.
                            ' Sorting by KodePerjalanan descending with top 1 picks the highest
                            ' trip code of the day when the driver has several.
                            If oView_Jadwal.GetDataFilterTopN(String.Format("KodeDriver = '{0}' and convert(varchar(20), WaktuKeberangkatan, 112) = '{1}' order by KodePerjalanan desc", KodeSupir, DateTime.Now.ToString("yyyyMMdd")), 1).IsHasResult Then
                                KodeBus = oView_Jadwal.Row.KodeBus
                            Else
                                ' This fallback runs only when the user is not the primary driver
                                ' on any of today's trips, and it checks the second driver column.
                                If oView_Jadwal.GetDataFilterTopN(String.Format("KodeDriver2 = '{0}' and convert(varchar(20), WaktuKeberangkatan, 112) = '{1}' order by KodePerjalanan desc", KodeSupir, DateTime.Now.ToString("yyyyMMdd")), 1).IsHasResult Then
                                    KodeBus = oView_Jadwal.Row.KodeBus
                                End If
                            End If
                            ' An empty KodeBus means neither schedule lookup matched, so no
                            ' reminder is produced.
                            If KodeBus <> String.Empty Then
                                ' The resource query is a format string whose {0} receives the bus
                                ' code. Any returned row means the bus has outstanding unserviced
                                ' kilometres, and only the first row is read.
                                oSqlEngine.SelectScript(String.Format(My.Resources.Query_KilometerBelumServis, KodeBus))
                                If oSqlEngine.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                                    If oAdministration_Bus.GetDataByKey(KodeBus).IsHasResult Then
                                        ' CInt rounds to the nearest integer, with halves going to
                                        ' even: 1234.5 becomes 1234 and 1235.5 becomes 1236. A
                                        ' DBNull value would throw, land in the Catch block and
                                        ' return Nothing.
                                        Dim KilometerLebih As String = CInt(oSqlEngine.RunnerDataSet.Tables(0).Rows(0)("KilometerNotServis")).ToString
                                        Dim pesan As String = String.Format("Bus {0} (Kode : {1}) belum melakukan servis berkala KM : {2}", oAdministration_Bus.Row.NoPlatKendaraan, oAdministration_Bus.Row.KodeBus, KilometerLebih)
                                        If Not oAdministration_Bus.Row.KilometerAkhirIsNull Then
                                            ' The custom format "#,###.##" drops trailing zero
                                            ' decimals and uses the current culture's separators.
                                            ' For example, 125000 becomes "125,000" under an en-US
                                            ' culture, and 0 formats as an empty string.
                                            pesan += vbNewLine + String.Format("Kilometer sekarang sudah mencapai {0}", oAdministration_Bus.Row.KilometerAkhir.ToString("#,###.##"))
                                        End If

                                        N.Result = _Success
                                        N.Message = pesan
                                        Return N
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates a driver report for an authenticated user. It assigns a new KL key, links the report
    ''' to the driver's trip if one exists, stores it as "Pending", then writes any attached base64
    ''' images as JPEG files. Because the gate uses AndAlso, oSecUser.Row is read only after
    ''' GetDataByKey has found the user.
    ''' </summary>
    Public Function DriverReport(p_ As DriverReport) As DriverReportExecution Implements I_BRIVETROService.DriverReport
        Dim N As New DriverReportExecution
        N.Result = _Failed
        N.KodeLaporan = _Failed
        Dim oSecUser As New Security_WebUser(ConnectionString)

        If p_.Code = _ApiKey AndAlso oSecUser.GetDataByKey(p_.UserId).IsHasResult AndAlso p_.Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = oSecUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso oSecUser.Row.Suspended = _No AndAlso oSecUser.Row.Active = _Yes Then
            ' Insert Into table
            Dim oProcess_DriverReport As New Process_DriverReport(ConnectionString)
            Dim oView_Jadwal As New View_Jadwal(ConnectionString)
            Dim inc As String = _StringKosong
            ' The key stem is "KL" plus the two-digit year and month, so numbering restarts at
            ' 0001 each month.
            Dim kode As String = String.Format("{0}{1}", "KL", Date.Now.ToString("yyMM"))
            If oProcess_DriverReport.GetDataFilterTopN(String.Format("KodeLaporan like '{0}%' order by KodeLaporan desc", kode), 1).IsHasResult Then
                ' The last four characters of the highest key are parsed and incremented. For
                ' example, a stem followed by 0041 produces a stem followed by 0042. PadLeft only
                ' ensures at least four digits; it never truncates a larger number.
                inc = kode & (CInt(Right(oProcess_DriverReport.Row.KodeLaporan, 4)) + 1).ToString.PadLeft(4, "0")
            Else
                inc = kode & "0001"
            End If

            Dim KodePerjalanan As String = _StringKosong
            ' The trip is taken from the primary driver column only. Ascending order with top 1
            ' picks the lowest trip code departing today.
            If oView_Jadwal.GetDataFilterTopN(String.Format("KodeDriver = '{0}' and convert(varchar(20), WaktuKeberangkatan, 112) = '{1}' order by KodePerjalanan", oSecUser.Row.EmployeeCode, Date.Now.ToString(_yyyyMMdd_TanpaStrip)), 1).IsHasResult Then
                KodePerjalanan = oView_Jadwal.Row.KodePerjalanan
            Else
                ' When there is no trip today, tomorrow's schedule is tried. If neither matches,
                ' KodePerjalanan stays _StringKosong and the report is still inserted.
                If oView_Jadwal.GetDataFilterTopN(String.Format("KodeDriver = '{0}' and convert(varchar(20), WaktuKeberangkatan, 112) = '{1}' order by KodePerjalanan", oSecUser.Row.EmployeeCode, Date.Now.AddDays(1).ToString(_yyyyMMdd_TanpaStrip)), 1).IsHasResult Then
                    KodePerjalanan = oView_Jadwal.Row.KodePerjalanan
                End If
            End If

            '-----GenerateFileImage
            Dim fIm1 As String = Nothing
            Dim fIm2 As String = Nothing
            ' A file name is assigned only when the image string is present and differs from
            ' _StringKosong, giving names such as the key followed by _01.jpg. The name is stored
            ' in the row even if the file write below later fails.
            If p_.Image1 IsNot Nothing And p_.Image1 <> _StringKosong Then
                fIm1 = String.Format("{0}_{1}.jpg", inc, "01")
            End If
            If p_.Image2 IsNot Nothing And p_.Image2 <> _StringKosong Then
                fIm2 = String.Format("{0}_{1}.jpg", inc, "02")
            End If

            oProcess_DriverReport = New Process_DriverReport(ConnectionString)
            ' Image files are written only after the insert succeeds, so a failed insert leaves no
            ' files behind. GetDateNow becomes the creation timestamp.
            If oProcess_DriverReport.Insert(inc, p_.TanggalLaporan, p_.KodeKaryawan, KodePerjalanan, p_.UraianLaporan, p_.Lintang, p_.Bujur, Nothing, "Pending", p_.Teratasi, p_.TipeMasalah, fIm1, fIm2, p_.UserId, GetDateNow, Nothing, Nothing).Result = RESULTTYPE.SUCCESS Then
                If fIm1 IsNot Nothing Then
                    ' The folder and file name are joined directly, so GetDriverReportImageUrl
                    ' must already end with a path separator.
                    Dim fFullName As String = String.Format("{0}{1}", GetDriverReportImageUrl, fIm1)
                    Dim bmpImage As Byte() = Nothing
                    Try
                        ' Any failure here, whether bad base64, bytes that are not an image, or a
                        ' write error, is swallowed. The method still reports success with the new
                        ' key.
                        bmpImage = Convert.FromBase64String(p_.Image1)
                        Using ms As New MemoryStream(bmpImage, 0, bmpImage.Length)
                            ms.Write(bmpImage, 0, bmpImage.Length)
                            ' Whatever format the decoded image has, it is re-encoded as JPEG
                            ' under the .jpg name.
                            Using bmp As New System.Drawing.Bitmap(ms)
                                bmp.Save(fFullName, System.Drawing.Imaging.ImageFormat.Jpeg)
                            End Using
                        End Using
                    Catch ex As Exception
                    End Try
                End If
                ' Same decode-and-save sequence as the first image, with its own swallowed
                ' failures.
                If fIm2 IsNot Nothing Then
                    Dim fFullName As String = String.Format("{0}{1}", GetDriverReportImageUrl, fIm2)
                    Dim bmpImage As Byte() = Nothing
                    Try
                        bmpImage = Convert.FromBase64String(p_.Image2)
                        Using ms As New MemoryStream(bmpImage, 0, bmpImage.Length)
                            ms.Write(bmpImage, 0, bmpImage.Length)
                            Using bmp As New System.Drawing.Bitmap(ms)
                                bmp.Save(fFullName, System.Drawing.Imaging.ImageFormat.Jpeg)
                            End Using
                        End Using
                    Catch ex As Exception
                    End Try
                End If

                N.Result = _Success
                N.KodeLaporan = inc
                Return N
            End If
        End If
        Return N
    End Function

    ''' <summary>
    ''' Lists the calling driver's reports from the last two months, newest key first, each with at
    ''' most one response attached. An empty list is returned both for failed authentication and for
    ''' no matching reports.
    ''' </summary>
    Public Function DaftarDriverReport(UserId As String, Authentication As String, Code As String) As List(Of DaftarDriverReport) Implements I_BRIVETROService.DaftarDriverReport
        Dim N As New List(Of DaftarDriverReport)
        Dim oSecUser As New Security_WebUser(ConnectionString)

        If Code = _ApiKey AndAlso oSecUser.GetDataByKey(UserId).IsHasResult AndAlso Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = oSecUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso oSecUser.Row.Suspended = _No AndAlso oSecUser.Row.Active = _Yes Then
            Dim KodeKaryawan As String = oSecUser.Row.EmployeeCode
            ' The cut-off date is built as yyyy-MM-dd text and compared in SQL against
            ' TanggalLaporan.
            Dim tStart As String = Date.Now.AddMonths(-2).ToString("yyyy-MM-dd")

            Dim oProcess_DriverReport As New Process_DriverReport(ConnectionString)
            Dim oProcess_RespondDriverReport As New Process_DriverReportResponse(ConnectionString)
            If oProcess_DriverReport.GetDataFilter(String.Format("KodeKaryawan = '{0}' and TanggalLaporan >= '{1}' order by KodeLaporan desc", KodeKaryawan, tStart)).IsHasResult Then
                For Each oRow As Process_DriverReportRow In oProcess_DriverReport.Rows
                    Dim R As New DaftarDriverReport
                    R.KodeLaporan = oRow.KodeLaporan
                    ' TanggalLaporan and CO are read through .Value, so each row must have both
                    ' set. A null in either would throw out of the method.
                    R.TanggalLaporan = oRow.TanggalLaporan.Value.ToString("dd-MMM-yyyy HH:mm")
                    R.KodeKaryawan = oRow.KodeKaryawan
                    R.UraianLaporan = oRow.UraianLaporan
                    If oRow.TeratasiIsNull = False Then
                        R.Teratasi = oRow.Teratasi
                    Else
                        ' A null Teratasi is reported as _Yes, while the other nullable text
                        ' fields below fall back to _StringKosong.
                        R.Teratasi = _Yes
                    End If
                    If oRow.LintangIsNull = False Then
                        R.Lintang = oRow.Lintang
                    Else
                        R.Lintang = _StringKosong
                    End If
                    If oRow.BujurIsNull = False Then
                        R.Bujur = oRow.Bujur
                    Else
                        R.Bujur = _StringKosong
                    End If
                    If oRow.AlamatByGpsIsNull = False Then
                        R.AlamatByGps = oRow.AlamatByGps
                    Else
                        R.AlamatByGps = _StringKosong
                    End If
                    If oRow.StatusLaporanIsNull = False Then
                        R.StatusLaporan = oRow.StatusLaporan
                    Else
                        R.StatusLaporan = _StringKosong
                    End If
                    If oRow.TipeMasalahIsNull = False Then
                        R.TipeMasalah = oRow.TipeMasalah
                    Else
                        R.TipeMasalah = _StringKosong
                    End If
                    R.CB = oRow.CB
                    R.CO = oRow.CO.Value.ToString("yyyy-MM-dd HH:mm")

                    ' Only the first matching response is taken, with no ordering. When none
                    ' exists, ReportResponse stays unset on R.
                    If oProcess_RespondDriverReport.GetDataFilterTopN(String.Format("KodeLaporan = '{0}'", oRow.KodeLaporan), 1).IsHasResult Then
                        Dim oPrc As New DaftarDriverReportResponse
                        oPrc.KodeRespon = oProcess_RespondDriverReport.Row.KodeRespon
                        oPrc.TanggalRespon = oProcess_RespondDriverReport.Row.TanggalRespon.Value.ToString("dd-MMM-yyyy HH:mm")
                        oPrc.KodeLaporan = oProcess_RespondDriverReport.Row.KodeLaporan
                        oPrc.UraianRespon = oProcess_RespondDriverReport.Row.UraianRespon
                        oPrc.CB = oProcess_RespondDriverReport.Row.CB
                        oPrc.CO = oProcess_RespondDriverReport.Row.CO.Value.ToString("yyyy-MM-dd HH:mm")
                        R.ReportResponse = oPrc
                    End If

                    N.Add(R)
                Next
            End If
        End If
        Return N
    End Function

    ''' <summary>
    ''' Records a passenger count for the authenticated user with a new LP key, using the same
    ''' monthly four-digit numbering as driver reports. The employee code comes from the user row,
    ''' not the request. On a failed gate or insert, N keeps _Failed in both fields.
    ''' </summary>
    Public Function LogPenumpang(p_ As LogPenumpang) As LogPenumpangExecution Implements I_BRIVETROService.LogPenumpang
        Dim N As New LogPenumpangExecution
        N.Result = _Failed
        N.KodeLog = _Failed
        Dim oSecUser As New Security_WebUser(ConnectionString)

        If p_.Code = _ApiKey AndAlso oSecUser.GetDataByKey(p_.UserId).IsHasResult AndAlso p_.Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = oSecUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso oSecUser.Row.Suspended = _No AndAlso oSecUser.Row.Active = _Yes Then
            Dim KodeKaryawan As String = oSecUser.Row.EmployeeCode

            ' Insert Into table
            Dim oProcess_LogPenumpang As New Process_LogPenumpang(ConnectionString)
            Dim inc As String = _StringKosong
            Dim kode As String = String.Format("{0}{1}", "LP", Date.Now.ToString("yyMM"))
            ' The highest LP key for this month determines the next one. If there is none,
            ' numbering starts at 0001.
            If oProcess_LogPenumpang.GetDataFilterTopN(String.Format("KodeLog like '{0}%' order by KodeLog desc", kode), 1).IsHasResult Then
                inc = kode & (CInt(Right(oProcess_LogPenumpang.Row.KodeLog, 4)) + 1).ToString.PadLeft(4, "0")
            Else
                inc = kode & "0001"
            End If

            oProcess_LogPenumpang = New Process_LogPenumpang(ConnectionString)
            If oProcess_LogPenumpang.Insert(inc, p_.TanggalLog, KodeKaryawan, p_.KodeBus, p_.KodePerjalanan, p_.JumlahPenumpang, p_.Asal, p_.Tujuan, p_.Note, p_.Lintang, p_.Bujur, p_.UserId, GetDateNow, Nothing, Nothing).Result = RESULTTYPE.SUCCESS Then
                N.Result = _Success
                N.KodeLog = inc
                Return N
            End If
        End If
        Return N
    End Function

    ''' <summary>
    ''' Returns every employee whose TipeKaryawan is "Supir" or "Driver", with name and code. The
    ''' branch is taken from the first web user linked to that employee code, and it stays
    ''' _StringKosong when no web user is linked.
    ''' </summary>
    Public Function DaftarNamaDriver(UserId As String, Authentication As String, Code As String) As List(Of DaftarNamaDriver) Implements I_BRIVETROService.DaftarNamaDriver
        Dim N As New List(Of DaftarNamaDriver)
        Dim oSecUser As New Security_WebUser(ConnectionString)

        If Code = _ApiKey AndAlso oSecUser.GetDataByKey(UserId).IsHasResult AndAlso Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = oSecUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso oSecUser.Row.Suspended = _No AndAlso oSecUser.Row.Active = _Yes Then
            Dim oAdministration_Driver As New Administration_Employee(ConnectionString)
            Dim oSecUser2 As New Security_WebUser(ConnectionString)

            If oAdministration_Driver.GetDataFilter(String.Format("TipeKaryawan = '{0}' or TipeKaryawan = '{1}'", "Supir", "Driver")).IsHasResult Then
                For Each oRow As Administration_EmployeeRow In oAdministration_Driver.Rows
                    Dim R As New DaftarNamaDriver
                    R.Kode = oRow.KodeKaryawan
                    R.Nama = oRow.Nama
                    R.Cabang = _StringKosong

                    ' This runs one lookup per employee, reusing oSecUser2 so the previous row is
                    ' replaced each time.
                    If oSecUser2.GetDataFilterTopN(String.Format("EmployeeCode = '{0}'", oRow.KodeKaryawan), 1).IsHasResult Then
                        R.Cabang = oSecUser2.Row.BranchCode
                    End If
                    N.Add(R)
                Next
            End If
        End If

        Return N
    End Function

    ''' <summary>
    ''' Runs the QueryDaftarTUReferensi resource with the caller's employee code as {0}, then maps
    ''' each result row into a reference entry. Without authentication, or when the query returns no
    ''' rows, the list is empty.
    ''' </summary>
    Public Function DaftarTitipUangReferensi(UserId As String, Authentication As String, Code As String) As List(Of DaftarTitipUangReferensi) Implements I_BRIVETROService.DaftarTitipUangReferensi
        Dim N As New List(Of DaftarTitipUangReferensi)
        Dim oSecUser As New Security_WebUser(ConnectionString)

        If Code = _ApiKey AndAlso oSecUser.GetDataByKey(UserId).IsHasResult AndAlso Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = oSecUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso oSecUser.Row.Suspended = _No AndAlso oSecUser.Row.Active = _Yes Then
            Dim KodePetugas As String = oSecUser.Row.EmployeeCode
            Dim oSqlEngine As New SqlRunnerEngine(ConnectionString)
            oSqlEngine.SelectScript(String.Format(My.Resources.QueryDaftarTUReferensi, KodePetugas))
            If oSqlEngine.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                For i As Int32 = 0 To oSqlEngine.RunnerDataSet.Tables(0).Rows.Count - 1
                    Dim TR As New DaftarTitipUangReferensi
                    TR.Kode = oSqlEngine.RunnerDataSet.Tables(0).Rows(i)("KodeTitip")
                    TR.Nama = oSqlEngine.RunnerDataSet.Tables(0).Rows(i)("NamaAgen")
                    ' NominalTitip must be numeric and non-null, or CDbl throws. Only TanggalTitip
                    ' is checked for DBNull.
                    TR.Nominal = CDbl(oSqlEngine.RunnerDataSet.Tables(0).Rows(i)("NominalTitip"))
                    TR.Tanggal = _StringKosong
                    If oSqlEngine.RunnerDataSet.Tables(0).Rows(i)("TanggalTitip") IsNot DBNull.Value Then
                        TR.Tanggal = CDate(oSqlEngine.RunnerDataSet.Tables(0).Rows(i)("TanggalTitip")).ToString("yyyy-MM-dd HH:mm")
                    End If
                    N.Add(TR)
                Next
            End If
        End If

        Return N
    End Function

    ''' <summary>
    ''' Records a money deposit handed to a receiver under a new TU key. The trip code is resolved
    ''' from the receiver's schedule for today, then from the referenced earlier deposit, and
    ''' otherwise left as _StringKosong.
    ''' </summary>
    Public Function TitipUang(p_ As TitipUang) As TitipUangExecution Implements I_BRIVETROService.TitipUang
        Dim N As New TitipUangExecution
        N.Result = _Failed
        N.KodeTitip = _Failed
        Dim oSecUser As New Security_WebUser(ConnectionString)

        If p_.Code = _ApiKey AndAlso oSecUser.GetDataByKey(p_.UserId).IsHasResult AndAlso p_.Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = oSecUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso oSecUser.Row.Suspended = _No AndAlso oSecUser.Row.Active = _Yes Then
            Dim KodePetugas As String = oSecUser.Row.EmployeeCode

            Dim oProcess_TitipUang As New Process_TitipUang(ConnectionString)
            Dim oView_Jadwal As New View_Jadwal(ConnectionString)
            Dim incPerjalanan As String = _StringKosong
            ' Single quotes in KodePenerima are doubled before it goes into the filter, and the
            ' receiver is matched against the primary driver column only.
            If oView_Jadwal.GetDataFilterTopN(String.Format("KodeDriver = '{0}' and convert(varchar(20), WaktuKeberangkatan, 112) = '{1}'", Replace(p_.KodePenerima, "'", "''"), Date.Now.ToString("yyyyMMdd")), 1).IsHasResult Then
                incPerjalanan = oView_Jadwal.Row.KodePerjalanan
            Else
                ' This lookup is reached only when the receiver has no trip today. The referenced
                ' deposit's trip code is reused.
                If oProcess_TitipUang.GetDataByKey(p_.KodeReferensiTitip).IsHasResult Then
                    incPerjalanan = oProcess_TitipUang.Row.KodePerjalanan
                End If
            End If

            ' Insert Into table
            Dim inc As String = _StringKosong
            Dim kode As String = String.Format("{0}{1}", "TU", Date.Now.ToString("yyMM"))
            ' The same adapter is reused for the key lookup, so its Row now holds the highest TU
            ' row rather than the referenced deposit.
            If oProcess_TitipUang.GetDataFilterTopN(String.Format("KodeTitip like '{0}%' order by KodeTitip desc", kode), 1).IsHasResult Then
                inc = kode & (CInt(Right(oProcess_TitipUang.Row.KodeTitip, 4)) + 1).ToString.PadLeft(4, "0")
            Else
                inc = kode & "0001"
            End If

            oProcess_TitipUang = New Process_TitipUang(ConnectionString)
            If oProcess_TitipUang.Insert(inc, p_.TanggalTitip, KodePetugas, incPerjalanan, p_.NominalTitip, p_.Note, p_.KodePenerima, p_.KodeReferensiTitip, p_.Lintang, p_.Bujur, p_.UserId, GetDateNow, Nothing, Nothing).Result = RESULTTYPE.SUCCESS Then
                N.Result = _Success
                N.KodeTitip = inc
                Return N
            End If
        End If
        Return N
    End Function

    ''' <summary>
    ''' Checks a user id and password for the deposit app. The password is compared as SHAHash
    ''' output inside the filter, and quotes in UserId are doubled. On success it returns the stored
    ''' UserId and EmployeeCode; otherwise all three fields hold _Failed.
    ''' </summary>
    Public Function TitipUangLogin(UserId As String, Password As String, Code As String) As TitipUangLogin Implements I_BRIVETROService.TitipUangLogin
        Dim N As New TitipUangLogin
        N.Result = _Failed
        N.UserId = _Failed
        N.EmployeeCode = _Failed
        Dim oSecUser As New Security_WebUser(ConnectionString)
        ' This check covers only the code, the user id and the hashed password.
        If Code = _ApiKey AndAlso oSecUser.GetDataFilter(String.Format("UserId = '{0}' and Password = '{1}'", Replace(UserId, "'", "''"), SHAHash(Password))).IsHasResult Then
            N.Result = _Success
            N.UserId = oSecUser.Row.UserId
            N.EmployeeCode = oSecUser.Row.EmployeeCode
            Return N
        End If
        Return N
    End Function
End Class
