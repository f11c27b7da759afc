Imports System.Web.Script.Serialization
Imports System.Text
Imports System.IO
Imports System.Net

''' <summary>
''' Push notifications to the parcel app of an agent's users through the push service at Web.config's
''' "OneSignalApiUrl" (app "OneSignalAppId", key "OneSignalApiKey"). A failed send does not stop the caller.
''' </summary>
Public Class CommonOneSignal_PengirimanPaket

    Public Sub SendNotification_By_KodeAgenAndUserProfileAgent(pKodeAgen As String, pHeading As String, pContent As String, pType As String, pKey As String, pExtra As String)
        Try
            ' JavaScriptSerializer turns this nested dictionary into a JSON body. The filters
            ' array matches devices tagged KodeAgen equal to pKodeAgen AND UserProfile equal to
            ' "Agent", with the middle entry joining the two conditions. The data entry passes
            ' pType, pKey and pExtra through to the app.
            Dim Body As New Dictionary(Of String, Object) From {
                {"app_id", Common.OneSignalAppId},
                {"headings", New Dictionary(Of String, String) From {{"en", pHeading}}},
                {"contents", New Dictionary(Of String, String) From {{"en", pContent}}},
                {"data", New Dictionary(Of String, String) From {{"type", pType}, {"key", pKey}, {"extra", pExtra}}},
                {"filters", New Object() {
                    New Dictionary(Of String, String) From {{"field", "tag"}, {"key", "KodeAgen"}, {"relation", "="}, {"value", pKodeAgen}},
                    New Dictionary(Of String, String) From {{"operator", "AND"}},
                    New Dictionary(Of String, String) From {{"field", "tag"}, {"key", "UserProfile"}, {"relation", "="}, {"value", "Agent"}}}}}
            ' TrimEnd drops any trailing slash, so a base URL written with or without one gives a
            ' single "/" before "notifications".
            Dim request As HttpWebRequest = WebRequest.Create(New Uri(Common.OneSignalApiUrl.TrimEnd("/"c) & "/notifications"))
            request.Method = "POST"
            request.ContentType = "application/json; charset=utf-8"
            ' The key from Web.config is sent unchanged after "Basic ".
            request.Headers.Add("Authorization", "Basic " & Common.OneSignalApiKey)
            Dim data As Byte() = Encoding.UTF8.GetBytes(New JavaScriptSerializer().Serialize(Body))
            Using dataStream As Stream = request.GetRequestStream()
                dataStream.Write(data, 0, data.Length)
            End Using
            ' GetResponse raises a WebException on an error status, and the Catch below absorbs
            ' it. Close releases the connection without reading the response body.
            request.GetResponse().Close()
        Catch ex As Exception
        End Try
    End Sub

End Class
