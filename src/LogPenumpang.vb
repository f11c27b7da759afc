''' <summary>
''' Records a passenger-count log entry for a bus trip, with its origin, destination, note and
''' position, followed by the same UserId, Authentication and Code trio used by other request
''' contracts.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class LogPenumpang

    Public Sub New()
        MyBase.New()
    End Sub

    <System.Runtime.Serialization.DataMember()> _
    Public Property TanggalLog As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property KodeBus As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property KodePerjalanan As String
    ''' <summary>
    ''' This is a String rather than a number, so nothing at this layer rejects counts that are
    ''' non-numeric or negative.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Property JumlahPenumpang As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Asal As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Tujuan As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Note As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Lintang As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Bujur As String

    <System.Runtime.Serialization.DataMember()> _
    Public Property UserId As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Authentication As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Code As String
End Class
