' Reply for the Paket confirmation, mirroring InputKonfirmasiSuratJalanKenek_Execution except for
' its third member. That member is NoKonfirmasiSuratJalan, the same name the Agen list row uses.
Imports System.Runtime.Serialization

<DataContract()> Public Class InputKonfirmasiSuratJalanPaket_Execution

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
    ''' Stays Nothing until it is set, and the serializer writes that as a nil element, for example
    ''' in a reply where no number was filled in.
    ''' </summary>
    Private _NoKonfirmasiSuratJalan As String
    <DataMember()> Public Property NoKonfirmasiSuratJalan As String
        Get
            Return _NoKonfirmasiSuratJalan
        End Get
        Set(value As String)
            _NoKonfirmasiSuratJalan = value
        End Set
    End Property

End Class
