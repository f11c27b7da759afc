' Calls a remote web service in a chain: GetAuthentication posts form credentials and returns a
' production_key, GetDestinationId sends that key in the X-TTPG-KEY header to look up a city's
' destination id, and PostGatePuloGebang sends the key, the id and ticket details as a JSON
' boarding record. Each function builds its URL from Common.TtpgApiUrl, reads the whole reply as
' UTF-8 text and decodes it with JavaScriptSerializer. None of them lets an exception escape.
' Success and failure both come back as a plain string: the wanted value, the raw reply body, a
' field of the reply or an exception message, so callers must tell these apart by content.
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.Text
Imports System.IO
Imports System.Net

Module TtpgApi

    Public Function GetAuthentication() As String
        ' ServicePointManager is process-wide, so setting TLS 1.2 here also covers later requests
        ' from PostGatePuloGebang, which does not set it itself.
        System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Try
            Dim username As String = "YOUR_USERNAME"
            Dim password As String = "YOUR_PASSWORD"

            Dim request As HttpWebRequest = WebRequest.Create(New Uri(Common.TtpgApiUrl & "/authentication"))
            Dim data As Byte() = Encoding.UTF8.GetBytes(String.Format("username={0}&password={1}", username, password))

            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.PreAuthenticate = True
            request.AllowAutoRedirect = False
            request.Headers.Add("ContentType", "application/x-www-form-urlencoded")
            Dim jsonResponse As String = String.Empty
            Try
                Using dataStream As Stream = request.GetRequestStream()
                    dataStream.Write(data, 0, data.Length)
                    dataStream.Close()
                End Using

                Using responseStream As Stream = CType(request.GetResponse(), HttpWebResponse).GetResponseStream()
                    Using reader As New StreamReader(responseStream, Encoding.GetEncoding("utf-8"))
                        jsonResponse = reader.ReadToEnd()

                    End Using
                End Using
                ' Any reply whose text contains false anywhere is returned unparsed, so the caller
                ' gets raw JSON instead of a key.
                If jsonResponse.Contains("false") Then
                    Return jsonResponse
                Else
                    Dim jss As New JavaScriptSerializer()
                    Dim dynData As Object = jss.Deserialize(Of Object)(jsonResponse)
                    ' Expects a top-level data object holding production_key; if either key is
                    ' missing, the dictionary lookup throws and the outer Catch returns that
                    ' message.
                    Dim production_key As String = dynData("data")("production_key")
                    Return production_key
                End If
            Catch ex As WebException
                Return ex.Message
            End Try

        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Function GetDestinationId(ByVal key As String, ByVal city As String)
        System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Try
            Dim request As HttpWebRequest = WebRequest.Create(New Uri(Common.TtpgApiUrl & "/tujuan?city=" & city))
            request.Method = "GET"
            request.ContentType = "application/json; charset=utf-8"
            request.PreAuthenticate = True
            request.AllowAutoRedirect = False
            request.Headers.Add("ContentType", "application/json")
            request.Headers.Add("X-TTPG-KEY", key)
            Dim jsonResponse As String = String.Empty
            Try
                Using responseStream As Stream = CType(request.GetResponse(), HttpWebResponse).GetResponseStream()
                    Using reader As New StreamReader(responseStream, Encoding.GetEncoding("utf-8"))
                        jsonResponse = reader.ReadToEnd()
                    End Using
                End Using
                ' A reply carrying a status field is treated as an error and passed back as raw
                ' JSON; any other reply is expected to be a bare array of destination records.
                If jsonResponse.Contains("status") Then
                    Return jsonResponse
                Else
                    Dim jss As New JavaScriptSerializer()
                    Dim positions As List(Of RensaTix.Positions) = jss.Deserialize(Of List(Of RensaTix.Positions))(jsonResponse)
                    ' Compares names after ToLower, so "Surabaya" matches "SURABAYA", and the
                    ' first match wins. If nothing matches, Find returns Nothing, reading
                    ' id_tujuan throws, and the outer Catch returns its message.
                    Dim destination_id As String = positions.Find(Function(x) x.tujuan.ToLower = city.ToLower).id_tujuan
                    Return destination_id
                End If
            Catch ex As WebException
                Return ex.Message
            End Try

        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    Public Function PostGatePuloGebang(key As String, ticketId As String, destId As String, dateDepart As String, timeDepart As String, name As String) As String
        Try
            Dim request As HttpWebRequest = WebRequest.Create(New Uri(Common.TtpgApiUrl & "/boarding"))
            request.Method = "POST"
            request.ContentType = "application/json; charset=utf-8"
            request.PreAuthenticate = True
            request.Headers.Add("ContentType", "application/json")
            request.Headers.Add("X-TTPG-KEY", key)
            Dim serializer As New JavaScriptSerializer()
            Dim destValue As Object = destId
            Dim destNumber As Decimal
            ' Sends destination_id as a JSON number when destId parses under the invariant
            ' culture, e.g. "12" is written as 12, while "A12" stays the string "A12".
            If Decimal.TryParse(destId, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, destNumber) Then
                destValue = destNumber
            End If
            ' A dictionary keeps the JSON key names exactly as the service expects them,
            ' independent of any class property names.
            Dim body As New Dictionary(Of String, Object)()
            body.Add("po_id", "YOUR_PO_ID")
            body.Add("ticket_id", ticketId)
            body.Add("destination_id", destValue)
            body.Add("date_of_departure", dateDepart)
            body.Add("time_of_departure", timeDepart)
            body.Add("name", name)
            body.Add("sex", "l")
            Dim message As String = serializer.Serialize(body)
            Dim postData As Byte() = Encoding.UTF8.GetBytes(message)
            Dim jsonResponse As String = String.Empty
            Try
                Using dataStream As Stream = request.GetRequestStream()
                    dataStream.Write(postData, 0, postData.Length)
                    dataStream.Close()
                End Using
                Using responseStream As Stream = CType(request.GetResponse(), HttpWebResponse).GetResponseStream()
                    Using reader As New StreamReader(responseStream, System.Text.Encoding.GetEncoding("utf-8"))
                        jsonResponse = reader.ReadToEnd()
                        Dim jss As New JavaScriptSerializer()
                        Dim data As Object = jss.Deserialize(Of Object)(jsonResponse)
                        ' Only a status equal to "true" returns the status value; any other reply
                        ' returns its error field. A reply lacking the key being read throws into
                        ' the outer Catch, not the WebException handler.
                        If data("status") = "true" Then
                            Return data("status")
                        Else
                            Return data("error")
                        End If

                    End Using
                End Using
            Catch ex As WebException
                ' Covers connection failures and non-success HTTP statuses from either
                ' GetRequestStream or GetResponse.
                Return ex.Message
            End Try
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
End Module
