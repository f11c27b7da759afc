''' <summary>
''' Carries a request to set a bus's latest kilometer reading, keyed by KodeBus and sent with
''' UserId, Authentication and Code. KilometerAkhir is text, and nothing in this type checks that it
''' is numeric.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class UpdateKilometerTerakhirBus

    Public Sub New()
        MyBase.New()
    End Sub

    <System.Runtime.Serialization.DataMember()> _
    Public Property UserId As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Authentication As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property KodeBus As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property KilometerAkhir As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Code As String
End Class
