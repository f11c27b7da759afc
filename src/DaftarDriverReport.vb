''' <summary>
''' Defines two serializable records for a driver report listing, where a report entry nests its
''' response record through ReportResponse. Every member is a String marked DataMember, so dates,
''' coordinates and status values travel as text, and any parsing or validation is left to whatever
''' reads them. Both classes carry KodeLaporan, so a response can still be matched to its report
''' when it is handled on its own.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class DaftarDriverReport

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Serialized member names default to the property names, so renaming any property here changes
    ''' the data format.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Property KodeLaporan As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property TanggalLaporan As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property KodeKaryawan As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property UraianLaporan As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Teratasi As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Lintang As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Bujur As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property AlamatByGps As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property StatusLaporan As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property TipeMasalah As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property CB As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property CO As String
    ''' <summary>
    ''' Holds at most one response object rather than a collection, and it stays Nothing until
    ''' something assigns it, so readers must check for that before using it.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Property ReportResponse As DaftarDriverReportResponse
End Class
<System.Runtime.Serialization.DataContract()> _
Public Class DaftarDriverReportResponse

    Public Sub New()
        MyBase.New()
    End Sub

    <System.Runtime.Serialization.DataMember()> _
    Public Property KodeRespon As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property TanggalRespon As String
    ''' <summary>
    ''' Repeats the report code of the parent entry, so the response stays identifiable when it is
    ''' separated from its parent.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Property KodeLaporan As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property UraianRespon As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property CB As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property CO As String
End Class
