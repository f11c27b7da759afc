' Reply for the Kenek confirmation. Result and Message are free text with no fixed set of values
' here, and NoKonfirmasiKenek matches the name of the Kenek list row's confirmation number.
Imports System.Runtime.Serialization

<DataContract()> Public Class InputKonfirmasiSuratJalanKenek_Execution

    Private _Result As String
    <DataMember()> Public Property Result As String
        Get
            Return _Result
        End Get
        Set(value As String)
            _Result = value
        End Set
    End Property

    Private _Message As String
    <DataMember()> Public Property Message As String
        Get
            Return _Message
        End Get
        Set(value As String)
            _Message = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing unless it is set, and the serializer then writes it as a nil element.
    ''' </summary>
    Private _NoKonfirmasiKenek As String
    <DataMember()> Public Property NoKonfirmasiKenek As String
        Get
            Return _NoKonfirmasiKenek
        End Get
        Set(value As String)
            _NoKonfirmasiKenek = value
        End Set
    End Property

End Class
