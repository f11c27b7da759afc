' Reply for PemindahanSuratJalanKenek that carries only Result and Message. Unlike the two
' confirmation replies, it returns no number.
Imports System.Runtime.Serialization

<DataContract()> Public Class PemindahanSuratJalanKenek_Execution
    Private _Result As String
    <DataMember()> Public Property Result() As String
        Get
            Return _Result
        End Get
        Set(value As String)
            _Result = value
        End Set
    End Property

    Private _Message As String
    <DataMember()> Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(value As String)
            _Message = value
        End Set
    End Property

End Class
