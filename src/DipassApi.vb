Imports System.Web.Script.Serialization
Imports System.Text
Imports System.IO
Imports System.Net

''' <summary>
''' Sends passengers to the DIPASS gate as JSON. The base URL and key are Web.config's "DipassApiUrl"
''' and "DipassApiKey". Like TtpgApi, each function returns the reply or an error text as a string.
''' </summary>
Module DipassApi

    ''' <summary>
    ''' Wraps the eleven values into one DipassPenumpang inside a one-element list. It then posts
    ''' that list to the "reservation" action with Common.DipassApiKey.
    ''' </summary>
    Public Function PostDipass(Pnr As String, Nik As String, Nama As String, Jekel As String, Phone As String, WaktuAsal As String, Jam As String, Kursi As String, KotaAsal As String, KotaTiba As String, Umur As String) As String
        Return DipassTicketReservation(Common.DipassApiKey, New List(Of DipassPenumpang) From {NewPenumpang(Pnr, Nik, Nama, Jekel, Phone, WaktuAsal, Jam, Kursi, KotaAsal, KotaTiba, Umur)})
    End Function

    ''' <summary>
    ''' This builds the list the same way but posts to "refund". There is no public refund overload
    ''' that takes a custom key or several passengers.
    ''' </summary>
    Public Function PostDipassRefund(Pnr As String, Nik As String, Nama As String, Jekel As String, Phone As String, WaktuAsal As String, Jam As String, Kursi As String, KotaAsal As String, KotaTiba As String, Umur As String) As String
        Return Send("refund", Common.DipassApiKey, New List(Of DipassPenumpang) From {NewPenumpang(Pnr, Nik, Nama, Jekel, Phone, WaktuAsal, Jam, Kursi, KotaAsal, KotaTiba, Umur)})
    End Function

    ''' <summary>
    ''' This lets a caller send any key and any number of passengers. An empty list still posts a
    ''' body with an empty "penumpang" array.
    ''' </summary>
    Public Function DipassTicketReservation(key As String, penumpang As List(Of DipassPenumpang)) As String
        Return Send("reservation", key, penumpang)
    End Function

    Private Function NewPenumpang(Pnr As String, Nik As String, Nama As String, Jekel As String, Phone As String, WaktuAsal As String, Jam As String, Kursi As String, KotaAsal As String, KotaTiba As String, Umur As String) As DipassPenumpang
        Return New DipassPenumpang With {.Pnr = Pnr, .Nik = Nik, .Nama = Nama, .Jekel = Jekel, .Phone = Phone, .WaktuAsal = WaktuAsal, .Jam = Jam, .Kursi = Kursi, .KotaAsal = KotaAsal, .KotaTiba = KotaTiba, .Umur = Umur}
    End Function

    ''' <summary>
    ''' The returned string is either the reply body or an exception message. Both are plain text,
    ''' so the caller can tell them apart only by content.
    ''' </summary>
    Private Function Send(action As String, key As String, penumpang As List(Of DipassPenumpang)) As String
        Try
            ' TrimEnd followed by a single "/" means a base URL of "x/" or "x" both yield
            ' "x/reservation".
            Dim request As HttpWebRequest = WebRequest.Create(New Uri(Common.DipassApiUrl.TrimEnd("/"c) & "/" & action))
            request.Method = "POST"
            request.ContentType = "application/json; charset=utf-8"
            request.Headers.Add("X-DIPASS-KEY", key)
            ' The body is a JSON object with one key, "penumpang". Its array uses
            ' DipassPenumpang's public property names as JavaScriptSerializer writes them.
            Dim data As Byte() = Encoding.UTF8.GetBytes(New JavaScriptSerializer().Serialize(New Dictionary(Of String, Object) From {{"penumpang", penumpang}}))
            Try
                Using dataStream As Stream = request.GetRequestStream()
                    dataStream.Write(data, 0, data.Length)
                End Using
                ' HttpWebRequest throws WebException for error status codes. Those replies
                ' therefore end in the Catch below and their body is never read.
                Using reader As New StreamReader(request.GetResponse().GetResponseStream(), Encoding.UTF8)
                    Return reader.ReadToEnd()
                End Using
            Catch ex As WebException
                ' This handles failures while writing the request or reading the response, such as
                ' timeouts and error statuses.
                Return ex.Message
            End Try
        Catch ex As Exception
            ' This handles failures before sending, such as a malformed DipassApiUrl that New Uri
            ' rejects, or a Nothing URL failing at TrimEnd.
            Return ex.Message
        End Try
    End Function

End Module
