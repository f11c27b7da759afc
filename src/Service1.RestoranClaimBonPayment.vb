Imports System
Imports System.Collections.Generic
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports System.Net.Mail
Imports System.ServiceModel.Web
Imports System.Web

Partial Public Class Service1
    Implements I_BRIVETROService

#Region "Public Function DRIVER APP"

#Region "REV.20220609"
    ''' <summary>
    ''' Lists the buses due at the caller's restaurant today. The caller's EmployeeCode is used as
    ''' the restaurant code (KodeRestoran). One BusDetailRestoran is built for each matching trip. A
    ''' failed check at any level returns the empty list.
    ''' </summary>
    Public Function ListBusRestoran(UserId As String, Authentication As String, Code As String) As List(Of BusDetailRestoran) Implements I_BRIVETROService.ListBusRestoran
        Dim ListBus As New List(Of BusDetailRestoran)

        Dim SecurityUser As New Security_WebUser(Common.ConnectionString)
        Dim TripData As New ViewTrip(Common.ConnectionString)

        Dim EmployeeData As New Administration_Employee(Common.ConnectionString)

        Dim RuteDestinasi As New Process_RuteDestination(Common.ConnectionString)

        Dim ConnSQL As New SqlRunnerEngine(Common.ConnectionString)

        If Code = CommonCode._ApiKey Then
            ' Before comparing, both the given Authentication and the stored password have
            ' CommonCode._Tambah and CommonCode._Spasi removed. Only a known, unsuspended, active
            ' user gets past this point.
            If SecurityUser.GetDataByKey(UserId).IsHasResult AndAlso Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = SecurityUser.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) Then
                If SecurityUser.Row.Suspended = CommonCode._No And SecurityUser.Row.Active = CommonCode._Yes Then
                    ' Trips are kept when they depart today or later, or arrive after now. They
                    ' must also arrive before the start of the day three days ahead, and have at
                    ' least one restaurant time set. The time can be either WaktuTibaRestoran or
                    ' WaktuSampaiRestoranCirebon.
                    If TripData.GetDataFilter(String.Format(" (WaktuKeberangkatan >= CAST(CAST(GETDATE() AS DATE) AS DATETIME) or WaktuSampai >= GETDATE()) And WaktuSampai <= DATEADD(DD, 3, CAST(GETDATE() as date)) and KodeRestoran = '{0}' and ((WaktuTibaRestoran is not null) or (WaktuSampaiRestoranCirebon is not null))", SecurityUser.Row.EmployeeCode)).IsHasResult Then
                        For Each row As ViewTripRow In TripData.Rows
                            Dim Bus As New BusDetailRestoran
                            Bus.KodePerjalanan = row.KodePerjalanan
                            Bus.NoPlat = IIf(row.NoPlatKendaraanIsNull = True, "-", row.NoPlatKendaraan)
                            Bus.Rute = row.ServiceRoute
                            ' EmployeeData is reused for the kenek lookup just below, which
                            ' replaces its Row. The driver's name must therefore be copied out
                            ' before that second lookup.
                            If EmployeeData.GetDataByKey(row.KodeDriver).Result = RESULTTYPE.SUCCESS Then
                                Bus.NamaDriver = EmployeeData.Row.Nama
                            Else
                                Bus.NamaDriver = "-"
                            End If

                            If EmployeeData.GetDataByKey(row.KodeKenek).Result = RESULTTYPE.SUCCESS Then
                                Bus.NamaKenek = EmployeeData.Row.Nama
                            Else
                                Bus.NamaKenek = "-"
                            End If

                            Bus.WaktuKeberangkatan = row.WaktuKeberangkatan.Value.ToString("dd MMMM yyyy HH:mm")
                            Bus.WaktuSampai = row.WaktuSampai.Value.ToString("dd MMMM yyyy HH:mm")

                            ' For these five origin regions, destination DP0001 joins a date with
                            ' the schedule's WaktuSampaiRestoranCirebon text. The date is the
                            ' departure date, or the day after when NextDay is "Yes". Example:
                            ' departure 10 June 2022 20:00, NextDay "Yes" and a Cirebon time of
                            ' "02:30" give "11 June 2022 02:30". The month name follows the
                            ' server's culture.
                            If (row.OriginRegion = "JAKARTA" Or row.OriginRegion = "BOGOR" Or row.OriginRegion = "DEPOK" Or row.OriginRegion = "TANGERANG" Or row.OriginRegion = "BEKASI") Then
                                If (row.KodeDestinasi = "DP0001") Then
                                    If (row.NextDay = "Yes") Then
                                        Bus.WaktuTibaRestoran += row.WaktuKeberangkatan.Value.AddDays(1).ToString("dd MMMM yyyy")
                                    Else
                                        Bus.WaktuTibaRestoran += row.WaktuKeberangkatan.Value.ToString("dd MMMM yyyy")
                                    End If
                                    Bus.WaktuTibaRestoran += " " & row.WaktuSampaiRestoranCirebon
                                Else
                                    Bus.WaktuTibaRestoran = row.WaktuTibaRestoran.Value.ToString("dd MMMM yyyy HH:mm")
                                End If
                            ElseIf (row.Origin = "MER" And row.Destination = "PNRG" Or row.Origin = "MER" And row.Destination = "BJN") Then

                                ' The route's destinations are sorted by KodeDestinasi. The
                                ' NextDay flag comes from RuteDestinasi.Row after this filter, not
                                ' from the trip row.
                                If (RuteDestinasi.GetDataFilter(String.Format("KodeJadwalRute = '{0}' ORDER BY KodeDestinasi ASC", row.KodeJadwalRute)).IsHasResult) Then
                                    If (RuteDestinasi.Row.NextDay = "Yes") Then
                                        Bus.WaktuTibaRestoran += row.WaktuKeberangkatan.Value.AddDays(1).ToString("dd MMMM yyyy")
                                    Else
                                        Bus.WaktuTibaRestoran += row.WaktuKeberangkatan.Value.ToString("dd MMMM yyyy")
                                    End If

                                    ' The time of every DP0001 stop is appended after the date. If
                                    ' there is no DP0001 stop, the text is only the date. If there
                                    ' are several, each time is added in turn.
                                    For Each rowRd As Process_RuteDestinationRow In RuteDestinasi.Rows
                                        If rowRd.KodeDestinasi = "DP0001" Then
                                            Bus.WaktuTibaRestoran += " " & rowRd.WaktuSampai
                                        End If
                                    Next
                                End If

                            Else
                                Bus.WaktuTibaRestoran = row.WaktuTibaRestoran.Value.ToString("dd MMMM yyyy HH:mm")
                            End If

                            ' Only trips whose WaktuTibaRestoran falls on today's date are
                            ' returned. A bus whose text came only from the Cirebon time, with
                            ' WaktuTibaRestoran empty, is built but not added.
                            If (row.WaktuTibaRestoran.HasValue AndAlso row.WaktuTibaRestoran.Value.Date = DateTime.Now.Date) Then
                                ListBus.Add(Bus)
                            End If
                        Next
                    End If
                End If
            End If
        End If

        ListBusRestoran = ListBus
    End Function

    ''' <summary>
    ''' Returns the passenger count per route and agent for one trip. The figures come from the
    ''' QueryManifestPerjalananRestoran resource, with the trip code inserted after doubling its
    ''' single quotes.
    ''' </summary>
    Public Function ManifestPerjalananRestoran(UserId As String, Authentication As String, Code As String, KodePerjalanan As String) As ManifestPerjalananDriver Implements I_BRIVETROService.ManifestPerjalananRestoran
        Dim Manifest As New ManifestPerjalananDriver
        ' The detail list is created up front. Callers therefore get an empty list, not Nothing,
        ' when access fails or the query finds no rows.
        Manifest.ManifestDetail = New List(Of ManifestPerjalananDriverDetail)
        Dim SecurityUser As New Security_WebUser(Common.ConnectionString)
        Dim ConnSQL As New SqlRunnerEngine(Common.ConnectionString)
        If Code = CommonCode._ApiKey Then
            If SecurityUser.GetDataByKey(UserId).IsHasResult AndAlso Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = SecurityUser.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) Then
                If SecurityUser.Row.Suspended = CommonCode._No And SecurityUser.Row.Active = CommonCode._Yes Then
                    ' A Nothing trip code becomes an empty string before quotes are doubled. For
                    ' example, O'Neil becomes O''Neil inside the SQL literal.
                    ConnSQL.SelectScript(String.Format(My.Resources.QueryManifestPerjalananRestoran, If(KodePerjalanan, "").Replace("'", "''")))
                    If ConnSQL.RunnerDataSet.Tables(0).Rows.Count > 0 Then
                        For i = 0 To ConnSQL.RunnerDataSet.Tables(0).Rows.Count - 1
                            Dim ManifestDetail As New ManifestPerjalananDriverDetail
                            ManifestDetail.Route = ConnSQL.RunnerDataSet.Tables(0).Rows(i)("Route")
                            ManifestDetail.NamaAgen = ConnSQL.RunnerDataSet.Tables(0).Rows(i)("NamaAgen")
                            ManifestDetail.Jumlah = ConnSQL.RunnerDataSet.Tables(0).Rows(i)("Jumlah")
                            Manifest.ManifestDetail.Add(ManifestDetail)
                        Next
                    End If
                End If
            End If
        End If
        ManifestPerjalananRestoran = Manifest
    End Function

