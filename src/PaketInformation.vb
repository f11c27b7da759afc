' Response that wraps one PaketDetail alongside the same Result and Message pair the _Execution
' replies use.
Imports System.Runtime.Serialization

<DataContract()> Public Class PaketInformation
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
    ''' May be Nothing, and is then serialized as nil. PaketDetail must itself be a type the
    ''' DataContractSerializer can handle for a populated reply to serialize.
    ''' </summary>
    Private _DetailPaket As PaketDetail
    <DataMember()> Public Property DetailPaket As PaketDetail
        Get
            Return _DetailPaket
        End Get
        Set(value As PaketDetail)
            _DetailPaket = value
        End Set
    End Property

End Class
