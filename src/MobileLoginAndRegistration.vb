''' <summary>
''' Carries a device's login or registration data: the user, the device's identity and its position.
''' Its coordinates are named Lat and Lon instead of the Lintang and Bujur used in the other
''' contracts, so their serialized names differ.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class MobileLoginAndRegistration

    Public Sub New()
        MyBase.New()
    End Sub

    <System.Runtime.Serialization.DataMember()> _
    Public Property UserId As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Lat As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Lon As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property DeviceId As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property DeviceName As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Code As String
End Class
