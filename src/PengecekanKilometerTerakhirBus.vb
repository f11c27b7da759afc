''' <summary>
''' Describes a bus for a last-kilometer check by its code, plate number and type, and it carries no
''' credentials and no kilometer value itself.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class PengecekanKilometerTerakhirBus

    Public Sub New()
        MyBase.New()
    End Sub

    <System.Runtime.Serialization.DataMember()> _
    Public Property KodeBus As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property NoPlatKendaraan As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property TipeBus As String
End Class
