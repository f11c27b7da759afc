' Request body for the Kenek confirmation call, carrying NoSuratJalan, a count, a note, a location
' as two strings, and the caller's UserId, Authentication and Code. Every property stores its
' value with no checks. Its eight members have the same names and types as those of
' InputKonfirmasiSuratJalanPaket.
Imports System.Runtime.Serialization

<DataContract()> Public Class InputKonfirmasiSuratJalanKenek
    Private _NoSuratJalan As String
    <DataMember()> Public Property NoSuratJalan() As String
        Get
            Return _NoSuratJalan
        End Get
        Set(value As String)
            _NoSuratJalan = value
        End Set
    End Property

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
    ''' Lintang and Bujur are strings, so no numeric range or format is enforced here, and whatever
    ''' text the client sends is kept as is.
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
    ''' UserId, Authentication and Code travel in the body of the request rather than in headers, so
    ''' they are serialized together with the rest of the data.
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