#End Region

#End Region

#Region "REV.20190418"

#Region "NEW"
    ''' <summary>
    ''' Only the upper bound of each seat is checked, and a seat equal to maxCapacity passes. For
    ''' example, seats {3, 41} with capacity 40 give False, and so does any list when totalEmptySeat
    ''' is 0 or less. An empty list with a positive totalEmptySeat gives True.
    ''' </summary>
    Public Function IsSeatNumberValid(seatNumberList As List(Of Integer), maxCapacity As Integer, totalEmptySeat As Integer) As Boolean Implements I_BRIVETROService.IsSeatNumberValid
        Dim ret As Boolean = True
        For Each seatNumber As Integer In seatNumberList
            If seatNumber > maxCapacity Then
                ret = False
            End If
        Next

        If (totalEmptySeat <= 0) Then
            ret = False
        End If

        Return ret
    End Function
#End Region

#End Region

#Region "REV.20200401"

#Region "Claim Bon"

    ''' <summary>
    ''' Returns every claim stored under the caller's UserId, each mapped to a ClaimBon with dates
    ''' as text.
    ''' </summary>
    Public Function ViewListClaimBon(UserId As String, Authentication As String, Code As String) As List(Of ClaimBon) Implements I_BRIVETROService.ViewListClaimBon
        Dim ListClaim As New List(Of ClaimBon)
        Dim SecurityUser As New Security_WebUser(Common.ConnectionString)
        Dim ClaimBonViewDS As New Process_ClaimBon(Common.ConnectionString)

        If Code = CommonCode._ApiKey Then
            If SecurityUser.GetDataByKey(UserId).IsHasResult AndAlso Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = SecurityUser.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) Then
                If SecurityUser.Row.Suspended = CommonCode._No And SecurityUser.Row.Active = CommonCode._Yes Then
                    ' The user id is escaped by doubling single quotes, and Nothing is treated as
                    ' an empty string.
                    ClaimBonViewDS.GetDataFilter(String.Format("UserId='{0}'", If(UserId, "").Replace("'", "''")))
                    For Each rowClaim As Process_ClaimBonRow In ClaimBonViewDS.Rows
                        Dim Claim As New ClaimBon
                        Claim.Idx = CStr(rowClaim.Idx)
                        Claim.UserId = rowClaim.UserId
                        ' The format gives text such as "2020-Apr-01 14:05:00". The month
                        ' abbreviation depends on the server's culture.
                        Claim.Tanggal = rowClaim.Tanggal.Value.ToString("yyyy-MMM-dd HH:mm:ss")
                        Claim.Latitude = rowClaim.Latitude
                        Claim.Longtitude = rowClaim.Longitude
                        Claim.Status = rowClaim.Status
                        Claim.Photo = rowClaim.Photo
                        ' An unpaid claim leaves TanggalBayar unset. A missing Nominal is sent as
                        ' 0.0 rather than left empty.
                        If Not rowClaim.TanggalBayarIsNull Then
                            Claim.TanggalBayar = rowClaim.TanggalBayar.Value.ToString("yyyy-MMM-dd HH:mm:ss")
                        End If
                        If Not rowClaim.NominalIsNull Then
                            Claim.Nominal = Convert.ToDouble(rowClaim.Nominal.Value)
                        Else
                            Claim.Nominal = 0.0
                        End If
                        Claim.Keterangan = rowClaim.Keterangan

                        ListClaim.Add(Claim)
                    Next

                End If
            End If
        End If

        ViewListClaimBon = ListClaim
    End Function

    ''' <summary>
    ''' Returns one claim by its Idx. A non-numeric Idx makes CInt throw.
    ''' </summary>
    Public Function ViewClaimBon(UserId As String, Authentication As String, Code As String, Idx As String) As ClaimBon Implements I_BRIVETROService.ViewClaimBon
        Dim Claim As New ClaimBon
        Dim SecurityUser As New Security_WebUser(Common.ConnectionString)
        Dim ClaimBonViewDS As New Process_ClaimBon(Common.ConnectionString)

        If Code = CommonCode._ApiKey Then
            If SecurityUser.GetDataByKey(UserId).IsHasResult AndAlso Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = SecurityUser.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) Then
                If SecurityUser.Row.Suspended = CommonCode._No And SecurityUser.Row.Active = CommonCode._Yes Then
                    ' The claim is filled in only when its owner matches the caller, ignoring
                    ' case. Otherwise an empty ClaimBon is returned, so a caller cannot read
                    ' another user's claim.
                    If ClaimBonViewDS.GetDataByKey(CInt(Idx)).IsHasResult AndAlso String.Equals(ClaimBonViewDS.Row.UserId, UserId, StringComparison.OrdinalIgnoreCase) Then
                        Claim.Idx = CStr(ClaimBonViewDS.Row.Idx)
                        Claim.UserId = ClaimBonViewDS.Row.UserId
                        Claim.Tanggal = ClaimBonViewDS.Row.Tanggal.Value.ToString("yyyy-MMM-dd HH:mm:ss")
                        Claim.Latitude = ClaimBonViewDS.Row.Latitude
                        Claim.Longtitude = ClaimBonViewDS.Row.Longitude
                        Claim.Status = ClaimBonViewDS.Row.Status
                        Claim.Photo = ClaimBonViewDS.Row.Photo
                        If Not ClaimBonViewDS.Row.TanggalBayarIsNull Then
                            Claim.TanggalBayar = ClaimBonViewDS.Row.TanggalBayar.Value.ToString("yyyy-MMM-dd HH:mm:ss")
                        End If
                        If Not ClaimBonViewDS.Row.NominalIsNull Then
                            Claim.Nominal = Convert.ToDouble(ClaimBonViewDS.Row.Nominal.Value)
                        Else
                            Claim.Nominal = 0.0
                        End If
                        Claim.Keterangan = ClaimBonViewDS.Row.Keterangan
                    End If
                End If
            End If
        End If

        ViewClaimBon = Claim
    End Function

    ''' <summary>
    ''' Stores a claim with status "Upload", then saves the attached photo as a JPEG named after the
    ''' new row's Idx. Failed access returns the Failed result with no Message.
    ''' </summary>
    Public Function InsertClaimBon(p_ As InputClaimBon) As InputClaimBon_Execution Implements I_BRIVETROService.InsertClaimBon
        Dim Ret As New InputClaimBon_Execution
        Ret.Result = CommonCode._Failed
        Dim SecurityUser As New Security_WebUser(Common.ConnectionString)
        Dim ProcessClaimBonDS As New Process_ClaimBon(Common.ConnectionString)


        Dim Idx As Integer = 0

        If p_.Code = CommonCode._ApiKey Then
            If SecurityUser.GetDataByKey(p_.UserId).IsHasResult AndAlso p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = SecurityUser.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) Then
                If SecurityUser.Row.Suspended = CommonCode._No And SecurityUser.Row.Active = CommonCode._Yes Then
                    ' The caller is written as both the owner and the creator. The record date is
                    ' the server's current date, and the claim date is p_.Tanggal.
                    If ProcessClaimBonDS.Insert(p_.UserId, Common.GetDateNow(), Nothing, Nothing, p_.UserId, p_.Tanggal, p_.Latitude, p_.Longitude, "Upload", Nothing, Nothing, p_.Nominal, p_.Keterangan).Result = RESULTTYPE.SUCCESS Then
                        Ret.Result = CommonCode._Success
                        Idx = ProcessClaimBonDS.Row.Idx
                    End If

                    Dim FileNamePhoto As String = Nothing
                    If p_.Photo <> Nothing And p_.Photo <> CommonCode._StringKosong Then
                        ' The file name is the new key, so Idx 125 gives "125.jpg". The name is
                        ' set only when a photo was sent.
                        FileNamePhoto = String.Format("{0}.jpg", Idx)
                    End If

                    If Ret.Result = CommonCode._Success Then
                        ' The Photo column is always updated after a successful insert. It is set
                        ' to Nothing when no photo was sent.
                        ProcessClaimBonDS.BeginUpdate(Idx)
                        ProcessClaimBonDS.UpdateRow.Photo = FileNamePhoto
                        ProcessClaimBonDS.UpdateNoSelect()
                        Ret.Message = "Input Klaim Bon Perjalanan Berhasil."
                    Else
                        Ret.Message = "Input Klaim Bon Perjalanan Gagal."
                        ' If the insert failed there is no row and no Idx, so the method stops
                        ' before any file is written.
                        Return Ret
                    End If

                    If FileNamePhoto <> Nothing Then
                        Dim ImageUrl As String = String.Format("{0}{1}", GetFotoClaimBonImageUrl(), FileNamePhoto)
                        Dim bytes As Byte() = Nothing
                        Try
                            ' The photo must be Base64. Bad Base64, bytes that are not an image,
                            ' or a failed save all land in the Catch.
                            bytes = Convert.FromBase64String(p_.Photo)
                            Using stream As IO.Stream = New IO.MemoryStream(bytes, 0, bytes.Length)
                                stream.Write(bytes, 0, bytes.Length)
                                ' The stream wraps the same byte array, so the Write leaves its
                                ' contents unchanged. Position is reset so that Bitmap reads from
                                ' the first byte.
                                stream.Position = 0
                                Using bmp As New Bitmap(stream)
                                    ' The image is re-encoded as JPEG whatever format it arrived
                                    ' in, and is saved under the path returned by
                                    ' GetFotoClaimBonImageUrl.
                                    bmp.Save(ImageUrl, System.Drawing.Imaging.ImageFormat.Jpeg)
                                End Using
                            End Using
                        Catch ex As Exception
                            ' Deleting the row that was just inserted means a claim never stays in
                            ' the table without its saved photo when the photo step fails.
                            ProcessClaimBonDS.DeleteByKey(Idx)
                            Ret.Result = CommonCode._Failed
                            Ret.Message = "Input Klaim Bon Perjalanan Gagal."
                        End Try
                    End If


                End If
            End If
        End If

        Return Ret
    End Function

