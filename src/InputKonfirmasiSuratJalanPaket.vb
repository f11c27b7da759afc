' Request body for the Paket confirmation call, with exactly the same eight member names and types
' as InputKonfirmasiSuratJalanKenek. Each property just stores its own field with no checks. Both
' request types therefore serialize to the same element names under different contract names.
Imports System.Runtime.Serialization

<DataContract()> Public Class InputKonfirmasiSuratJalanPaket
    Private _NoSuratJalan As String
    <DataMember()> Public Property NoSuratJalan() As String
        Get
            Return _NoSuratJalan
        End Get
        Set(value As String)
            _NoSuratJalan = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer, so a missing element arrives as 0, and any Int32, including negatives, is
    ''' accepted as it is.
    ''' </summary>
    Private _JumlahSTT As Integer
    <DataMember()> Public Property JumlahSTT() As Integer
        Get
            Return _JumlahSTT
        End Get
        Set(value As Integer)
            _JumlahSTT = value
        End Set
    End Property

    Private _Catatan As String
    <DataMember()> Public Property Catatan() As String
        Get
            Return _Catatan
        End Get
        Set(value As String)
            _Catatan = value
        End Set
    End Property

    ''' <summary>
    ''' Coordinates arrive as text. Converting them to numbers, and handling an empty or malformed
    ''' string, falls to whatever code reads them.
    ''' </summary>
    Private _Lintang As String
    <DataMember()> Public Property Lintang() As String
        Get
            Return _Lintang
        End Get
        Set(value As String)
            _Lintang = value
        End Set
    End Property

    Private _Bujur As String
    <DataMember()> Public Property Bujur() As String
        Get
            Return _Bujur
        End Get
        Set(value As String)
            _Bujur = value
        End Set
    End Property

    ''' <summary>
    ''' UserId, Authentication and Code are plain strings serialized alongside the data, as in the
    ''' other request types here.
    ''' </summary>
    Private _UserId As String
    <DataMember()> Public Property UserId() As String
        Get
            Return _UserId
        End Get
        Set(value As String)
            _UserId = value
        End Set
    End Property

    Private _Authentication As String
    <DataMember()> Public Property Authentication() As String
        Get
            Return _Authentication
        End Get
        Set(value As String)
            _Authentication = value
        End Set
    End Property

    Private _Code As String
    <DataMember()> Public Property Code() As String
        Get
            Return _Code
        End Get
        Set(value As String)
            _Code = value
        End Set
    End Property

End Class
