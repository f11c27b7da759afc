''' <summary>
''' Holds one shipment row as a flat data contract of twenty members. The members cover customer,
''' recipient, pickup, destination, product and confirmation fields. Every member except QtyOrKoli
''' is a string, so dates and phone numbers pass through unchecked.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class DaftarPengirimanBelumDiambil

    ''' <summary>
    ''' The empty parentheses after each property name declare no parameters and do not change the
    ''' serialized name or shape.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property NoPengiriman() As String

    <Runtime.Serialization.DataMember()>
    Public Property TglPengiriman() As String

    <Runtime.Serialization.DataMember()>
    Public Property TipeCustomer() As String

    <Runtime.Serialization.DataMember()>
    Public Property KodeCustomer() As String

    <Runtime.Serialization.DataMember()>
    Public Property NamaCustomer() As String

    <Runtime.Serialization.DataMember()>
    Public Property AlamatCustomer() As String

    <Runtime.Serialization.DataMember()>
    Public Property TelpCustomer() As String

    <Runtime.Serialization.DataMember()>
    Public Property PIC() As String

    <Runtime.Serialization.DataMember()>
    Public Property NamaPenerima() As String

    <Runtime.Serialization.DataMember()>
    Public Property AlamatPenerima() As String

    <Runtime.Serialization.DataMember()>
    Public Property TelpPenerima() As String

    ''' <summary>
    ''' Each code is stored beside its point name, and nothing here checks that the pair matches.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property KodePickup() As String

    <Runtime.Serialization.DataMember()>
    Public Property PickupPoint() As String

    <Runtime.Serialization.DataMember()>
    Public Property KodeDestinasi() As String

    <Runtime.Serialization.DataMember()>
    Public Property DestinationPoint() As String

    ''' <summary>
    ''' QtyOrKoli is the only Integer member. When deserialized data omits it, it stays 0 rather
    ''' than Nothing, so a zero here can also mean the value was missing.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property QtyOrKoli() As Integer

    <Runtime.Serialization.DataMember()>
    Public Property Produk() As String

    <Runtime.Serialization.DataMember()>
    Public Property PaketKonten() As String

    <Runtime.Serialization.DataMember()>
    Public Property NoKonfirmasiSuratJalan() As String

    <Runtime.Serialization.DataMember()>
    Public Property TglKonfirmasi() As String


End Class
