Imports System.Security.Cryptography
Imports System.ServiceModel.Web
Imports RensaTix.CommonCode
Imports RensaTix.CommonVb
Imports RensaTix.Helper
Imports RensaTix.My.Resources

Partial Public Class Service1
    Implements I_BRIVETROService

    ''' <summary>
    ''' Reads the DriverReportImageUrl config value without any caller check, and returns
    ''' _StringKosong when the key is absent.
    ''' </summary>
    Public Function GetDriverReportImageUrl() As String Implements I_BRIVETROService.GetDriverReportImageUrl
        Dim result As String = _StringKosong

        Dim vAppConfig As New Security_AppConfig(Common.ConnectionString)
        If vAppConfig.GetDataByKey("DriverReportImageUrl").IsHasResult Then
            result = vAppConfig.Row.ConfigValue
        End If

        Return result
    End Function

    ''' <summary>
    ''' The default result already carries the no-access message, so a failed caller check returns
    ''' it unchanged. A found ticket returns _Success even when the detail query yields no row,
    ''' leaving Information with default values.
    ''' </summary>
    Public Function PrintUlangTiket(ByVal KodeTiket As String, ByVal UserId As String, ByVal Authentication As String, ByVal Code As String) As PrintUlangTiket Implements I_BRIVETROService.PrintUlangTiket
        Dim result As New PrintUlangTiket
        result.Result = _Failed
        result.Message = "Tidak memiliki akses"

        Dim vUser As New Security_WebUser(Common.ConnectionString)
        ' This is the same gate as the other service methods: API key, existing user, password
        ' equal after stripping _Tambah and _Spasi, and the Suspended and Active pair. AndAlso
        ' prevents vUser.Row from being read for an unknown user.
        If Code = _ApiKey AndAlso vUser.GetDataByKey(UserId).IsHasResult AndAlso
            Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = vUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
            (vUser.Row.Suspended = _No And vUser.Row.Active = _Yes) Then
            Dim vIndoCulture As New System.Globalization.CultureInfo("id-ID")

            Dim vProcess As New Process_Tiket(Common.ConnectionString)
            ' Quotes in KodeTiket are doubled before it is placed in the filter and in the detail
            ' query. Only the first matching ticket is checked.
            If Not vProcess.GetDataFilterTopN($"KodeTiket = '{Replace(KodeTiket, "'", "''")}'", 1).IsHasResult Then
                result.Result = _Failed
                result.Message = "No Tiket tidak ditemukan. Silahkan periksa kembali"
                result.Information = Nothing
            Else
                Dim vInformation As New BeliTiketInformation
                Dim vSqlRunner As New SqlRunnerEngine(Common.ConnectionString)
                vSqlRunner.SelectScript(String.Format(My.Resources.QueryTicketInformation, Replace(KodeTiket, "'", "''")))
                If vSqlRunner.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                    vInformation.KodeTiket = vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("KodeTiket")
                    vInformation.NamaPenumpang = vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("NamaPenumpang")
                    vInformation.AsalTujuan = vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("AsalTujuan")
                    vInformation.PickupPoint = vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("PickupPoint")
                    vInformation.WaktuKeberangkatan = _StringKosong
                    ' The date is formatted with id-ID month names, and JamBerangkat is appended
                    ' after a space. A DBNull departure leaves the field empty.
                    If vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("WaktuKeberangkatan") IsNot DBNull.Value Then
                        vInformation.WaktuKeberangkatan = CDate(vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("WaktuKeberangkatan")).ToString("dd MMM yyyy", vIndoCulture) & " " & vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("JamBerangkat")
                    End If
                    vInformation.NamaTipeBus = vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("NamaTipeBus")
                    Dim vNamaTipeBus = vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("NamaTipeBus")
                    ' Seat numbers starting with STAND are kept whole. On bus types matching
                    ' *DOUBLE*36* or *SLEEPER*20*, the first character is dropped, so L12 becomes
                    ' 12. Any other seat goes through RemoveNonNumericCharacters.
                    If vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("NomorBangku") Like "STAND*" Then
                        vInformation.NomorBangku = vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("NomorBangku")
                    ElseIf vNamaTipeBus Like "*DOUBLE*36*" Or vNamaTipeBus Like "*SLEEPER*20*" Then
                        vInformation.NomorBangku = vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("NomorBangku").Substring(1)
                    Else
                        vInformation.NomorBangku = RemoveNonNumericCharacters(vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("NomorBangku"))
                    End If
                    vInformation.Harga = vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("Harga")
                    vInformation.Catatan = vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("Catatan")
                    vInformation.NoPlatKendaraan = vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("NoPlatKendaraan")
                    vInformation.DestinationPoint = vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("DestinationPoint")
                    vInformation.MenuTitle = vSqlRunner.RunnerDataSet.Tables(0).Rows(0)("JudulMenu")
                End If
                result.Result = _Success
                result.Message = String.Empty
                result.Information = vInformation
            End If
        Else
            Return result
        End If

        Return result

    End Function

    ''' <summary>
    ''' Returns an empty list when the caller check fails or when KodeAgen is not the caller's own
    ''' EmployeeCode, so an agent lists only its own customers. Rows are those with Status _Aktif,
    ''' newest CO first.
    ''' </summary>
    Public Function CustomerB2BList(ByVal KodeAgen As String, ByVal UserId As String, ByVal Authentication As String, ByVal Code As String) As List(Of CustomerB2BList) Implements I_BRIVETROService.CustomerB2BList
        Dim result As New List(Of CustomerB2BList)

        Dim vUser As New Security_WebUser(Common.ConnectionString)
        If Code = _ApiKey AndAlso vUser.GetDataByKey(UserId).IsHasResult AndAlso
            Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = vUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
            vUser.Row.Suspended = _No AndAlso vUser.Row.Active = _Yes Then

            Dim vCustomer As New Administration_CustomerB2B(Common.ConnectionString)
            If KodeAgen = vUser.Row.EmployeeCode AndAlso vCustomer.GetDataFilter($"KodeAgen = '{Replace(KodeAgen, "'", "''")}' and Status = '{_Aktif}' order by CO desc").IsHasResult Then
                For Each vData In vCustomer.Rows
                    Dim vAddData As New CustomerB2BList
                    vAddData.KodeCustomer = vData.KodeCustomer
                    vAddData.Nama = vData.Nama
                    vAddData.Alamat = vData.Alamat
                    vAddData.Telp = vData.Telp
                    ' Null Email, PIC and Tag columns are sent as empty strings instead of
                    ' Nothing.
                    vAddData.Email = String.Empty : If Not vData.EmailIsNull Then vAddData.Email = vData.Email
                    vAddData.PIC = String.Empty : If Not vData.PICIsNull Then vAddData.PIC = vData.PIC
                    vAddData.Tag = String.Empty : If Not vData.TagIsNull Then vAddData.Tag = vData.Tag
                    vAddData.KodeAgen = vData.KodeAgen
                    result.Add(vAddData)
                Next
            End If
        End If

        Return result

    End Function

    Public Function InsertCustomerB2B(ByVal p_ As InsertCustomerB2B) As InsertCustomerB2B_Execution Implements I_BRIVETROService.InsertCustomerB2B
        Dim result As New InsertCustomerB2B_Execution
        result.Result = _Failed

        Dim vUser As New Security_WebUser(Common.ConnectionString)
        If p_.Code = _ApiKey AndAlso vUser.GetDataByKey(p_.UserId).IsHasResult AndAlso
            p_.Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = vUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
            vUser.Row.Suspended = _No AndAlso vUser.Row.Active = _Yes Then

            Dim vEmployeeCode = vUser.Row.EmployeeCode
            ' Codes are CS plus the employee code plus a four-digit counter. The highest existing
            ' code with that prefix, by descending text order, supplies the counter: CSA010012
            ' leads to CSA010013, and an agent with no customers starts at CSA010001.
            Dim vKode = $"CS{vEmployeeCode}"
            Dim vNewKode As String = Nothing
            Dim vMaster As New Administration_CustomerB2B(Common.ConnectionString)
            If vMaster.GetDataFilterTopN($"KodeCustomer like '{vKode}%' order by KodeCustomer desc", 1).IsHasResult Then
                vNewKode = vKode & (CInt(Right(vMaster.Row.KodeCustomer, 4)) + 1).ToString().PadLeft(4, "0"c)
            Else
                vNewKode = vKode & "0001"
            End If

            ' In Visual Basic, comparing a string = Nothing is also True for an empty string, so
            ' both cases become String.Empty before the insert.
            If p_.PIC = Nothing Then p_.PIC = String.Empty

            ' The new row takes the caller's employee code as agent, status _Aktif, p_.UserId and
            ' Date.Now, and Nothing for the last two values. Only RESULTTYPE.SUCCESS counts as
            ' success.
            If vMaster.Insert(vNewKode, p_.Nama, p_.Alamat, p_.Telp, p_.Email, vEmployeeCode, p_.Tag, _Aktif, p_.PIC, p_.UserId, Date.Now, Nothing, Nothing).Result = RESULTTYPE.SUCCESS Then
                result.Result = _Success
                result.Message = String.Empty
                result.KodeCustomer = vNewKode
            Else
                result.Result = _Failed
                result.Message = "Gagal insert data Customer. Periksa kembali isi data"
                result.KodeCustomer = String.Empty
            End If
        Else
            Return result
        End If

        Return result

    End Function

    Public Function EditCustomerB2B(ByVal p_ As EditCustomerB2B) As EditCustomerB2B_Execution Implements I_BRIVETROService.EditCustomerB2B
        Dim result As New EditCustomerB2B_Execution
        result.Result = _Failed

        Dim vUser As New Security_WebUser(Common.ConnectionString)
        If p_.Code = _ApiKey AndAlso vUser.GetDataByKey(p_.UserId).IsHasResult AndAlso
            p_.Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = vUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
            vUser.Row.Suspended = _No AndAlso vUser.Row.Active = _Yes Then

            Dim vOwner As New Administration_CustomerB2B(Common.ConnectionString)
            ' Edits are allowed only on an existing customer owned by the caller's agent code.
            ' OrElse keeps vOwner.Row unread when the lookup finds nothing.
            If Not vOwner.GetDataByKey(p_.KodeCustomer).IsHasResult OrElse vOwner.Row.KodeAgen <> vUser.Row.EmployeeCode Then
                result.Result = _Failed
                result.Message = "Gagal perbaharui data Customer. Periksa kembali isi data"
                Return result
            End If

            Dim vMaster As New Administration_CustomerB2B(Common.ConnectionString)
            If p_.PIC = Nothing Then p_.PIC = String.Empty
            ' A second instance performs the write: BeginUpdate runs before UpdateRow is filled,
            ' and Update saves the changes. Status and KodeAgen are not touched, and MB and MO
            ' receive the caller's UserId and the current time.
            vMaster.BeginUpdate(p_.KodeCustomer)
            vMaster.UpdateRow.Nama = p_.Nama
            vMaster.UpdateRow.Alamat = p_.Alamat
            vMaster.UpdateRow.Telp = p_.Telp
            vMaster.UpdateRow.Email = p_.Email
            vMaster.UpdateRow.Tag = p_.Tag
            vMaster.UpdateRow.PIC = p_.PIC
            vMaster.UpdateRow.MB = p_.UserId
            vMaster.UpdateRow.MO = Date.Now
            If vMaster.Update().Result = RESULTTYPE.SUCCESS Then
                result.Result = _Success
                result.Message = String.Empty
            Else
                result.Result = _Failed
                result.Message = "Gagal perbaharui data Customer. Periksa kembali isi data"
            End If
        Else
            Return result
        End If

        Return result

    End Function

    Public Function DeleteCustomerB2B(ByVal p_ As DeleteCustomerB2B) As DeleteCustomerB2B_Execution Implements I_BRIVETROService.DeleteCustomerB2B
        Dim result As New DeleteCustomerB2B_Execution
        result.Result = _Failed

        Dim vUser As New Security_WebUser(Common.ConnectionString)
        If p_.Code = _ApiKey AndAlso vUser.GetDataByKey(p_.UserId).IsHasResult AndAlso
            p_.Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = vUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
            vUser.Row.Suspended = _No AndAlso vUser.Row.Active = _Yes Then

            Dim vOwner As New Administration_CustomerB2B(Common.ConnectionString)
            ' This is the same ownership rule as EditCustomerB2B, so an agent cannot deactivate
            ' another agent's customer.
            If Not vOwner.GetDataByKey(p_.KodeCustomer).IsHasResult OrElse vOwner.Row.KodeAgen <> vUser.Row.EmployeeCode Then
                result.Result = _Failed
                result.Message = "Gagal hapus data Customer. Periksa kembali isi data"
                Return result
            End If

            Dim vMaster As New Administration_CustomerB2B(Common.ConnectionString)
            vMaster.BeginUpdate(p_.KodeCustomer)
            ' Deletion is a status change to "Non Aktif", and the row stays in place.
            ' CustomerB2BList returns only rows whose Status equals _Aktif.
            vMaster.UpdateRow.Status = "Non Aktif"
            If vMaster.Update().Result = RESULTTYPE.SUCCESS Then
                result.Result = _Success
                result.Message = String.Empty
            Else
                result.Result = _Failed
                result.Message = "Gagal hapus data Customer. Periksa kembali isi data"
            End If
        Else
            Return result
        End If

        Return result

    End Function

    ''' <summary>
    ''' Returns the pickup-point row for the code or Nothing, so callers must check before reading
    ''' it.
    ''' </summary>
    Private Function GetPickupPointInformation(KodePickup As String) As Administration_PickupPointRow
        Dim vMaster As New Administration_PickupPoint(Common.ConnectionString)
        If vMaster.GetDataByKey(KodePickup).IsHasResult Then
            Return vMaster.Row
        End If
        Return Nothing
    End Function

    Private Function GetDestinationPointInformation(KodeDestinasi As String) As Administration_DestinationPointRow
        Dim vMaster As New Administration_DestinationPoint(Common.ConnectionString)
        If vMaster.GetDataByKey(KodeDestinasi).IsHasResult Then
            Return vMaster.Row
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' On a failed caller check, the result is returned as constructed, with every list unset.
    ''' Otherwise it gathers the agent's default pickup, the products flagged P, and the pickup and
    ''' destination points from two resource queries formatted with the caller's employee code.
    ''' </summary>
    Public Function PengirimanPaketSetting(ByVal UserId As String, ByVal Authentication As String, ByVal Code As String) As PengirimanPaketSetting Implements I_BRIVETROService.PengirimanPaketSetting
        Dim result As New PengirimanPaketSetting

        Dim vUser As New Security_WebUser(Common.ConnectionString)
        If Code = _ApiKey AndAlso vUser.GetDataByKey(UserId).IsHasResult AndAlso
            Authentication.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) = vUser.Row.Password.Replace(_Tambah, _StringKosong).Replace(_Spasi, _StringKosong) AndAlso
            vUser.Row.Suspended = _No AndAlso vUser.Row.Active = _Yes Then

            Dim vEmployee_Code As String = vUser.Row.EmployeeCode
            result.KodeAgen = vEmployee_Code

            Dim vMasterAgen As New Administration_Agent(Common.ConnectionString)
            result.KodePickupDefault = String.Empty
            result.PickupDefault = String.Empty
            ' The default pickup is filled only when the agent row exists and its KodePickup is
            ' not null. The pickup name stays empty if that pickup point has no row.
            If vMasterAgen.GetDataByKey(vEmployee_Code).IsHasResult AndAlso Not vMasterAgen.Row.KodePickupIsNull Then
                result.KodePickupDefault = vMasterAgen.Row.KodePickup
                Dim vPickupInfo = GetPickupPointInformation(vMasterAgen.Row.KodePickup)
                If Not IsNothing(vPickupInfo) Then
                    result.PickupDefault = vPickupInfo.PickupPoint
                End If
            End If

            Dim vProdukList As New List(Of ProdukList)
            Dim vDataProduk As New Administration_Produk(Common.ConnectionString)
            ' The interpolation yields the filter Flag = 'P'.
            If vDataProduk.GetDataFilter($"Flag = '{"P"}'").IsHasResult Then
                For Each vProduk In vDataProduk.Rows
                    Dim vPB As New ProdukList
                    vPB.KodeProduk = vProduk.KodeProduk
                    vPB.NamaProduk = vProduk.NamaProduk
                    vProdukList.Add(vPB)
                Next
            End If
            result.produkList = vProdukList

            'pickup point
            Dim vPickupPointList As New List(Of PickupPointList)
            Dim vSQLRunner As New SqlRunnerEngine(Common.ConnectionString)
            vSQLRunner.SelectScript(String.Format(Query_PickupPoint_PengirimanPaket, vEmployee_Code))
            ' Each returned row supplies one KodePickup and its PickupPoint name. No rows leaves
            ' the list empty rather than Nothing.
            If vSQLRunner.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                For i As Integer = 0 To vSQLRunner.RunnerDataSet.Tables(0).Rows.Count - 1
                    Dim vPickupPoint As New PickupPointList
                    vPickupPoint.KodePickup = vSQLRunner.RunnerDataSet.Tables(0).Rows(i)("KodePickup")
                    vPickupPoint.PickupPoint = vSQLRunner.RunnerDataSet.Tables(0).Rows(i)("PickupPoint")
                    vPickupPointList.Add(vPickupPoint)
                Next
            End If
            result.pickupPointList = vPickupPointList

            'destination point
            Dim vDestinationPointList As New List(Of DestinationPointList)
            Dim vSQLRunner2 As New SqlRunnerEngine(Common.ConnectionString)
            vSQLRunner2.SelectScript(String.Format(Query_DestinationPoint_PengirimanPaket, vEmployee_Code))
            If vSQLRunner2.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                For i As Integer = 0 To vSQLRunner2.RunnerDataSet.Tables(0).Rows.Count - 1
                    Dim vDestinationPoint As New DestinationPointList
                    vDestinationPoint.KodeDestinasi = vSQLRunner2.RunnerDataSet.Tables(0).Rows(i)("KodeDestinasi")
                    vDestinationPoint.DestinationPoint = vSQLRunner2.RunnerDataSet.Tables(0).Rows(i)("DestinationPoint")
                    vDestinationPointList.Add(vDestinationPoint)
                Next
            End If
            result.destinationPointList = vDestinationPointList

        End If

        Return result

    End Function

    ''' <summary>
    ''' Returns the raw ConfigValue as Object, or Nothing for a missing key. CekTarifRetail converts
    ''' the insurance values with CType, which turns Nothing into 0.
    ''' </summary>
    Private Function GetAppConfig(ConfigKey As String) As Object
        Dim result As Object = Nothing

        Dim vAppConfig As New Security_AppConfig(Common.ConnectionString)
        If vAppConfig.GetDataByKey(ConfigKey).IsHasResult Then
            result = vAppConfig.Row.ConfigValue
        End If

        Return result
    End Function

End Class
