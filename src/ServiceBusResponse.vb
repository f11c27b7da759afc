''' <summary>
''' Declares two result contracts with the same Result and Message shape. They are kept as separate
''' types, so each one serializes under its own contract name and can change without affecting the
''' other.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class UpdateKilometerTerakhirBusExecution

    Public Sub New()
        MyBase.New()
    End Sub

    <System.Runtime.Serialization.DataMember()> _
    Public Property Result As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Message As String
End Class
<System.Runtime.Serialization.DataContract()> _
Public Class ReminderServiceBus

    Public Sub New()
        MyBase.New()
    End Sub

    <System.Runtime.Serialization.DataMember()> _
    Public Property Result As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Message As String
End Class