#End Region

#End Region

#Region "REV.20200412"
    ''' <summary>
    ''' Returns the active menus for a trip. They are matched on the schedule's restaurant and on
    ''' the bus type of the schedule's bus.
    ''' </summary>
    Public Function MenuMakananByPerjalanan(KodePerjalanan As String, UserId As String, Authentication As String, Code As String) As List(Of MenuMakananByPerjalanan) Implements I_BRIVETROService.MenuMakananByPerjalanan
        Dim ListMenu As New List(Of MenuMakananByPerjalanan)
        Dim SecurityUser As New Security_WebUser(Common.ConnectionString)
        Dim MakananDS As New Administration_MenuMakanan(Common.ConnectionString)
        Dim JadwalDS As New View_Jadwal(Common.ConnectionString)

        Dim ConnSQL As New SqlRunnerEngine(Common.ConnectionString)

        If Code = CommonCode._ApiKey Then
            If SecurityUser.GetDataByKey(UserId).IsHasResult AndAlso Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = SecurityUser.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) Then
                If SecurityUser.Row.Suspended = CommonCode._No And SecurityUser.Row.Active = CommonCode._Yes Then
                    If JadwalDS.GetDataFilter(String.Format("KodePerjalanan = '{0}'", If(KodePerjalanan, "").Replace("'", "''"))).IsHasResult Then
                        Dim BusDS As New Administration_Bus(Common.ConnectionString)
                        ' The bus is taken from the first schedule row found for the trip.
                        If BusDS.GetDataByKey(JadwalDS.Rows(0).KodeBus).IsHasResult Then

                            ' Only menus whose Status is exactly "Yes" are listed.
                            If MakananDS.GetDataFilter(String.Format("KodeRestoran = '{0}' and KodeTipeBus='{1}'  and Status='Yes'", JadwalDS.Row.KodeRestoran, BusDS.Row.KodeTipeBus)).IsHasResult Then
                                For Each row As Administration_MenuMakananRow In MakananDS.Rows
                                    Dim m As New MenuMakananByPerjalanan
                                    m.kodeMenuId = row.KodeMenuId
                                    m.judulMenu = row.JudulMenu
                                    m.detailMenu = row.DetailMenu
                                    ListMenu.Add(m)
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        End If

        MenuMakananByPerjalanan = ListMenu
    End Function

