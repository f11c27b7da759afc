Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.ServiceModel
Imports System.ServiceModel.Activation

Partial Public Class Service1
    Implements I_BRIVETROService

    ''' <summary>
    ''' Confirms that the calling agent has received a surat jalan. The request must pass
    ''' authentication, and every package on the surat jalan must be addressed to the caller. A
    ''' confirmation number is then generated and stored, and each package on that surat jalan gets
    ''' CommonCode._Status_04, the number and its commission. Each updated package also gets a
    ''' tracking row, and the surat jalan's StatusKonfirmasi is set to Yes.
    ''' </summary>
    Public Function InputKonfirmasiSuratJalanPaket(p_ As InputKonfirmasiSuratJalanPaket) As InputKonfirmasiSuratJalanPaket_Execution Implements I_BRIVETROService.InputKonfirmasiSuratJalanPaket
        Dim _result As New InputKonfirmasiSuratJalanPaket_Execution
        ' Result starts as failed, so a request rejected by the authentication gate returns with
        ' no Message and no confirmation number.
        _result.Result = CommonCode._Failed
        Dim _userController As New Security_WebUser(Common.ConnectionString)
        ' Gate shared by every public method here: Code must equal the API key and the user must
        ' exist. Authentication must match the stored password after every CommonCode._Tambah and
        ' CommonCode._Spasi is stripped from both strings, and the user must be not suspended and
        ' active. AndAlso short-circuits, so Row is read only after GetDataByKey found the user.
        If p_.Code = CommonCode._ApiKey AndAlso _
            _userController.GetDataByKey(p_.UserId).IsHasResult AndAlso _
            p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = _userController.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso _
            _userController.Row.Suspended = CommonCode._No AndAlso _userController.Row.Active = CommonCode._Yes Then

            ' The user's EmployeeCode serves as the agent code for the ownership checks, the
            ' confirmation number and the commission lookup.
            Dim _kodeAgen As String = _userController.Row.EmployeeCode
            Dim ctlCekPaket As New Process_PengirimanPaket(Common.ConnectionString)
            ' A single package on this surat jalan that is addressed to a different agent blocks
            ' the whole confirmation before anything is written. Quotes are doubled so the values
            ' stay inside the SQL string literals. A surat jalan with no packages at all passes
            ' this check.
            If ctlCekPaket.GetDataFilter(String.Format("NoSuratJalan = '{0}' and KodeAgenPenerima <> '{1}'", Replace(p_.NoSuratJalan, "'", "''"), Replace(_kodeAgen, "'", "''"))).IsHasResult Then
                _result.Message = "Surat Jalan bukan tujuan ke Agen Anda. Silahkan periksa kembali"
                _result.NoKonfirmasiSuratJalan = String.Empty
                Return _result
            End If
            Dim _noKonfirmasiSuratJalan As String = String.Empty
            ' The prefix is "KF", then the last four characters of the agent code, then today's
            ' yyMMdd. For example, agent code AGN0012 gives "KF0012" followed by six date digits.
            ' An agent code shorter than four characters makes Substring throw.
            Dim _noKonfirmasiSuratJalanPrefix As String = String.Format("KF{0}{1}", _kodeAgen.Substring(_kodeAgen.Length - 4), DateTime.Now.ToString("yyMMdd"))
            Dim ctlSj As New Process_KonfirmasiSuratJalan(Common.ConnectionString)
            ' Sorting descending and taking the top row yields the highest number already issued
            ' under today's prefix for this agent.
            If ctlSj.GetDataFilterTopN(String.Format("NoKonfirmasiSuratJalan like '{0}%' order by NoKonfirmasiSuratJalan desc", _noKonfirmasiSuratJalanPrefix), 1).IsHasResult Then
                ' The last three characters are parsed, incremented and left-padded to three
                ' digits, so a latest number ending in 007 produces one ending in 008. The counter
                ' restarts each day per agent. After 999 the suffix grows to four digits, because
                ' PadLeft never shortens.
                _noKonfirmasiSuratJalan = _noKonfirmasiSuratJalanPrefix & (CInt(Right(ctlSj.Row.NoKonfirmasiSuratJalan, 3)) + 1).ToString.PadLeft(3, "0"c)
            Else
                ' This is the first confirmation for this agent today.
                _noKonfirmasiSuratJalan = _noKonfirmasiSuratJalanPrefix & "001"
            End If

            ' One timestamp is shared by the confirmation row, the package modification time and
            ' every tracking row, so they all carry the same instant.
            Dim _now As DateTime = DateTime.Now
            ' If the confirmation insert fails, the method returns before any package or the surat
            ' jalan is modified.
            If ctlSj.Insert(_noKonfirmasiSuratJalan, _now, p_.NoSuratJalan, p_.JumlahSTT, p_.Catatan, _kodeAgen, p_.UserId, _now, Nothing, Nothing).Result = RESULTTYPE.FAILED Then
                _result.Result = CommonCode._Failed
                _result.Message = "Gagal menyimpan Konfirmasi Surat Jalan. Periksa kembali data"
                _result.NoKonfirmasiSuratJalan = String.Empty
                Return _result
            Else
                ' The commission percent defaults to zero when the agent row is missing or
                ' PersenPenerimaanPaket is null, so packages are still updated, with zero
                ' commission.
                Dim _persenKomisiPenerimaanPakt As Decimal = 0D
                Dim _agentController As New Administration_Agent(Common.ConnectionString)
                If _agentController.GetDataByKey(_kodeAgen).IsHasResult AndAlso Not _agentController.Row.PersenPenerimaanPaketIsNull Then
                    _persenKomisiPenerimaanPakt = _agentController.Row.PersenPenerimaanPaket.Value
                End If
                Dim ctlPaket As New Process_PengirimanPaket(Common.ConnectionString)
                ' ctlPaket only supplies the rows being looped over, while ctlPaketUpd carries the
                ' BeginUpdate/Update calls for each row.
                Dim ctlPaketUpd As New Process_PengirimanPaket(Common.ConnectionString)
                Dim ctlTracking As New Process_Tracking(Common.ConnectionString)
                ' The remark carries the confirmation number, so each package's tracking history
                ' points back to this confirmation.
                Dim _trackingRemark As String = String.Format("No Konfirmasi Agen : {0}", _noKonfirmasiSuratJalan)

                If ctlPaket.GetDataFilter(String.Format("NoSuratJalan = '{0}'", Replace(p_.NoSuratJalan, "'", "''"))).IsHasResult Then
                    For Each row As Process_PengirimanPaketRow In ctlPaket.Rows
                        ' Commission is percent / 100 × TotalBiayaTanpaAsuransi. For example, 2.5%
                        ' of 40000 gives 1000. The product is nullable, and .Value needs the total
                        ' to be present.
                        Dim _nilaiKomisiPenerimaan As Decimal = ((_persenKomisiPenerimaanPakt / 100) * row.TotalBiayaTanpaAsuransi).Value
                        ctlPaketUpd.BeginUpdate(row.NoPengiriman)
                        ctlPaketUpd.UpdateRow.KodeStatus = CommonCode._Status_04
                        ctlPaketUpd.UpdateRow.NoKonfirmasiSuratJalan = _noKonfirmasiSuratJalan
                        ctlPaketUpd.UpdateRow.PersenKomisiPenerimaan = _persenKomisiPenerimaanPakt
                        ctlPaketUpd.UpdateRow.NilaiKomisiPenerimaan = _nilaiKomisiPenerimaan
                        ctlPaketUpd.UpdateRow.MB = p_.UserId
                        ctlPaketUpd.UpdateRow.MO = _now
                        ' A tracking row is written only for packages whose update succeeded. A
                        ' failed update is passed over, the loop continues, and the method still
                        ' reports success.
                        If ctlPaketUpd.Update.Result = RESULTTYPE.SUCCESS Then
                            ctlTracking.Insert(row.NoPengiriman, CommonCode._Status_04, p_.Lintang, p_.Bujur, _trackingRemark, p_.UserId, _now, Nothing, Nothing)
                        End If
                    Next
                End If

                ' The surat jalan is flagged as confirmed whether or not any packages were found
                ' or updated, and the result of this Update is not checked.
                Dim _submitKonfirmasiRunsheet As New Process_SuratJalan(Common.ConnectionString)
                _submitKonfirmasiRunsheet.BeginUpdate(p_.NoSuratJalan)
                _submitKonfirmasiRunsheet.UpdateRow.StatusKonfirmasi = CommonCode._Yes
                _submitKonfirmasiRunsheet.Update()

                _result.Result = CommonCode._Success
                _result.Message = String.Empty
                _result.NoKonfirmasiSuratJalan = _noKonfirmasiSuratJalan
                Return _result
            End If
        Else
            Return _result
        End If
    End Function

    ''' <summary>
    ''' Lists packages for the caller's agent whose status is CommonCode._Status_05 with a status
    ''' date from today onward, newest first. The agent is taken from the authenticated user's
    ''' EmployeeCode.
    ''' </summary>
    Public Function DaftarPengambilanPaket(KodeAgen As String, UserId As String, Authentication As String, Code As String) As List(Of DaftarPengambilanPaket) Implements I_BRIVETROService.DaftarPengambilanPaket
        Dim _result As New List(Of DaftarPengambilanPaket)
        Dim _userController As New Security_WebUser(Common.ConnectionString)
        If Code = CommonCode._ApiKey AndAlso _
            _userController.GetDataByKey(UserId).IsHasResult AndAlso _
            Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = _userController.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso _
            _userController.Row.Suspended = CommonCode._No AndAlso _userController.Row.Active = CommonCode._Yes Then

            Dim _listOfData As New List(Of DaftarPengambilanPaket)
            Dim ctlPaket As New ViewTrackingPengirimanPaket(Common.ConnectionString)
            ' Convert style 112 renders TglStatus as yyyyMMdd text. Comparing that text with >=
            ' against today's yyyyMMdd string keeps statuses from the start of today onward.
            If ctlPaket.GetDataFilter(String.Format("KodeAgenPenerima = '{0}' and convert(varchar(20), TglStatus, 112) >= '{1}' and KodeStatus = '{2}' order by TglStatus desc", _
                                                    Replace(_userController.Row.EmployeeCode, "'", "''"), DateTime.Now.ToString("yyyyMMdd"), CommonCode._Status_05)).IsHasResult Then
                For Each row As ViewTrackingPengirimanPaketRow In ctlPaket.Rows
                    Dim _data As New DaftarPengambilanPaket
                    _data.NoPengiriman = row.NoPengiriman
                    _data.TglPengiriman = String.Empty
                    ' A null TglPengiriman is returned as an empty string rather than being
                    ' formatted.
                    If Not row.TglPengirimanIsNull Then
                        _data.TglPengiriman = row.TglPengiriman.Value.ToString("dd-MMM-yyyy HH:mm")
                    End If
                    _data.TipeCustomer = row.TipeCustomer
                    _data.KodeCustomer = row.KodeCustomer
                    _data.NamaCustomer = row.NamaCustomer
                    _data.TelpCustomer = row.TelpCustomer
                    _data.PIC = row.PIC
                    _data.NamaPenerima = row.NamaPenerima
                    _data.AlamatPenerima = row.AlamatPenerima
                    _data.TelpPenerima = row.TelpPenerima
                    ' Retail customers report Qty; every other TipeCustomer reports KoliAkhir.
                    If row.TipeCustomer = "Retail" Then
                        _data.QtyOrKoli = row.Qty
                    Else
                        _data.QtyOrKoli = row.KoliAkhir
                    End If
                    _data.Produk = row.NamaProduk
                    _data.PaketKonten = row.PaketKonten
                    _data.TglPengambilanPaket = String.Empty
                    If Not row.TglStatusIsNull Then
                        _data.TglPengambilanPaket = row.TglStatus.Value.ToString("dd-MMM-yyyy HH:mm")
                    End If
                    ' The pickup note comes from the tracking remark. InputPengambilanPaket builds
                    ' that remark from the recipient name and Catatan.
                    _data.CatatanPengambilanPaket = row.CatatanTracking
                    _listOfData.Add(_data)
                Next
            End If
            _result = _listOfData
            Return _result
        Else
            ' A rejected request returns an empty list, which the client cannot tell apart from
            ' having no packages today.
            Return _result
        End If
    End Function

    ''' <summary>
    ''' Looks up one package for pickup and returns its details only if the caller's agent can hand
    ''' it over now. Otherwise DetailPaket is an empty PaketDetail and Message explains why.
    ''' </summary>
    Public Function PaketInformation(NoPengiriman As String, UserId As String, Authentication As String, Code As String) As PaketInformation Implements I_BRIVETROService.PaketInformation
        Dim _result As New PaketInformation
        _result.Result = CommonCode._Failed
        Dim _userController As New Security_WebUser(Common.ConnectionString)
        If Code = CommonCode._ApiKey AndAlso _
            _userController.GetDataByKey(UserId).IsHasResult AndAlso _
            Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = _userController.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso _
            _userController.Row.Suspended = CommonCode._No AndAlso _userController.Row.Active = CommonCode._Yes Then
            Dim _kodeAgen As String = _userController.Row.EmployeeCode
            Dim _dataDetailPaket As New PaketDetail

            Dim ctlPaket As New ViewTrackingPengirimanPaket(Common.ConnectionString)
            ' The checks run in order, and the first one that fails decides the message. The
            ' package must exist, its surat jalan must be confirmed, it must be addressed to the
            ' caller's agent, and it must not already be picked up. Only the first matching row is
            ' examined.
            If Not ctlPaket.GetDataFilterTopN(String.Format("NoPengiriman = '{0}'", Replace(NoPengiriman, "'", "''")), 1).IsHasResult Then
                _result.Result = CommonCode._Failed
                _result.Message = "No Pengiriman / STT tidak ditemukan. Silahkan periksa kembali"
                _result.DetailPaket = _dataDetailPaket
                Return _result
            ElseIf ctlPaket.Row.NoKonfirmasiSuratJalan = String.Empty Then
                _result.Result = CommonCode._Failed
                _result.Message = String.Format("Surat Jalan untuk Pengiriman {0} belum dikonfirmasi terima", NoPengiriman)
                _result.DetailPaket = _dataDetailPaket
                Return _result
            ElseIf ctlPaket.Row.KodeAgenPenerima <> _kodeAgen Then
                _result.Result = CommonCode._Failed
                _result.Message = String.Format("No Pengiriman {0} bukan tujuan ke Agen Anda. Silahkan periksa kembali", NoPengiriman)
                _result.DetailPaket = _dataDetailPaket
                Return _result
            ElseIf ctlPaket.Row.KodeStatus = CommonCode._Status_05 Then
                _result.Result = CommonCode._Failed
                _result.Message = "Paket sudah diambil dan bersatus sudah diterima"
                _result.DetailPaket = _dataDetailPaket
                Return _result
            Else
                _result.Result = CommonCode._Success
                _result.Message = String.Empty

                _dataDetailPaket.NoPengiriman = ctlPaket.Row.NoPengiriman
                _dataDetailPaket.TglPengiriman = String.Empty
                If Not ctlPaket.Row.TglPengirimanIsNull Then
                    _dataDetailPaket.TglPengiriman = ctlPaket.Row.TglPengiriman.Value.ToString("dd-MMM-yyyy HH:mm")
                End If
                _dataDetailPaket.TipeCustomer = ctlPaket.Row.TipeCustomer
                _dataDetailPaket.KodeCustomer = ctlPaket.Row.KodeCustomer
                _dataDetailPaket.NamaCustomer = ctlPaket.Row.NamaCustomer
                _dataDetailPaket.AlamatCustomer = ctlPaket.Row.AlamatCustomer
                _dataDetailPaket.TelpCustomer = ctlPaket.Row.TelpCustomer
                _dataDetailPaket.NamaPenerima = ctlPaket.Row.NamaPenerima
                _dataDetailPaket.AlamatPenerima = ctlPaket.Row.AlamatPenerima
                _dataDetailPaket.TelpPenerima = ctlPaket.Row.TelpPenerima
                _dataDetailPaket.PIC = ctlPaket.Row.PIC
                _dataDetailPaket.KodePickup = ctlPaket.Row.KodePickup
                _dataDetailPaket.PickupPoint = ctlPaket.Row.PickupPoint
                _dataDetailPaket.KodeDestinasi = ctlPaket.Row.KodeDestinasi
                _dataDetailPaket.DestinationPoint = ctlPaket.Row.DestinationPoint
                ' The same Retail/KoliAkhir rule as in DaftarPengambilanPaket decides QtyOrKoli.
                If ctlPaket.Row.TipeCustomer = "Retail" Then
                    _dataDetailPaket.QtyOrKoli = ctlPaket.Row.Qty
                Else
                    _dataDetailPaket.QtyOrKoli = ctlPaket.Row.KoliAkhir
                End If
                _dataDetailPaket.Produk = ctlPaket.Row.NamaProduk
                _dataDetailPaket.PaketKonten = ctlPaket.Row.PaketKonten

                _result.DetailPaket = _dataDetailPaket
                Return _result
            End If
        Else
            Return _result
        End If
    End Function

    ''' <summary>
    ''' Returns the configured SignaturePenerimaanPaketUrl value, used as the prefix of the
    ''' signature save path. When the key is absent it returns CommonCode._StringKosong, and the
    ''' save path is then just the file name.
    ''' </summary>
    Private Function GetSignaturePenerimaanPaketImageUrl() As String
        Dim _result As String = CommonCode._StringKosong
        Dim _configController As New Security_AppConfig(Common.ConnectionString)
        If _configController.GetDataByKey("SignaturePenerimaanPaketUrl").IsHasResult Then
            _result = _configController.Row.ConfigValue
        End If
        Return _result
    End Function

    ''' <summary>
    ''' Same as the signature lookup but reads FotoPenerimaanPaketUrl, so photos can be stored in a
    ''' different location from signatures.
    ''' </summary>
    Private Function GetFotoPenerimaanPaketImageUrl() As String
        Dim _result As String = CommonCode._StringKosong
        Dim _configController As New Security_AppConfig(Common.ConnectionString)
        If _configController.GetDataByKey("FotoPenerimaanPaketUrl").IsHasResult Then
            _result = _configController.Row.ConfigValue
        End If
        Return _result
    End Function

    ''' <summary>
    ''' True only for a non-null, non-empty name containing none of GetInvalidFileNameChars, which
    ''' include the directory separator. A NoPengiriman containing a separator therefore produces no
    ''' file at all.
    ''' </summary>
    Private Function IsPlainFileName(fileName As String) As Boolean
        Return Not String.IsNullOrEmpty(fileName) AndAlso _
            fileName.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) < 0
    End Function

    ''' <summary>
    ''' Reads the FotoClaimBonUrl config value the same way, returning CommonCode._StringKosong when
    ''' the key is missing.
    ''' </summary>
    Private Function GetFotoClaimBonImageUrl() As String
        Dim _result As String = CommonCode._StringKosong
        Dim _configController As New Security_AppConfig(Common.ConnectionString)
        If _configController.GetDataByKey("FotoClaimBonUrl").IsHasResult Then
            _result = _configController.Row.ConfigValue
        End If
        Return _result
    End Function

    ''' <summary>
    ''' Records that a package was handed to its recipient. Duplicates and packages for other agents
    ''' are refused. Then a CommonCode._Status_05 tracking row is written, the package status is
    ''' set, and optional signature and photo images are saved as JPEG files named after
    ''' NoPengiriman.
    ''' </summary>
    Public Function InputPengambilanPaket(p_ As InputPengambilanPaket) As InputPengambilanPaket_Execution Implements I_BRIVETROService.InputPengambilanPaket
        Dim _result As New InputPengambilanPaket_Execution
        _result.Result = CommonCode._Failed
        Dim _userController As New Security_WebUser(Common.ConnectionString)
        If p_.Code = CommonCode._ApiKey AndAlso _
            _userController.GetDataByKey(p_.UserId).IsHasResult AndAlso _
            p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = _userController.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso _
            _userController.Row.Suspended = CommonCode._No AndAlso _userController.Row.Active = CommonCode._Yes Then

            Dim ctlTracking As New Process_Tracking(Common.ConnectionString)
            ' Any earlier Status_05 tracking row means the package was already picked up. The
            ' message shows that row's CO timestamp, which must be set for .Value to succeed.
            If ctlTracking.GetDataFilterTopN(String.Format("NoPengiriman = '{0}' and KodeStatus = '{1}'", _
                                                            Replace(p_.NoPengiriman, "'", "''"), CommonCode._Status_05), 1).IsHasResult Then
                _result.Result = CommonCode._Failed
                _result.Message = String.Format("Paket sudah diterima sebelumnya pada ({0})", _
                                                ctlTracking.Row.CO.Value.ToString("dd-MMM-yyyy HH:mm"))
                Return _result
            End If

            Dim ctlCekPaket As New ViewTrackingPengirimanPaket(Common.ConnectionString)
            ' The package must be addressed to the caller's agent. Unlike PaketInformation, this
            ' does not check whether the surat jalan was confirmed or read the current status.
            If Not ctlCekPaket.GetDataFilterTopN(String.Format("NoPengiriman = '{0}' and KodeAgenPenerima = '{1}'", _
                                                            Replace(p_.NoPengiriman, "'", "''"), Replace(_userController.Row.EmployeeCode, "'", "''")), 1).IsHasResult Then
                _result.Result = CommonCode._Failed
                _result.Message = String.Format("No Pengiriman {0} bukan tujuan ke Agen Anda. Silahkan periksa kembali", p_.NoPengiriman)
                Return _result
            End If

            Dim _trackingRemark As String = String.Empty
            ' The remark becomes "Paket diterima oleh <nama>" when a recipient name is given,
            ' otherwise "Paket telah diterima". A non-empty Catatan is appended after " | ".
            If p_.NamaPenerima <> String.Empty Then
                _trackingRemark = String.Format("Paket diterima oleh {0}", p_.NamaPenerima)
            Else
                _trackingRemark = "Paket telah diterima"
            End If
            If p_.Catatan <> String.Empty Then
                _trackingRemark = String.Format("{0} | {1}", _trackingRemark, p_.Catatan)
            End If

            ' The tracking row is written first; if that fails, nothing else changes. The package
            ' status update that follows is not checked.
            If ctlTracking.Insert(p_.NoPengiriman, CommonCode._Status_05, p_.Lintang, p_.Bujur, _trackingRemark, p_.UserId, DateTime.Now, Nothing, Nothing).Result = RESULTTYPE.FAILED Then
                _result.Result = CommonCode._Failed
                _result.Message = "Proses update penerimaan paket gagal. Periksa kembali data yang di-input"
                Return _result
            Else
                Dim ctlPaket As New Process_PengirimanPaket(Common.ConnectionString)
                ctlPaket.BeginUpdate(p_.NoPengiriman)
                ctlPaket.UpdateRow.KodeStatus = CommonCode._Status_05
                ctlPaket.UpdateRow.MB = p_.UserId
                ctlPaket.UpdateRow.MO = DateTime.Now
                ctlPaket.Update()

                ' Image saving is best effort. A decode or save error only sets Message, so the
                ' pickup stays recorded, but Result is left at failed by the check at the end.
                If p_.SignatureBase64String <> String.Empty AndAlso p_.SignatureBase64String <> Nothing Then
                    Try
                        ' The file is named after NoPengiriman, so a repeated pickup attempt
                        ' overwrites the earlier image. Signature and photo use the same name but
                        ' different configured locations.
                        Dim _fileName As String = String.Format("{0}.jpg", p_.NoPengiriman)
                        If IsPlainFileName(_fileName) Then
                            Dim _fullUrl As String = String.Format("{0}{1}", GetSignaturePenerimaanPaketImageUrl(), _fileName)
                            Dim _byte As Byte() = Nothing
                            ' Invalid base64 makes FromBase64String throw; the Catch below handles
                            ' it.
                            _byte = Convert.FromBase64String(p_.SignatureBase64String)
                            Using _mstream As New System.IO.MemoryStream(_byte, 0, _byte.Length)
                                _mstream.Write(_byte, 0, _byte.Length)
                                ' Bitmap decodes whatever image format the bytes hold, and Save
                                ' re-encodes it as JPEG at the path. Using disposes both the
                                ' bitmap and the stream even when Save throws.
                                Using _bitmap As Bitmap = New Bitmap(_mstream)
                                    _bitmap.Save(_fullUrl, System.Drawing.Imaging.ImageFormat.Jpeg)
                                End Using
                            End Using
                        End If
                    Catch ex As Exception
                        ' A non-empty Message here keeps Result at CommonCode._Failed even though
                        ' the package is already marked as received.
                        _result.Message = "Paket diterima, namun tanda tangan gagal disimpan"

                    End Try
                End If

                ' The photo follows the same steps as the signature. If both fail, the photo
                ' message replaces the signature message.
                If p_.FotoBase64String <> String.Empty AndAlso p_.FotoBase64String <> Nothing Then
                    Try
                        Dim _fileName As String = String.Format("{0}.jpg", p_.NoPengiriman)
                        If IsPlainFileName(_fileName) Then
                            Dim _fullUrl As String = String.Format("{0}{1}", GetFotoPenerimaanPaketImageUrl(), _fileName)
                            Dim _byte As Byte() = Nothing
                            _byte = Convert.FromBase64String(p_.FotoBase64String)
                            Using _mstream As New System.IO.MemoryStream(_byte, 0, _byte.Length)
                                _mstream.Write(_byte, 0, _byte.Length)
                                Using _bitmap As Bitmap = New Bitmap(_mstream)
                                    _bitmap.Save(_fullUrl, System.Drawing.Imaging.ImageFormat.Jpeg)
                                End Using
                            End Using
                        End If
                    Catch ex As Exception
                        _result.Message = "Paket diterima, namun foto gagal disimpan"

                    End Try
                End If

                ' Success is reported only when neither image step wrote a message.
                If String.IsNullOrEmpty(_result.Message) Then
                    _result.Result = CommonCode._Success
                    _result.Message = String.Empty
                End If
                Return _result
            End If
        Else
            Return _result
        End If
    End Function

    ''' <summary>
    ''' Searches packages sent or received by the caller's agent. Each non-empty criterion narrows
    ''' the match through LIKE '%value%'; an empty one becomes LIKE '%%' and matches everything. If
    ''' all six criteria are empty, an empty list is returned without querying.
    ''' </summary>
    Public Function TrackingFilter(p_ As TrackingFilter) As List(Of TrackingFilter_Execution) Implements I_BRIVETROService.TrackingFilter
        Dim _result As New List(Of TrackingFilter_Execution)
        Dim _userController As New Security_WebUser(Common.ConnectionString)
        If p_.Code = CommonCode._ApiKey AndAlso _
            _userController.GetDataByKey(p_.UserId).IsHasResult AndAlso _
            p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = _userController.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso _
            _userController.Row.Suspended = CommonCode._No AndAlso _userController.Row.Active = CommonCode._Yes Then
            Dim _kodeAgen As String = _userController.Row.EmployeeCode

            If p_.NoPengiriman = String.Empty And p_.TglPengiriman = String.Empty And _
                p_.NamaPengirim = String.Empty And p_.TelpPengirim = String.Empty And _
                p_.NamaPenerima = String.Empty And p_.TelpPenerima = String.Empty Then
                ' Belum ada input
                Return _result
            Else
                ' Atur filter
                p_.NamaPengirim = Replace(p_.NamaPengirim, "'", "''")
                p_.NamaPenerima = Replace(p_.NamaPenerima, "'", "''")

                ' TglPengiriman is compared as style 126 text (yyyy-mm-ddThh:mi:ss.mmm), so a
                ' partial value such as a year-month in yyyy-MM form matches. The sender name and
                ' phone are matched against NamaCustomer and TelpCustomer. The agent code fills
                ' {6} in both the sender-agent and receiving-agent tests.
                Dim _filter As String = String.Format("NoPengiriman like '%{0}%' and convert(varchar(30), TglPengiriman, 126) like '%{1}%' and NamaCustomer like '%{2}%' and TelpCustomer like '%{3}%' and NamaPenerima like '%{4}%' and TelpPenerima like '%{5}%' and (KodeAgen = '{6}' or KodeAgenPenerima = '{6}') order by TglPengiriman",
                                                      Replace(p_.NoPengiriman, "'", "''"), Replace(p_.TglPengiriman, "'", "''"), p_.NamaPengirim, Replace(p_.TelpPengirim, "'", "''"), p_.NamaPenerima, Replace(p_.TelpPenerima, "'", "''"), _kodeAgen)

                Dim ctlPaket As New ViewTrackingPengirimanPaket(Common.ConnectionString)
                If ctlPaket.GetDataFilter(_filter).IsHasResult Then
                    For Each row As ViewTrackingPengirimanPaketRow In ctlPaket.Rows
                        Dim _data As New TrackingFilter_Execution
                        _data.NoPengiriman = row.NoPengiriman
                        _data.TglPengiriman = row.TglPengiriman.Value.ToString("dd-MMM-yyyy HH:mm")
                        _data.TipeCustomer = row.TipeCustomer
                        _data.NamaCustomer = row.NamaCustomer
                        _data.TelpCustomer = row.TelpCustomer
                        _data.NamaPenerima = row.NamaPenerima
                        _data.TelpPenerima = row.TelpPenerima
                        ' Origin and destination are joined as "pickup - destination", and each
                        ' agent is shown as "Name [Code]".
                        _data.AsalTujuan = String.Format("{0} - {1}", row.PickupPoint, row.DestinationPoint)
                        _data.PaketKonten = row.PaketKonten
                        _data.AgenPengirim = String.Format("{0} [{1}]", row.NamaAgen, row.KodeAgen)
                        _data.AgenPenerima = String.Format("{0} [{1}]", row.NamaAgenPenerima, row.KodeAgenPenerima)
                        _result.Add(_data)
                    Next
                End If

                Return _result
            End If
        Else
            Return _result
        End If
    End Function
End Class
