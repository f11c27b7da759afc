' Stand-in for the outside hosts the back end calls and that can't be had here: the terminal gate API
' (TtpgApi: /authentication, /tujuan, /boarding), the DIPASS gate (DipassApi: /reservation, /refund), the
' geocoding XML service (AbsensiDriver: /maps/api/geocode/xml) and the push service
' (CommonOneSignal_PengirimanPaket: /notifications). It listens on 127.0.0.1 only, answers as the callers
' read the replies, and keeps every request it received: GET /received lists them as JSON.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web.Script.Serialization

Public Class OutsideHostsServer

    Public ReadOnly Received As New List(Of Dictionary(Of String, String))
    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _keys As New List(Of String)
    Private ReadOnly _destinations As New List(Of String)

    Public Sub New(port As Integer)
        _listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
    End Sub

    Public Sub Start()
        _listener.Start()
        _listener.BeginGetContext(AddressOf OnContext, Nothing)
    End Sub

    Private Sub OnContext(ar As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = _listener.EndGetContext(ar)
            _listener.BeginGetContext(AddressOf OnContext, Nothing)
        Catch ex As Exception
            Return
        End Try
        Dim request As HttpListenerRequest = context.Request
        Dim body As String
        Using reader As New StreamReader(request.InputStream, Encoding.UTF8)
            body = reader.ReadToEnd()
        End Using
        Dim path As String = request.Url.AbsolutePath.TrimEnd("/"c)
        Dim reply As String
        Dim contentType As String = "application/json"
        SyncLock Received
            If path = "/received" Then
                reply = New JavaScriptSerializer().Serialize(Received)
            Else
                Received.Add(New Dictionary(Of String, String) From {
                    {"method", request.HttpMethod}, {"path", path}, {"query", request.Url.Query},
                    {"key", If(request.Headers("X-TTPG-KEY"), request.Headers("X-DIPASS-KEY"))}, {"body", body}})
                reply = Answer(path, request, body, contentType)
            End If
        End SyncLock
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(reply)
        context.Response.ContentType = contentType & "; charset=utf-8"
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    Private Function Answer(path As String, request As HttpListenerRequest, body As String, ByRef contentType As String) As String
        Dim json As New JavaScriptSerializer()
        Select Case path
            Case "/authentication"
                Dim form = System.Web.HttpUtility.ParseQueryString(body)
                If String.IsNullOrEmpty(form("username")) OrElse String.IsNullOrEmpty(form("password")) Then Return "{""status"":false}"
                Dim key As String = Guid.NewGuid().ToString("N")
                _keys.Add(key)
                Return json.Serialize(New With {.data = New With {.production_key = key}})
            Case "/tujuan"
                If Not _keys.Contains(request.Headers("X-TTPG-KEY")) Then Return "{""status"":false}"
                Dim city As String = request.QueryString("city")
                If Not _destinations.Contains(city.ToUpper()) Then _destinations.Add(city.ToUpper())
                Return json.Serialize({New With {.id_tujuan = (700 + _destinations.IndexOf(city.ToUpper()) + 1).ToString(), .provinsi = "", .tujuan = city}})
            Case "/boarding"
                If Not _keys.Contains(request.Headers("X-TTPG-KEY")) Then Return "{""status"":""false"",""error"":""invalid key""}"
                Dim data As Dictionary(Of String, Object) = json.Deserialize(Of Dictionary(Of String, Object))(body)
                If data.ContainsKey("ticket_id") AndAlso data.ContainsKey("name") AndAlso data.ContainsKey("destination_id") Then Return "{""status"":""true""}"
                Return "{""status"":""false"",""error"":""incomplete boarding""}"
            Case "/reservation", "/refund"
                Dim data As Dictionary(Of String, Object) = json.Deserialize(Of Dictionary(Of String, Object))(body)
                Dim passengers As Object() = CType(data("penumpang"), System.Collections.ArrayList).ToArray()
                Return json.Serialize(New With {.status = "OK", .action = path.Substring(1), .pnr = passengers.Select(Function(p) p("Pnr")).ToArray()})
            Case "/maps/api/geocode/xml"
                contentType = "application/xml"
                Dim latlng As String() = request.QueryString("latlng").Split(","c)
                ' A real geocoding service looks up an address for the coordinates; this stub only
                ' puts the two latlng numbers into a made-up street line and always answers status
                ' OK.
                Return "<GeocodeResponse><status>OK</status><result><formatted_address>" & System.Security.SecurityElement.Escape(String.Format("Jl. Lintang {0} Bujur {1}", latlng(0).Trim(), latlng(1).Trim())) & "</formatted_address></result></GeocodeResponse>"
            Case "/notifications"
                Dim data As Dictionary(Of String, Object) = json.Deserialize(Of Dictionary(Of String, Object))(body)
                Return json.Serialize(New With {.id = Guid.NewGuid().ToString(), .recipients = If(data.ContainsKey("filters"), 1, 0)})
        End Select
        Return "{""status"":false,""error"":""unknown path""}"
    End Function

End Class

Public Module Program
    ''' <summary>OutsideHosts.exe [PORT]: serves until stdin closes or Ctrl+C.</summary>
    Public Sub Main(args As String())
        Dim server As New OutsideHostsServer(If(args.Length > 0, CInt(args(0)), 8090))
        server.Start()
        Console.WriteLine("outside-host stand-in on http://127.0.0.1:" & If(args.Length > 0, args(0), "8090"))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
