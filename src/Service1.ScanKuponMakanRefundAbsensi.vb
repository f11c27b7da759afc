Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.IO
Imports System.Drawing
Imports System.Globalization
Imports System.Xml

Partial Public Class Service1
    Implements I_BRIVETROService

    ''' <summary>
    ''' Implements the ticket service's operations for scanning a ticket's meal coupon, previewing
    ''' and confirming a ticket refund, recording a driver's attendance with a photo and location,
    ''' and storing a user's latest position. Every operation except RealTimePosition checks the
    ''' request code against the API key and loads the user by id. It then compares the supplied
    ''' authentication with the stored password after removing CommonCode._Tambah and
    ''' CommonCode._Spasi from both, and requires the account to be unsuspended and active; if any
    ''' check fails, the result is still failed. Values placed in the string-built filters go
    ''' through EscapeSqlValue, which turns Nothing into an empty string and doubles single quotes.
    ''' RefundTiketConfirmation only reads ticket, schedule and route data, while RefundTiket
    ''' confirms the matching refund record and then updates or deletes the ticket row.
    ''' </summary>
    Private Shared Function EscapeSqlValue(value As String) As String
        Return If(value, String.Empty).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Sets a ticket's meal-coupon flag. A ticket already flagged is refused; otherwise the flag,
    ''' the time and the scanning user are written, and the response reports how many tickets on the
    ''' same trip now carry the flag.
    ''' </summary>
    Public Function ScanKuponMakan(p_ As ScanTiket) As ScanKuponMakanExecution Implements I_BRIVETROService.ScanKuponMakan
        Dim re As New ScanKuponMakanExecution
        ' Result and Message both start as failed, so an authentication failure or an unknown
        ' ticket returns that pair with TotalScan left at its default.
        re.Result = CommonCode._Failed
        re.Message = CommonCode._Failed
        Dim u As New Security_WebUser(Common.ConnectionString)
        ' The AndAlso order matters: u.Row is only read after GetDataByKey has found the user.
        If p_.Code = CommonCode._ApiKey _
            AndAlso u.GetDataByKey(p_.UserId).IsHasResult _
            AndAlso p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = u.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) _
            AndAlso (u.Row.Suspended = CommonCode._No And u.Row.Active = CommonCode._Yes) _
            Then
            Dim r As New Process_Tiket(Common.ConnectionString)
            ' Only the first matching row is loaded.
            If r.GetDataFilterTopN(String.Format("KodeTiket = '{0}'", EscapeSqlValue(p_.KodeTiket)), 1).IsHasResult Then
                If r.Row.ScanKuponMakan = CommonCode._Yes Then
                    re.Result = CommonCode._Failed
                    re.Message = String.Format("Tiket : {0} sudah di-scan Kupon Makan sebelumnya", p_.KodeTiket)
                Else

                    ' The trip code is captured before r is replaced by a fresh instance, because
                    ' the count query below needs it and the new instance has no loaded row.
                    Dim kp As String = r.Row.KodePerjalanan
                    r = New Process_Tiket(Common.ConnectionString)
                    ' Success depends on the update reporting a result; if it does not, the
                    ' response stays failed and TotalScan is not filled.
                    If r.UpdateFilter(String.Format("KodeTiket = '{0}'", EscapeSqlValue(p_.KodeTiket)), String.Format("ScanKuponMakan = '{0}', TanggalScanKM = '{1}', ScanKuponMakanBy = '{2}'", CommonCode._Yes, Date.Now.ToString(CommonCode._yyyyMMddHHmmss), EscapeSqlValue(p_.UserId))).IsHasResult Then
                        re.Result = CommonCode._Success
                        re.Message = String.Format("Tiket : {0} sukses scan Kupon Makan", p_.KodeTiket)

                        Dim en As New SqlRunnerEngine(Common.ConnectionString)
                        ' The count includes the ticket just flagged, so if two other tickets on
                        ' the trip were scanned earlier, TotalScan becomes 3.
                        en.SelectScript(String.Format("select count(KodeTiket) as TotalScan from Process_Tiket where KodePerjalanan = '{0}' and ScanKuponMakan = '{1}'", EscapeSqlValue(kp), CommonCode._Yes))
                        If en.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                            re.TotalScan = en.RunnerDataSet.Tables(0).Rows(0)("TotalScan")
                        End If
                    End If
                End If
            End If
        End If
        Return re
    End Function

    ''' <summary>
    ''' Returns the details of a refundable ticket without changing any data. Unlike ScanKuponMakan,
    ''' Message is not preset, so an authentication failure returns a failed result with no message.
    ''' </summary>
    Public Function RefundTiketConfirmation(KodeTiket As String, UserId As String, Authentication As String, Code As String) As RefundTiketConfirmation Implements I_BRIVETROService.RefundTiketConfirmation
        Dim re As New RefundTiketConfirmation
        re.Result = CommonCode._Failed
        Dim u As New Security_WebUser(Common.ConnectionString)
        If Code = CommonCode._ApiKey _
                            AndAlso u.GetDataByKey(UserId).IsHasResult _
                            AndAlso Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = u.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) _
            AndAlso (u.Row.Suspended = CommonCode._No And u.Row.Active = CommonCode._Yes) _
                            Then
            Dim culture As New CultureInfo("id-ID")
            Dim r As New Process_Tiket(Common.ConnectionString)
            Dim en As New SqlRunnerEngine(Common.ConnectionString)
            If r.GetDataFilterTopN(String.Format("KodeTiket = '{0}'", EscapeSqlValue(KodeTiket)), 1).IsHasResult Then
                ' The departure scan is checked first, so a scanned ticket gets the departure
                ' message even when its Refund flag is also not set.
                If r.Row.ScanTiket = CommonCode._Yes Then
                    re.Result = CommonCode._Failed
                    re.Message = "Tiket sudah di-scan keberangkatan. Tidak bisa di-refund"
                    Return re
                ElseIf r.Row.Refund <> CommonCode._Yes Then
                    re.Result = CommonCode._Failed
                    re.Message = "Tiket belum diizinkan Refund. Silahkan lapor Admin Pusat"
                    Return re
                End If

                Dim jdw As New View_Jadwal(Common.ConnectionString)
                Dim rute As New Administration_RuteLayanan(Common.ConnectionString)
                Dim busType As String = ""
                ' If no schedule is found, the expiry check is skipped and busType stays empty, so
                ' the seat number takes the RemoveNonNumericCharacters branch.
                If jdw.GetDataFilter(String.Format("KodePerjalanan='{0}'", EscapeSqlValue(r.Row.KodePerjalanan))).IsHasResult Then
                    ' Both dates become yyyyMMdd integers, so only the calendar day counts: a
                    ' departure earlier today still passes, and any departure on a previous day is
                    ' rejected.
                    Dim dateSys As Integer = Date.Now.ToString("yyyyMMdd")
                    Dim dateKep As Integer = jdw.Row.WaktuKeberangkatan.Value.ToString("yyyyMMdd")

                    If dateSys > dateKep Then
                        re.Result = CommonCode._Failed
                        re.Message = "Jadwal Keberangkatan sudah Expired. Tidak bisa melakukan refund"
                        Return re
                    End If

                    If rute.GetDataByKey(jdw.Row.KodeRute).IsHasResult Then
                        busType = rute.Row.KodeTipeBus
                    End If
                End If

                ' The query text comes from the resources with the escaped ticket code as {0}; if
                ' it returns no rows, execution reaches the final Return with Result failed and no
                ' message.
                en.SelectScript(String.Format(My.Resources.QueryTicketInformation, EscapeSqlValue(KodeTiket)))
                If en.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                    re.Result = CommonCode._Success
                    re.KodeTiket = en.RunnerDataSet.Tables(0).Rows(0)("KodeTiket")
                    re.NamaPenumpang = en.RunnerDataSet.Tables(0).Rows(0)("NamaPenumpang")
                    re.AsalTujuan = en.RunnerDataSet.Tables(0).Rows(0)("AsalTujuan")
                    re.PickupPoint = en.RunnerDataSet.Tables(0).Rows(0)("PickupPoint")
                    ' The date is shown as "dd MMM yyyy" in the id-ID culture, followed by a space
                    ' and the JamBerangkat column.
                    re.WaktuKeberangkatan = CDate(en.RunnerDataSet.Tables(0).Rows(0)("WaktuKeberangkatan")).ToString("dd MMM yyyy", culture) & " " & en.RunnerDataSet.Tables(0).Rows(0)("JamBerangkat")
                    re.NamaTipeBus = en.RunnerDataSet.Tables(0).Rows(0)("NamaTipeBus")

                    ' Seats starting with STAND are shown as "STAND". For the two listed bus types
                    ' the first character is dropped, so "A12" becomes "12", while other types
                    ' keep only digits. IIf evaluates both arms, so Substring(1) or
                    ' RemoveNonNumericCharacters also runs when the STAND arm is chosen.
                    If busType = "EDD-36" Or busType = "EXE-20" Then
                        re.NomorBangku = IIf(en.RunnerDataSet.Tables(0).Rows(0)("NomorBangku") Like "STAND*", "STAND", en.RunnerDataSet.Tables(0).Rows(0)("NomorBangku").ToString.Substring(1))
                    Else
                        re.NomorBangku = IIf(en.RunnerDataSet.Tables(0).Rows(0)("NomorBangku") Like "STAND*", "STAND", RemoveNonNumericCharacters(en.RunnerDataSet.Tables(0).Rows(0)("NomorBangku")))
                    End If

                    re.Harga = en.RunnerDataSet.Tables(0).Rows(0)("Harga")
                    re.RefundValue = en.RunnerDataSet.Tables(0).Rows(0)("RefundValue")
                    re.Message = CommonCode._StringKosong
                    re.Catatan = en.RunnerDataSet.Tables(0).Rows(0)("Catatan")
                    re.NoPlatKendaraan = en.RunnerDataSet.Tables(0).Rows(0)("NoPlatKendaraan")
                    re.DestinationPoint = en.RunnerDataSet.Tables(0).Rows(0)("DestinationPoint")
                    re.MenuTitle = en.RunnerDataSet.Tables(0).Rows(0)("JudulMenu")

                    Return re
                End If
            Else
                re.Result = CommonCode._Failed
                re.Message = String.Format("({0}) Kode Tiket tidak ditemukan", KodeTiket)
                Return re
            End If
        End If
        Return re
    End Function

    ''' <summary>
    ''' Confirms a refund and releases the ticket. The refund record is found by matching the
    ''' ticket's trip, seat, passenger name, phone and agent code, so the ticket row must still
    ''' exist when this runs.
    ''' </summary>
    Public Function RefundTiket(p_ As RefundTiket) As RefundTiketExecution Implements I_BRIVETROService.RefundTiket
        Dim re As New RefundTiketExecution
        re.Result = CommonCode._Failed
        Dim u As New Security_WebUser(Common.ConnectionString)
        If p_.Code = CommonCode._ApiKey _
            AndAlso u.GetDataByKey(p_.UserId).IsHasResult _
            AndAlso p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = u.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) _
            AndAlso (u.Row.Suspended = CommonCode._No And u.Row.Active = CommonCode._Yes) _
            Then
            Dim p As New Process_Tiket(Common.ConnectionString)
            Dim pr As New Process_Refund(Common.ConnectionString)
            Dim jdwl As New View_Jadwal(Common.ConnectionString)
            Dim rt As New Administration_RuteLayanan(Common.ConnectionString)
            Dim gc As New Administration_City(Common.ConnectionString)
            Dim cfv As New Security_AppConfig(Common.ConnectionString)
            If p.GetDataFilterTopN(String.Format("KodeTiket = '{0}'", EscapeSqlValue(p_.KodeTiket)), 1).IsHasResult Then
                ' Ticket fields are copied to locals because p is replaced later in the method,
                ' and the external notice and response messages still need them afterwards.
                Dim kt As String = p.Row.KodeTiket
                Dim kp As String = p.Row.KodePerjalanan
                Dim nb As String = p.Row.NomorBangku
                Dim nama As String = p.Row.NamaPenumpang
                Dim nohp As String = p.Row.NoHP
                Dim kodeagen As String = p.Row.KodeAgen
                Dim idno As String = p.Row.IdentityNo
                Dim dtberangkat As String = CommonCode._StringKosong
                Dim tmberangkat As String = CommonCode._StringKosong
                Dim kotaAsal As String = CommonCode._StringKosong
                Dim kotaTiba As String = CommonCode._StringKosong

                ' Both the schedule and the route must be found. Otherwise the date, time and city
                ' names stay empty strings and are sent that way.
                If jdwl.GetDataFilter(String.Format("KodePerjalanan='{0}'", EscapeSqlValue(kp))).IsHasResult AndAlso rt.GetDataByKey(jdwl.Row.KodeRute).IsHasResult Then
                    dtberangkat = jdwl.Row.WaktuKeberangkatan.Value.ToString("yyyy-MM-dd")
                    tmberangkat = jdwl.Row.WaktuKeberangkatan.Value.ToString("HH:mm:ss")
                    ' gc is reused for both lookups, so the origin name is read before the second
                    ' lookup replaces gc.Row.
                    If gc.GetDataByKey(rt.Row.Origin).IsHasResult Then
                        kotaAsal = gc.Row.NamaKota
                    End If
                    If gc.GetDataByKey(rt.Row.Destination).IsHasResult Then
                        kotaTiba = gc.Row.NamaKota
                    End If
                End If

                ' ISNULL on the stored phone pairs with EscapeSqlValue turning a missing ticket
                ' phone into an empty string, so a NULL on both sides still matches.
                If pr.GetDataFilterTopN(String.Format("KodePerjalanan = '{0}' and NomorBangku = '{1}' and NamaPenumpang = '{2}' and ISNULL(NoHP,'') = '{3}' and KodeAgen = '{4}'", EscapeSqlValue(kp), EscapeSqlValue(nb), EscapeSqlValue(nama), EscapeSqlValue(nohp), EscapeSqlValue(kodeagen)), 1).IsHasResult Then
                    Dim kr As String = pr.Row.KodeRefund
                    ' The value is kept as a Double string and parsed again for the message. With
                    ' a comma group separator, 150000 prints as "150,000" and 150000.5 as
                    ' "150,000.5".
                    Dim vl As String = CDbl(pr.Row.RefundValue.Value).ToString()

                    ' The refund must be confirmed first. If that update does not report SUCCESS,
                    ' the ticket is left untouched and the response stays failed.
                    If pr.UpdateFilter(String.Format("KodeRefund = '{0}'", EscapeSqlValue(kr)), String.Format("Confirmed = '{0}', ConfirmedBy = '{1}', ConfirmedOn = '{2}'", CommonCode._Yes, EscapeSqlValue(p_.UserId), Date.Now.ToString(CommonCode._yyyyMMddHHmmss))).Result = RESULTTYPE.SUCCESS Then
                        ' p.Row is still the row loaded at the start, read before p is replaced on
                        ' the next line.
                        If Not p.Row.BookingIdIsNull Then
                            p = New Process_Tiket(Common.ConnectionString)
                            ' With a BookingId, the row keyed by trip and seat is rewritten, with
                            ' MB set to the agent code and MO set to now. Without one, the ticket
                            ' row is deleted by its code.
                            p.BeginUpdate(kp, nb)
                            p.UpdateRow.KodePerjalanan = kp
                            p.UpdateRow.KodeTiket = kt
                            p.UpdateRow.NomorBangku = kt
                            p.UpdateRow.MB = kodeagen
                            p.UpdateRow.MO = Date.Now
                            p.Update()
                        Else
                            p = New Process_Tiket(Common.ConnectionString)
                            p.DeleteFilter(String.Format("KodeTiket = '{0}'", EscapeSqlValue(p_.KodeTiket)))
                        End If

                        Dim toSend As Boolean = True
                        Dim listDipass As New List(Of DipassPenumpang)
                        ' The notice carries the ticket, passenger and schedule data gathered
                        ' above, with Jekel fixed to "-" and Umur to "0".
                        Dim dipassPenumpang As New DipassPenumpang
                        dipassPenumpang.Pnr = kt
                        dipassPenumpang.Nama = nama
                        dipassPenumpang.Nik = idno
                        dipassPenumpang.Jekel = "-"
                        dipassPenumpang.Phone = nohp
                        dipassPenumpang.Umur = "0"
                        dipassPenumpang.KotaAsal = kotaAsal
                        dipassPenumpang.KotaTiba = kotaTiba
                        dipassPenumpang.WaktuAsal = dtberangkat
                        dipassPenumpang.Jam = tmberangkat
                        dipassPenumpang.Kursi = nb
                        listDipass.Add(dipassPenumpang)

                        ' The notice is sent only when the "Use DIPASS Gate" config row exists
                        ' with the value "Yes". Any exception from DipassApi.PostDipassRefund is
                        ' discarded, so the refund already written stands and the response does
                        ' not depend on the call.
                        If cfv.GetDataByKey("Use DIPASS Gate").IsHasResult AndAlso cfv.Row.ConfigValue = "Yes" Then
                            Try
                                DipassApi.PostDipassRefund(dipassPenumpang.Pnr, dipassPenumpang.Nik, dipassPenumpang.Nama, dipassPenumpang.Jekel, dipassPenumpang.Phone, dipassPenumpang.WaktuAsal, dipassPenumpang.Jam, dipassPenumpang.Kursi, dipassPenumpang.KotaAsal, dipassPenumpang.KotaTiba, dipassPenumpang.Umur)
                            Catch ex As Exception
                            End Try
                        End If

                        If toSend Then
                            Dim tolist As New List(Of String)
                            ' The success response lists the refund code and the formatted refund
                            ' value.
                            tolist.Add(String.Format("Kode Refund : {0}", kr))
                            tolist.Add(String.Format("Refund Value : Rp. {0}", CDbl(vl).ToString("#,###.##")))

                            re.Result = CommonCode._Success
                            re.MessageList = tolist
                            Return re
                        Else
                            re.Result = CommonCode._Failed
                            Return re
                        End If
                    End If
                End If
            End If
        End If
        Return re
    End Function

    ''' <summary>
    ''' Records one attendance entry for the authenticated user. It saves an optional photo to disk,
    ''' resolves an optional street address from the coordinates, and inserts a row under a new
    ''' monthly sequence code that is returned in Message.
    ''' </summary>
    Public Function AbsensiDriver(p_ As AbsensiDriver) As AbsensiDriverExecution Implements I_BRIVETROService.AbsensiDriver
        Dim re As New AbsensiDriverExecution
        re.Result = CommonCode._Failed
        Dim u As New Security_WebUser(Common.ConnectionString)
        If p_.Code = CommonCode._ApiKey _
            AndAlso u.GetDataByKey(p_.UserId).IsHasResult _
            AndAlso p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = u.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) _
            AndAlso u.Row.Suspended = CommonCode._No AndAlso u.Row.Active = CommonCode._Yes _
            Then
            Dim s As New Security_AbsensiDriver(Common.ConnectionString)

            'Image
            Dim _imageBase64String As String = CommonCode._StringKosong
            ' A missing or empty image string skips the photo, and the stored file name stays
            ' empty.
            If p_.ImageBase64String <> Nothing And p_.ImageBase64String <> CommonCode._StringKosong Then
                ' The variable holds a file name built from the user id and today's date, not the
                ' Base64 data, so a second attendance on the same day writes to the same path.
                _imageBase64String = String.Format("{0}_{1}.jpg", p_.UserId, Date.Now.ToString(CommonCode._yyyyMMdd_TanpaStrip))
                Dim _imageUrl As String = String.Format("{0}{1}", GetAbsensiDriverImageUrl(), _imageBase64String)

                Dim imageBytes As Byte() = Nothing
                ' Invalid Base64 or image data is caught and ignored. The file name is still
                ' stored in the row even when no file was written.
                Try
                    imageBytes = Convert.FromBase64String(p_.ImageBase64String)
                    Using _imageStream As New System.IO.MemoryStream(imageBytes, 0, imageBytes.Length)
                        _imageStream.Write(imageBytes, 0, imageBytes.Length)
                        ' Bitmap decodes whatever format was sent, and Save writes it out again as
                        ' JPEG.
                        Using _bmpImage As Bitmap = New Bitmap(_imageStream)
                            _bmpImage.Save(_imageUrl, System.Drawing.Imaging.ImageFormat.Jpeg)
                        End Using
                    End Using
                Catch ex As Exception
                End Try
            End If

            'Koordinat
            Dim _koordinat As String = String.Format("{0}, {1}", p_.Latitude, p_.Longitude)
            Dim _reverseGeocode As String = Nothing
            ' The lookup is skipped when both coordinates are "-" or both are "0", as text.
            If _koordinat <> "-, -" And _koordinat <> "0, 0" Then
                Try
                    Dim xmlDoc As New XmlDocument()
                    xmlDoc.XmlResolver = Nothing
                    ' Only street-address results are requested. The first result's
                    ' formatted_address is used, and with no result or any failure _reverseGeocode
                    ' stays Nothing and is inserted as such.
                    Dim requestUri As String = Common.GeocodingApiUrl & "/maps/api/geocode/xml?latlng=" & _koordinat & "&location_type=ROOFTOP&result_type=street_address&key=YOUR_GOOGLE_MAPS_API_KEY"
                    xmlDoc.Load(requestUri)
                    Dim resultNode As XmlNode = xmlDoc.GetElementsByTagName("result").Item(0)
                    If resultNode IsNot Nothing Then
                        _reverseGeocode = resultNode.SelectSingleNode("formatted_address").InnerText
                    End If
                Catch ex As Exception
                End Try
            End If

            ' Codes are "KA", then yyMM, then a four-digit sequence. If this month's highest code
            ' ends in 0041, the new one ends in 0042, and the first entry of a month gets 0001.
            Dim _kode As String = String.Format("{0}{1}", "KA", Date.Now.ToString("yyMM"))
            Dim _kodeAbsensiDriver As String = CommonCode._StringKosong
            If s.GetDataFilterTopN(String.Format("KodeAbsen like '{0}%' order by KodeAbsen desc", _kode), 1).IsHasResult Then
                _kodeAbsensiDriver = _kode & (CInt(Right(s.Row.KodeAbsen, 4)) + 1).ToString.PadLeft(4, "0"c)
            Else
                _kodeAbsensiDriver = _kode & "0001"
            End If

            ' The same current timestamp format is used for both the attendance time and the
            ' creation time, and the user id fills both the user and creator columns.
            s.Insert(_kodeAbsensiDriver, p_.UserId, Date.Now.ToString(CommonCode._yyyyMMddHHmmss), _imageBase64String, p_.Latitude, p_.Longitude, _reverseGeocode,
                     p_.UserId, Date.Now.ToString(CommonCode._yyyyMMddHHmmss))

            ' The response reports success with the generated code; the outcome of Insert is not
            ' consulted.
            re.Result = CommonCode._Success
            re.Message = _kodeAbsensiDriver
            Return re
        End If
        Return re
    End Function

    ''' <summary>
    ''' Stores a user's latest position, keeping one row per user: the first row found for the user
    ''' is overwritten, or a new row is inserted. Only the API key is checked here, with no password
    ''' or account-state check.
    ''' </summary>
    Public Function RealTimePosition(p_ As RealTimePosition) As RealTimePositionExecution Implements I_BRIVETROService.RealTimePosition
        Dim re As New RealTimePositionExecution
        re.Result = CommonCode._Failed
        If p_.Code = CommonCode._ApiKey Then
            Dim rtp As New Security_RealTimePosition(Common.ConnectionString)
            ' If several rows exist for a user, only the one returned first is updated.
            If rtp.GetDataFilterTopN(String.Format("UserId = '{0}'", EscapeSqlValue(p_.UserId)), 1).IsHasResult Then
                Dim Id As Integer = rtp.Row.Id
                rtp.BeginUpdate(Id)
                ' RealTimeDateTime and CO both receive the current time in the
                ' CommonCode._yyyyMMddHHmmss format.
                rtp.UpdateRow.RealTimeDateTime = Date.Now.ToString(CommonCode._yyyyMMddHHmmss)
                rtp.UpdateRow.Latitude = p_.Latitude
                rtp.UpdateRow.Longitude = p_.Longitude
                rtp.UpdateRow.CO = Date.Now.ToString(CommonCode._yyyyMMddHHmmss)
                rtp.Update()
            Else
                rtp.Insert(p_.UserId, Date.Now.ToString(CommonCode._yyyyMMddHHmmss), p_.Latitude, p_.Longitude, Date.Now.ToString(CommonCode._yyyyMMddHHmmss))
            End If
            re.Result = CommonCode._Success
        End If
        Return re
    End Function

End Class
