Partial Public Class Service1
    Implements I_BRIVETROService

#Region "TripReservation"
    Public Function SeatSettings(p_ As SeatSettings) As SeatSettingsResult Implements I_BRIVETROService.SeatSettings
        Dim _result As New SeatSettingsResult
        Dim lo_User As New Security_WebUser(Common.ConnectionString)
        ' The request passes only when all of these hold: the API code matches, the user exists,
        ' the supplied Authentication equals the stored password once the _Tambah and _Spasi
        ' characters are stripped from both, and the user is not suspended and is active. The same
        ' check guards CheckSeatNumbers, SearchData and the ticket methods.
        If p_.Code = CommonCode._ApiKey AndAlso lo_User.GetDataByKey(p_.UserId).IsHasResult = True AndAlso p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = lo_User.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso (lo_User.Row.Suspended = CommonCode._No And lo_User.Row.Active = CommonCode._Yes) Then
            Dim lo_View_Jadwal As New View_Jadwal(Common.ConnectionString)
            Dim lo_Bus As New Administration_Bus(Common.ConnectionString)
            Dim lo_Rute As New Administration_RuteLayanan(Common.ConnectionString)
            Dim lo_Pickup As New Administration_RuteLayanan_Pickup(Common.ConnectionString)
            Dim lo_Destination As New Administration_RuteLayanan_Destination(Common.ConnectionString)
            Dim lo_Tiket As New Process_Tiket(Common.ConnectionString)
            Dim ld_List As New List(Of String)
            ' ld_FullSeat is keyed by the plain seat number as a string. Seats found occupied are
            ' removed from it, and whatever remains is the answer.
            Dim ld_FullSeat As New Dictionary(Of String, String)
            ' Each route stop is stored here with its position on a shared scale (No) and its code
            ' (PointCode), so ticket segments can be compared as number ranges.
            Dim lo_PassSeat As New List(Of Point)
            lo_View_Jadwal.AddParam("Trip", SqlDbType.VarChar, p_.KodePerjalanan)
            ' The route is reached through the schedule's KodeRute. If either the schedule or the
            ' route row is missing, AvailableNumber is never assigned and the caller gets an empty
            ' result object.
            If lo_View_Jadwal.GetDataByParam("KodePerjalanan=@Trip").IsHasResult AndAlso lo_Rute.GetDataByKey(lo_View_Jadwal.Row.KodeRute).IsHasResult Then
                Dim lc_KodeBus As String = lo_Rute.Row.KodeTipeBus
                Dim lc_ShortTrip As String = lo_Rute.Row.ShortTrip
                lo_Bus.AddParam("Tipe", SqlDbType.VarChar, lc_KodeBus)
                If lo_Bus.GetDataByParam("KodeTipeBus = @Tipe").IsHasResult Then
                    ' Seats run from 1 to the bus capacity. The Integer key and value are
                    ' converted to String for the dictionary, so a capacity of 3 gives keys "1",
                    ' "2" and "3". If the bus type row is missing, the dictionary stays empty and
                    ' no seat is reported.
                    For i As Integer = 1 To lo_Bus.Row.KapasitasPenumpang
                        ld_FullSeat.Add(i, i)
                    Next
                End If
                ' Position scale for the segment test: every pickup point shares position -1, and
                ' destination points take 0, 1, 2, … in NoUrutan order. Any boarding at a pickup
                ' is therefore treated as starting before the first destination.
                Dim lo_NoPickup As Integer = -1
                Dim lo_NoDestination As Integer = 0
                ' Short-trip routes sell a seat once per non-overlapping segment, so occupancy
                ' depends on where each ticket boards and alights. Other routes block a seat for
                ' the whole trip.
                If lc_ShortTrip = "Yes" Then
                    lo_Pickup.AddParam("Rute", SqlDbType.VarChar, lo_Rute.Row.KodeRute)
                    If lo_Pickup.GetDataByParam("KodeRute = @Rute order by NoUrutan").IsHasResult Then
                        For Each lo_Bind As Administration_RuteLayanan_PickupRow In lo_Pickup.Rows
                            lo_PassSeat.Add(New Point(lo_NoPickup, lo_Bind.KodePickup))
                        Next
                    End If
                    lo_Destination.AddParam("Rute", SqlDbType.VarChar, lo_Rute.Row.KodeRute)
                    If lo_Destination.GetDataByParam("KodeRute = @Rute order by NoUrutan").IsHasResult Then
                        For Each lo_Bind As Administration_RuteLayanan_DestinationRow In lo_Destination.Rows
                            lo_PassSeat.Add(New Point(lo_NoDestination, lo_Bind.KodeDestinasi))
                            lo_NoDestination = lo_NoDestination + 1
                        Next
                    End If
                    ' FirstOrDefault on an Integer query yields 0 for a code not on the route.
                    ' That is the same position as the first destination.
                    Dim lo_EnterPickup As Integer = (From x In lo_PassSeat Where x.PointCode = p_.KodePickup Select x.No).FirstOrDefault
                    Dim lo_ExitPickup As Integer = (From x In lo_PassSeat Where x.PointCode = p_.KodeDestinasi Select x.No).FirstOrDefault
                    Dim ld_GoSeat As New List(Of String)
                    ' lc_ShortBus is the prefix used in stored NomorBangku values. Tickets are
                    ' fetched below by prefix plus seat number, leaving out rows whose NomorBangku
                    ' equals their KodeTiket.
                    Dim lc_ShortBus As String = GetKodeBangkuBus(lc_KodeBus)
                    For i As Integer = 1 To ld_FullSeat.Count
                        lo_Tiket.AddParam("Trip", SqlDbType.VarChar, p_.KodePerjalanan)
                        lo_Tiket.AddParam("Seat", SqlDbType.VarChar, lc_ShortBus & i.ToString)
                        If lo_Tiket.GetDataByParam("KodePerjalanan = @Trip And NomorBangku like @Seat + '%' and NomorBangku <> KodeTiket").IsHasResult Then
                            For Each lo_BindTiket As Process_TiketRow In lo_Tiket.Rows
                                Dim lo_EnterPnp As Integer = (From x In lo_PassSeat Where x.PointCode = lo_BindTiket.KodePickup Select x.No).FirstOrDefault
                                Dim lo_ExitPnp As Integer = (From x In lo_PassSeat Where x.PointCode = lo_BindTiket.KodeDestinasi Select x.No).FirstOrDefault
                                ' The four overlap tests run in order, and the first true one
                                ' marks the seat taken and ends the scan of its tickets. Example
                                ' with destinations at 0, 1 and 2 and a request from a pickup (-1)
                                ' to position 1: a ticket from 0 to 2 meets the third test (0 < 1
                                ' and 2 >= 1), so the seat is taken. A ticket from 1 to 2 fails
                                ' all four tests (1 < 1 and 2 <= 1 are false), so it does not
                                ' block the seat.
                                If lo_EnterPickup = -1 And lo_EnterPickup = lo_EnterPnp Then
                                    ' For these two bus types, the stored seat code is mapped back
                                    ' to the public number through GetNoBangkuBus with False.
                                    ' Other types keep only the digits of NomorBangku. Both give
                                    ' keys in the form ld_FullSeat uses.
                                    If lc_KodeBus = "EDD-36" Or lc_KodeBus = "EXE-20" Then
                                        ld_GoSeat.Add(GetNoBangkuBus(lc_KodeBus, lo_BindTiket.NomorBangku, False))
                                    Else
                                        ld_GoSeat.Add(RemoveNonNumericCharacters(lo_BindTiket.NomorBangku))
                                    End If
                                    Exit For
                                ElseIf lo_EnterPnp <= lo_NoPickup And lo_ExitPnp > lo_EnterPickup Then
                                    If lc_KodeBus = "EDD-36" Or lc_KodeBus = "EXE-20" Then
                                        ld_GoSeat.Add(GetNoBangkuBus(lc_KodeBus, lo_BindTiket.NomorBangku, False))
                                    Else
                                        ld_GoSeat.Add(RemoveNonNumericCharacters(lo_BindTiket.NomorBangku))
                                    End If
                                    Exit For
                                ElseIf lo_EnterPnp < lo_ExitPickup And lo_ExitPnp >= lo_ExitPickup Then
                                    If lc_KodeBus = "EDD-36" Or lc_KodeBus = "EXE-20" Then
                                        ld_GoSeat.Add(GetNoBangkuBus(lc_KodeBus, lo_BindTiket.NomorBangku, False))
                                    Else
                                        ld_GoSeat.Add(RemoveNonNumericCharacters(lo_BindTiket.NomorBangku))
                                    End If
                                    Exit For
                                ElseIf lo_EnterPnp >= lo_EnterPickup And lo_ExitPnp <= lo_ExitPickup Then
                                    If lc_KodeBus = "EDD-36" Or lc_KodeBus = "EXE-20" Then
                                        ld_GoSeat.Add(GetNoBangkuBus(lc_KodeBus, lo_BindTiket.NomorBangku, False))
                                    Else
                                        ld_GoSeat.Add(RemoveNonNumericCharacters(lo_BindTiket.NomorBangku))
                                    End If
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                    ' Removal waits until every seat has been scanned. A number that is not in the
                    ' dictionary, or that appears twice in ld_GoSeat, is simply ignored by Remove.
                    For Each lc_GoSeat As String In ld_GoSeat
                        ld_FullSeat.Remove(lc_GoSeat)
                    Next
                Else
                    lo_Tiket.AddParam("Trip", SqlDbType.VarChar, p_.KodePerjalanan)
                    ' Non-short routes: every ticket on the trip removes its seat, wherever it
                    ' boards. The exceptions are standing places and rows whose NomorBangku equals
                    ' KodeTiket.
                    If lo_Tiket.GetDataByParam("KodePerjalanan = @Trip and NomorBangku <> KodeTiket and NomorBangku not like 'STAND%'").IsHasResult Then
                        For Each lo_BindTiket As Process_TiketRow In lo_Tiket.Rows
                            If lc_KodeBus = "EDD-36" Or lc_KodeBus = "EXE-20" Then
                                ld_FullSeat.Remove(GetNoBangkuBus(lc_KodeBus, lo_BindTiket.NomorBangku, False))
                            Else
                                ld_FullSeat.Remove(RemoveNonNumericCharacters(lo_BindTiket.NomorBangku))
                            End If
                        Next
                    End If
                End If
                ' Values are read back as Integer through implicit conversion, then turned into
                ' strings again for the result list.
                For Each lc_No As Integer In ld_FullSeat.Values
                    ld_List.Add(lc_No.ToString)
                Next
                _result.AvailableNumber = ld_List
            End If
        End If
        Return _result
    End Function
    ''' <summary>
    ''' Returns the price of one seat type for a pickup–destination pair as a string. The result is
    ''' "0" when the API code, the user state or the price lookup fails. The checks here are the API
    ''' code and that the user exists, is active and is not suspended.
    ''' </summary>
    Public Function CheckPrice(p_ As CheckPrice) As String Implements I_BRIVETROService.CheckPrice
        Dim result As String = "0"
        If p_.Code = CommonCode._ApiKey Then
            Dim lo_User As New Security_WebUser(Common.ConnectionString)
            If lo_User.GetDataByKey(p_.UserId).IsHasResult = True AndAlso (lo_User.Row.Suspended = CommonCode._No And lo_User.Row.Active = CommonCode._Yes) _
                 Then
                Dim lo_ViewSchedule As New ViewSchedulePrice(Common.ConnectionString)
                Dim lo_View_Jadwal As New View_Jadwal(Common.ConnectionString)
                Dim lo_Rute As New Administration_RuteLayanan(Common.ConnectionString)
                Dim lo_Pickup As New Administration_RuteLayanan_Pickup(Common.ConnectionString)
                Dim lo_Destination As New Administration_RuteLayanan_Destination(Common.ConnectionString)
                ' For pickup codes beginning with "DP", the price row is looked up with the
                ' route's last pickup point (highest NoUrutan) instead of the requested pickup.
                ' Every such pickup is therefore priced like that point.
                If p_.KodePickup Like "DP*" Then
                    If lo_View_Jadwal.GetDataFilter(String.Format("KodePerjalanan='{0}'", ToSqlLiteral(p_.KodePerjalanan))).IsHasResult AndAlso lo_Pickup.GetDataFilterTopN(String.Format("KodeRute = '{0}' order by NoUrutan Desc", lo_View_Jadwal.Row.KodeRute), 1).IsHasResult AndAlso lo_ViewSchedule.GetDataFilter(String.Format("KodePerjalanan='{0}' AND TipeBangku='{1}' AND KodePickup='{2}' AND KodeDestinasi='{3}'", ToSqlLiteral(p_.KodePerjalanan), ToSqlLiteral(p_.TipeBangku), lo_Pickup.Row.KodePickup, ToSqlLiteral(p_.KodeDestinasi))).IsHasResult Then
                        result = Convert.ToDouble(lo_ViewSchedule.Row.Harga.Value).ToString()
                    End If
                Else
                    If lo_ViewSchedule.GetDataFilter(String.Format("KodePerjalanan='{0}' AND TipeBangku='{1}' AND KodePickup='{2}' AND KodeDestinasi='{3}'", ToSqlLiteral(p_.KodePerjalanan), ToSqlLiteral(p_.TipeBangku), ToSqlLiteral(p_.KodePickup), ToSqlLiteral(p_.KodeDestinasi))).IsHasResult Then
                        result = Convert.ToDouble(lo_ViewSchedule.Row.Harga.Value).ToString()
                    End If
                End If
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns which of the requested seat numbers are already taken on the trip, in public
    ''' seat-number form. An empty list means either all seats are free or the request failed the
    ''' checks.
    ''' </summary>
    Public Function CheckSeatNumbers(p_ As CheckSeatNumbers) As List(Of String) Implements I_BRIVETROService.CheckSeatNumbers
        Dim result As New List(Of String)
        Dim lo_User As New Security_WebUser(Common.ConnectionString)
        If p_.Code = CommonCode._ApiKey AndAlso lo_User.GetDataByKey(p_.UserId).IsHasResult = True AndAlso p_.Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = lo_User.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso (lo_User.Row.Suspended = CommonCode._No And lo_User.Row.Active = CommonCode._Yes) Then
            Dim lo_View_Jadwal As New View_Jadwal(Common.ConnectionString)
            Dim lo_Rute As New Administration_RuteLayanan(Common.ConnectionString)
            Dim lo_Pickup As New Administration_RuteLayanan_Pickup(Common.ConnectionString)
            Dim lo_Destination As New Administration_RuteLayanan_Destination(Common.ConnectionString)
            Dim lc_KodeBus As String = CommonCode._StringKosong
            Dim lc_ShortTrip As String = CommonCode._StringKosong

            If lo_View_Jadwal.GetDataFilter(String.Format("KodePerjalanan='{0}'", ToSqlLiteral(p_.KodePerjalanan))).IsHasResult AndAlso lo_Rute.GetDataByKey(lo_View_Jadwal.Row.KodeRute).IsHasResult Then
                ' lc_KodeBus holds the seat prefix from GetKodeBangkuBus, not the bus type code.
                ' The bus type itself is read again from lo_Rute.Row below.
                lc_KodeBus = GetKodeBangkuBus(lo_Rute.Row.KodeTipeBus)
                lc_ShortTrip = lo_Rute.Row.ShortTrip
            End If

            For Each lc_NoBangku As String In p_.SeatNumberList
                ' A new ticket object is created for each seat, so query parameters and rows do
                ' not carry over between seats.
                Dim lo_Tiket As New Process_Tiket(Common.ConnectionString)
                Dim lo_NoBangku As String = ""
                ' Standing places are stored under their own "STAND" name, so they are used as
                ' given. Numbered seats get the prefix: prefix "A" and seat "7" give "A7".
                If lc_NoBangku Like "STAND*" Then
                    lo_NoBangku = lc_NoBangku
                Else
                    lo_NoBangku = String.Format("{0}{1}", lc_KodeBus, lc_NoBangku)
                End If
                ' For these two bus types, the stored code is rebuilt from the prefix and the
                ' number GetNoBangkuBus returns with True. This replaces the value formed just
                ' above.
                If lo_Rute.Row.KodeTipeBus = "EDD-36" Or lo_Rute.Row.KodeTipeBus = "EXE-20" Then
                    lo_NoBangku = String.Format("{0}{1}", lc_KodeBus, GetNoBangkuBus(lo_Rute.Row.KodeTipeBus, lc_NoBangku, True))
                End If

                If lc_ShortTrip = "Yes" Then
                    ' For every seat, short-trip routes rebuild the same position scale as
                    ' SeatSettings: pickups at -1 and destinations at 0, 1, 2 in NoUrutan order.
                    ' The requested segment is then located on that scale.
                    Dim lo_PassSeat As New List(Of Point)
                    Dim lo_NoPickup As Integer = -1
                    Dim lo_NoDestination As Integer = 0
                    lo_Pickup.AddParam("Rute", SqlDbType.VarChar, lo_Rute.Row.KodeRute)
                    If lo_Pickup.GetDataByParam("KodeRute = @Rute order by NoUrutan").IsHasResult Then
                        For Each lo_Bind As Administration_RuteLayanan_PickupRow In lo_Pickup.Rows
                            lo_PassSeat.Add(New Point(lo_NoPickup, lo_Bind.KodePickup))
                        Next
                    End If
                    lo_Destination.AddParam("Rute", SqlDbType.VarChar, lo_Rute.Row.KodeRute)
                    If lo_Destination.GetDataByParam("KodeRute = @Rute order by NoUrutan").IsHasResult Then
                        For Each lo_Bind As Administration_RuteLayanan_DestinationRow In lo_Destination.Rows
                            lo_PassSeat.Add(New Point(lo_NoDestination, lo_Bind.KodeDestinasi))
                            lo_NoDestination = lo_NoDestination + 1
                        Next
                    End If
                    Dim lo_EnterPickup As Integer = (From x In lo_PassSeat Where x.PointCode = p_.KodePickup Select x.No).FirstOrDefault
                    Dim lo_ExitPickup As Integer = (From x In lo_PassSeat Where x.PointCode = p_.KodeDestinasi Select x.No).FirstOrDefault

                    lo_Tiket.AddParam("Trip", SqlDbType.VarChar, p_.KodePerjalanan)
                    lo_Tiket.AddParam("Seat", SqlDbType.VarChar, lo_NoBangku)
                    ' Every ticket on the seat is tested with the same four overlap tests as
                    ' SeatSettings. A seat counts as taken only if some ticket's segment overlaps
                    ' the requested pickup-to-destination segment.
                    If lo_Tiket.GetDataByParam("KodePerjalanan = @Trip And NomorBangku like @Seat + '%' and NomorBangku <> KodeTiket").IsHasResult Then
                        For Each lo_BindTiket As Process_TiketRow In lo_Tiket.Rows
                            Dim lo_EnterPnp As Integer = (From x In lo_PassSeat Where x.PointCode = lo_BindTiket.KodePickup Select x.No).FirstOrDefault
                            Dim lo_ExitPnp As Integer = (From x In lo_PassSeat Where x.PointCode = lo_BindTiket.KodeDestinasi Select x.No).FirstOrDefault
                            ' The first overlapping ticket adds the seat, converted back to public
                            ' form, and ends the scan of that seat's tickets.
                            If lo_EnterPickup = -1 And lo_EnterPickup = lo_EnterPnp Then
                                If lo_Rute.Row.KodeTipeBus = "EDD-36" Or lo_Rute.Row.KodeTipeBus = "EXE-20" Then
                                    result.Add(GetNoBangkuBus(lo_Rute.Row.KodeTipeBus, lo_BindTiket.NomorBangku, False))
                                Else
                                    result.Add(RemoveNonNumericCharacters(lo_BindTiket.NomorBangku))
                                End If
                                Exit For
                            ElseIf lo_EnterPnp <= lo_NoPickup And lo_ExitPnp > lo_EnterPickup Then
                                If lo_Rute.Row.KodeTipeBus = "EDD-36" Or lo_Rute.Row.KodeTipeBus = "EXE-20" Then
                                    result.Add(GetNoBangkuBus(lo_Rute.Row.KodeTipeBus, lo_BindTiket.NomorBangku, False))
                                Else
                                    result.Add(RemoveNonNumericCharacters(lo_BindTiket.NomorBangku))
                                End If
                                Exit For
                            ElseIf lo_EnterPnp < lo_ExitPickup And lo_ExitPnp >= lo_ExitPickup Then
                                If lo_Rute.Row.KodeTipeBus = "EDD-36" Or lo_Rute.Row.KodeTipeBus = "EXE-20" Then
                                    result.Add(GetNoBangkuBus(lo_Rute.Row.KodeTipeBus, lo_BindTiket.NomorBangku, False))
                                Else
                                    result.Add(RemoveNonNumericCharacters(lo_BindTiket.NomorBangku))
                                End If
                                Exit For
                            ElseIf lo_EnterPnp >= lo_EnterPickup And lo_ExitPnp <= lo_ExitPickup Then
                                If lo_Rute.Row.KodeTipeBus = "EDD-36" Or lo_Rute.Row.KodeTipeBus = "EXE-20" Then
                                    result.Add(GetNoBangkuBus(lo_Rute.Row.KodeTipeBus, lo_BindTiket.NomorBangku, False))
                                Else
                                    result.Add(RemoveNonNumericCharacters(lo_BindTiket.NomorBangku))
                                End If
                                Exit For
                            End If
                        Next

                    End If

                Else
                    ' Other routes need only one ticket on the trip with exactly this NomorBangku
                    ' for the seat to count as taken.
                    If lo_Tiket.GetDataFilterTopN(String.Format("KodePerjalanan = '{0}' and NomorBangku = '{1}'", ToSqlLiteral(p_.KodePerjalanan), ToSqlLiteral(lo_NoBangku)), 1).IsHasResult Then
                        If lo_NoBangku Like "STAND*" Then
                            result.Add(lo_Tiket.Row.NomorBangku)
                        ElseIf lo_Rute.Row.KodeTipeBus = "EDD-36" Or lo_Rute.Row.KodeTipeBus = "EXE-20" Then
                            ' For these bus types, the first character of the stored code is
                            ' dropped to give the public number.
                            result.Add(lo_Tiket.Row.NomorBangku.Substring(1))
                        Else
                            result.Add(RemoveNonNumericCharacters(lo_Tiket.Row.NomorBangku))
                        End If
                    End If
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns up to 25 stored passengers whose name starts with Search, sorted by name, with name
    ''' and phone only. An empty or Nothing Search becomes "" and so matches the first 25 names.
    ''' </summary>
    Public Function SearchData(Search As String, UserId As String, Authentication As String, Code As String) As List(Of DaftarPenumpang) Implements I_BRIVETROService.SearchData
        Dim result As New List(Of DaftarPenumpang)
        Dim lo_User As New Security_WebUser(Common.ConnectionString)
        If Code = CommonCode._ApiKey AndAlso lo_User.GetDataByKey(UserId).IsHasResult = True AndAlso Authentication.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) = lo_User.Row.Password.Replace(CommonCode._Tambah, CommonCode._StringKosong).Replace(CommonCode._Spasi, CommonCode._StringKosong) AndAlso (lo_User.Row.Suspended = CommonCode._No And lo_User.Row.Active = CommonCode._Yes) Then
            Dim lo_Customer As New Administration_Customer(Common.ConnectionString)
            If lo_Customer.GetDataFilterTopN(String.Format("NamaPenumpang LIKE '{0}%' Order By NamaPenumpang", ToSqlLiteral(Search)), 25).IsHasResult Then
                For Each lo_Row As Administration_CustomerRow In lo_Customer.Rows
                    Dim lo_DaftarPenumpang As New DaftarPenumpang
                    lo_DaftarPenumpang.Nama = lo_Row.NamaPenumpang
                    lo_DaftarPenumpang.NoHP = lo_Row.NoHP
                    result.Add(lo_DaftarPenumpang)
                Next
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal: it's becomes it''s.
    ''' Nothing becomes "".
    ''' </summary>
    Private Shared Function ToSqlLiteral(value As Object) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.ToString().Replace("'", "''")
    End Function

#End Region

End Class
