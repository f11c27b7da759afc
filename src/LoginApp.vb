''' <summary>
''' Holds the user profile data exchanged at login: identity, employee and branch codes, contact
''' details, last login time and photo, plus an Authentication field matching the one carried by the
''' request contracts.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class LoginApp

    Public Sub New()
        MyBase.New()
    End Sub

    <System.Runtime.Serialization.DataMember()> _
    Public Property UserId As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property UserFullName As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property EmployeeCode As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property UserProfileId As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Authentication As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property BranchCode As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property BranchName As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Email As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property LastLogin As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Foto As String
    ''' <summary>
    ''' These three values are strings like every other member, so the values they accept are set by
    ''' the code that produces them, not by this type.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Property PengirimanPaket As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property PenerimaanPaket As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property PenjualanTiket As String
End Class
