' Holds plain data contracts for DataContractSerializer, where each class is a set of
' auto-properties and only members marked DataMember are serialized. No Name or Order is set, so
' each element is named after its property and members serialize alphabetically, which means
' renaming a property changes the wire format. InputPengambilanPaket and TrackingFilter carry
' UserId, Authentication and Code alongside their data, and the _Execution classes hold what comes
' back.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class PaketDetail
    <DataMember()> Public Property NoPengiriman As String
    ''' <summary>
    ''' Dates are kept as strings, so this contract neither parses nor enforces any format.
    ''' </summary>
    <DataMember()> Public Property TglPengiriman As String
    <DataMember()> Public Property TipeCustomer As String
    <DataMember()> Public Property KodeCustomer As String
    <DataMember()> Public Property NamaCustomer As String
    <DataMember()> Public Property AlamatCustomer As String
    <DataMember()> Public Property TelpCustomer As String
    <DataMember()> Public Property PIC As String
    <DataMember()> Public Property NamaPenerima As String
    <DataMember()> Public Property AlamatPenerima As String
    <DataMember()> Public Property TelpPenerima As String
    <DataMember()> Public Property KodePickup As String
    <DataMember()> Public Property PickupPoint As String
    <DataMember()> Public Property KodeDestinasi As String
    <DataMember()> Public Property DestinationPoint As String
    ''' <summary>
    ''' Because this is an Integer, a missing element on deserialization leaves 0 rather than
    ''' Nothing, since no member sets IsRequired.
    ''' </summary>
    <DataMember()> Public Property QtyOrKoli As Integer
    <DataMember()> Public Property Produk As String
    <DataMember()> Public Property PaketKonten As String
End Class

<DataContract()> _
Public Class InputPengambilanPaket
    <DataMember()> Public Property NoPengiriman As String
    <DataMember()> Public Property NamaPenerima As String
    ''' <summary>
    ''' Both image fields are plain strings, and nothing in this class checks or decodes their
    ''' contents.
    ''' </summary>
    <DataMember()> Public Property SignatureBase64String As String
    <DataMember()> Public Property FotoBase64String As String
    <DataMember()> Public Property Catatan As String
    <DataMember()> Public Property Lintang As String
    <DataMember()> Public Property Bujur As String

    ''' <summary>
    ''' These three members travel as ordinary elements in the same message as the data fields.
    ''' </summary>
    <DataMember()> Public Property UserId As String
    <DataMember()> Public Property Authentication As String
    <DataMember()> Public Property Code As String
End Class

<DataContract()> _
Public Class InputPengambilanPaket_Execution
    ''' <summary>
    ''' Result is a free string, so no fixed set of status values is defined here.
    ''' </summary>
    <DataMember()> Public Property Result As String
    <DataMember()> Public Property Message As String
End Class

<DataContract()> _
Public Class DaftarPengambilanPaket
    <DataMember()> Public Property NoPengiriman As String
    <DataMember()> Public Property TglPengiriman As String
    <DataMember()> Public Property TipeCustomer As String
    <DataMember()> Public Property KodeCustomer As String
    <DataMember()> Public Property NamaCustomer As String
    <DataMember()> Public Property TelpCustomer As String
    <DataMember()> Public Property PIC As String
    <DataMember()> Public Property NamaPenerima As String
    <DataMember()> Public Property AlamatPenerima As String
    <DataMember()> Public Property TelpPenerima As String
    <DataMember()> Public Property QtyOrKoli As Integer
    <DataMember()> Public Property Produk As String
    <DataMember()> Public Property PaketKonten As String

    ''' <summary>
    ''' Unlike PaketDetail, this class has no AlamatCustomer, KodePickup, PickupPoint, KodeDestinasi
    ''' or DestinationPoint but adds these two, so the two types do not match on the wire.
    ''' </summary>
    <DataMember()> Public Property TglPengambilanPaket As String
    <DataMember()> Public Property CatatanPengambilanPaket As String
End Class

<DataContract()> _
Public Class TrackingFilter
    <DataMember()> Public Property NoPengiriman As String
    <DataMember()> Public Property TglPengiriman As String
    <DataMember()> Public Property NamaPengirim As String
    <DataMember()> Public Property TelpPengirim As String
    <DataMember()> Public Property NamaPenerima As String
    <DataMember()> Public Property TelpPenerima As String

    ''' <summary>
    ''' These are the same three string members as in InputPengambilanPaket.
    ''' </summary>
    <DataMember()> Public Property UserId As String
    <DataMember()> Public Property Authentication As String
    <DataMember()> Public Property Code As String
End Class

<DataContract()> _
Public Class TrackingFilter_Execution
    ''' <summary>
    ''' No class inherits from another, so a change to a shared member such as NoPengiriman must be
    ''' repeated in every class that has it.
    ''' </summary>
    <DataMember()> Public Property NoPengiriman As String
    <DataMember()> Public Property TglPengiriman As String
    <DataMember()> Public Property TipeCustomer As String
    <DataMember()> Public Property NamaCustomer As String
    <DataMember()> Public Property TelpCustomer As String
    <DataMember()> Public Property NamaPenerima As String
    <DataMember()> Public Property TelpPenerima As String
    <DataMember()> Public Property AsalTujuan As String
    <DataMember()> Public Property PaketKonten As String
    <DataMember()> Public Property AgenPengirim As String
    <DataMember()> Public Property AgenPenerima As String
End Class