#End Region

    ''' <summary>
    ''' Handles a payment callback. It marks the booking's BOOKED tickets as ISSUED with the payment
    ''' id and date, and marks the booking's virtual account DONE.
    ''' </summary>
    Public Function PaymentResult(ByVal p_ As PaymentRequest) As PaymentResult_Execution Implements I_BRIVETROService.PaymentResult
        Dim ret As New PaymentResult_Execution
        ret.Result = CommonCode._Failed

        Dim DataTicket As New ViewTicket(Common.ConnectionString)
        Dim TiketDS As New Process_Tiket(Common.ConnectionString)
        Dim VADS As New Process_VirtualAccount(Common.ConnectionString)
        Dim OnlineUser As New Security_OnlineUser(Common.ConnectionString)
        Dim Payment As New Administration_Payment(Common.ConnectionString)


        Dim xenditTokenKey As String = WebOperationContext.Current.IncomingRequest.Headers.Item("x-callback-token")

        ' The x-callback-token request header must equal the configured token. Otherwise nothing
        ' is read or updated and the result is Failed.
        If CommonAppConfig.GetConfig("Application_XenditCallbackToken", "") = xenditTokenKey Then

            Dim paymentNo = p_.data.id
            Dim paymentDate = Convert.ToDateTime(p_.created)
            ' The first four characters of reference_id are replaced with "BK". For example,
            ' "XXXX123" becomes booking "BK123". A reference shorter than four characters throws.
            Dim bookingId As String = "BK" & p_.data.payment_method.reference_id.Substring(4)

            If DataTicket.GetDataFilter(String.Format("BookingId='{0}'", bookingId.Replace("'", "''"))).IsHasResult Then
                Dim nameBookingBy As String = ""
                Dim fullemail As String = ""
                Dim seatNo As String = ""
                Dim strPrice As Double = 0
                ' The booker is looked up from the CB field of the first ticket. If the booker is
                ' not found, the name stays empty.
                If OnlineUser.GetDataByKey(DataTicket.Rows(0).CB).IsHasResult Then
                    Dim bookingUserId As String = OnlineUser.Row.UserId
                    nameBookingBy = OnlineUser.Row.UserFullName
                End If

                ' Prices are summed, and each seat loses its first character. For example, "A12"
                ' and "A13" at 150000 each give "12, 13" and 300000.
                For Each rowTicket As ViewTicketRow In DataTicket.Rows
                    strPrice += rowTicket.Harga
                    seatNo &= If(seatNo = "", "", ", ") & rowTicket.NomorBangku.Substring(1)
                Next

                ' Only rows still BOOKED are changed, so a repeated callback does not reissue
                ' tickets. The payment date is written in its default string form.
                If TiketDS.UpdateFilter(String.Format("BookingId='{0}' AND BookingStatus='BOOKED'", bookingId.Replace("'", "''")), String.Format("BookingStatus='ISSUED', PaymentNo='{0}', PaymentDate='{1}'", If(paymentNo, "").Replace("'", "''"), paymentDate)).Result = RESULTTYPE.SUCCESS Then
                    ' The virtual account update runs only after the ticket update succeeds, and
                    ' its result is not checked.
                    VADS.UpdateFilter(String.Format("KodeBooking='{0}'", bookingId.Replace("'", "''")), "VAStatus='DONE'")

                    ' The template's placeholders 0 to 8 take these values in order: booker name,
                    ' booking id, route, departure, arrival, seats, payment method with the
                    ' account's bank, payment date and total in rupiah.
                    Dim body As String = String.Format(CommonAppConfig.GetConfig("Email Confirmation", ""), nameBookingBy, bookingId, DataTicket.Rows(0).ServiceRoute, Convert.ToDateTime(DataTicket.Rows(0).WaktuKeberangkatan).ToString("dd MMMM yyyy HH:mm"), Convert.ToDateTime(DataTicket.Rows(0).WaktuSampai).ToString("dd MMMM yyyy HH:mm"), seatNo, "Transfer by Virtual Account " & VADS.Row.Bank, paymentDate.ToString("dd MMMM yyyy HH:mm"), "Rp. " & strPrice.ToString("N0"))
                    ret.Result = CommonCode._Success
                    ret.Message = "Payment Process is Successful"
                End If
            Else
                ' An unknown booking fails here. If the booking is found but the ticket update
                ' does not succeed, Result stays Failed and Message is left unset.
                ret.Message = "Payment Process Failed"
            End If

        Else
            ret.Message = "Payment Process Failed"
        End If

        Return ret

    End Function
End Class
