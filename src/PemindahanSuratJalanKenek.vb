' Request body naming one NoSuratJalan together with a KodeKenekAwal and a KodeKenekBaru. It also
' carries the same Lintang, Bujur, UserId, Authentication and Code members as the confirmation
' requests. Every property is a pass-through, and nothing checks that the two codes differ or are
' non-empty.
Imports System.Runtime.Serialization

<DataContract()> Public Class PemindahanSuratJalanKenek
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
    ''' KodeKenekAwal and KodeKenekBaru are independent strings, and equal, empty or Nothing values
    ''' all pass through unchanged.
    ''' </summary>
    Private _KodeKenekAwal As String
    <DataMember()> Public Property KodeKenekAwal() As String
        Get
            Return _KodeKenekAwal
        End Get
        Set(value As String)
            _KodeKenekAwal = value
        End Set
    End Property

    Private _KodeKenekBaru As String
    <DataMember()> Public Property KodeKenekBaru() As String
        Get
            Return _KodeKenekBaru
        End Get
        Set(value As String)
            _KodeKenekBaru = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the confirmation requests, this type carries no JumlahSTT or Catatan, and the
    ''' location members follow the two codes directly.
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
