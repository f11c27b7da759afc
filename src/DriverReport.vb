''' <summary>
''' Describes the request a driver sends to file a report and the result returned for it.
''' DriverReport carries the report details plus the UserId, Authentication and Code fields that
''' also appear on the other request contracts. DriverReportExecution pairs a Result string with a
''' KodeLaporan, which the request itself does not contain.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class DriverReport

    Public Sub New()
        MyBase.New()
    End Sub

    <System.Runtime.Serialization.DataMember()> _
    Public Property TanggalLaporan As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property KodeKaryawan As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property UraianLaporan As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Teratasi As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property TipeMasalah As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Lintang As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Bujur As String
    ''' <summary>
    ''' Both images are carried as plain strings inside the contract, so their encoding is whatever
    ''' the sender and reader agree on.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Property Image1 As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Image2 As String

    <System.Runtime.Serialization.DataMember()> _
    Public Property UserId As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Authentication As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Code As String
End Class
<System.Runtime.Serialization.DataContract()> _
Public Class DriverReportExecution

    Public Sub New()
        MyBase.New()
    End Sub

    <System.Runtime.Serialization.DataMember()> _
    Public Property Result As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property KodeLaporan As String
End Class
