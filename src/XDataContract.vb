' Declares three data-contract shapes that DataContractSerializer-style serializers read and
' write: a flat shipment tracking record that nests a list of status entries, and a separate
' record pairing two string labels with two decimal amounts. The classes hold no logic or
' validation, and every property carries DataMember, so every property is part of the serialized
' form.
Imports System.Runtime.Serialization

''' <summary>
''' Only members marked DataMember are serialized, and property names become element names, so
''' renaming a property changes the wire format for both producers and consumers.
''' </summary>
<DataContract()>
Public Class TrackingPengirimanPaket
    <DataMember()>
    Public Property Result As String
    <DataMember()>
    Public Property Message As String
    <DataMember()>
    Public Property NoPengiriman As String
    ''' <summary>
    ''' Dates here and below are plain strings, so the serializer does no date parsing and the
    ''' format is whatever the producer writes.
    ''' </summary>
    <DataMember()>
    Public Property TglPengiriman As String
    <DataMember()>
    Public Property TipeCustomer As String
    <DataMember()>
    Public Property KodeCustomer As String
    <DataMember()>
    Public Property NamaCustomer As String
    <DataMember()>
    Public Property AlamatCustomer As String
    <DataMember()>
    Public Property TelpCustomer As String
    <DataMember()>
    Public Property PIC As String
    <DataMember()>
    Public Property NamaPenerima As String
    <DataMember()>
    Public Property AlamatPenerima As String
    <DataMember()>
    Public Property TelpPenerima As String
    <DataMember()>
    Public Property KodePickup As String
    <DataMember()>
    Public Property PickupPoint As String
    <DataMember()>
    Public Property KodeDestinasi As String
    <DataMember()>
    Public Property DestinationPoint As String
    <DataMember()>
    Public Property KodeProduk As String
    <DataMember()>
    Public Property NamaProduk As String
    <DataMember()>
    Public Property KodeLayanan As String
    <DataMember()>
    Public Property NamaLayanan As String
    <DataMember()>
    Public Property PaketKonten As String
    <DataMember()>
    Public Property QtyOrKoli As Integer
    <DataMember()>
    Public Property BeratFinal As Decimal
    <DataMember()>
    Public Property Asuransi As String
    <DataMember()>
    Public Property NilaiBarang As Decimal
    <DataMember()>
    Public Property BiayaAsuransi As Decimal
    <DataMember()>
    Public Property BiayaKirimDasar As Decimal
    <DataMember()>
    Public Property Diskon As Decimal
    <DataMember()>
    Public Property TotalBiayaKirim As Decimal
    <DataMember()>
    Public Property KodeStatus As String
    <DataMember()>
    Public Property NamaStatus As String
    <DataMember()>
    Public Property TglStatus As String
    <DataMember()>
    Public Property KodeAgen As String
    <DataMember()>
    Public Property NamaAgen As String
    <DataMember()>
    Public Property NoSuratJalan As String
    <DataMember()>
    Public Property TglSuratJalan As String
    <DataMember()>
    Public Property KodeAgenPenerima As String
    <DataMember()>
    Public Property NamaAgenPenerima As String
    <DataMember()>
    Public Property NoKonfirmasiKenek As String
    <DataMember()>
    Public Property TglKonfirmasiKenek As String
    <DataMember()>
    Public Property NoKonfirmasiSuratJalan As String
    <DataMember()>
    Public Property TglKonfirmasi As String
    ''' <summary>
    ''' There is no initializer, so this list stays Nothing on a new instance or when the element is
    ''' absent; callers should check before iterating.
    ''' </summary>
    <DataMember()>
    Public Property DaftarTrackingStatus As List(Of DaftarTrackingStatus)
    ''' <summary>
    ''' Binary content travels as Base64 text, which grows the payload by about a third, for example
    ''' 3000 bytes become 4000 characters.
    ''' </summary>
    <DataMember()>
    Public Property SignatureBase64String As String
    <DataMember()>
    Public Property FotoBase64String As String

End Class
''' <summary>
''' Each entry repeats NoPengiriman, but nothing in these classes checks that it matches the parent
''' record.
''' </summary>
<DataContract()>
Public Class DaftarTrackingStatus
    <DataMember()>
    Public Property NoPengiriman As String
    <DataMember()>
    Public Property KodeStatus As String
    <DataMember()>
    Public Property NamaStatus As String
    ''' <summary>
    ''' Lintang and Bujur are strings, so no numeric range or format is enforced.
    ''' </summary>
    <DataMember()>
    Public Property Lintang As String
    <DataMember()>
    Public Property Bujur As String
    <DataMember()>
    Public Property Catatan As String
    <DataMember()>
    Public Property CB As String
    <DataMember()>
    Public Property CO As String
End Class
<DataContract()>
Public Class KomisiPaketKenek
    <DataMember()>
    Public Property KodeKenek As String
    <DataMember()>
    Public Property BulanLalu As String
    <DataMember()>
    Public Property BulanIni As String
    ''' <summary>
    ''' These Decimal amounts default to 0 when the element is missing.
    ''' </summary>
    <DataMember()>
    Public Property NominalBulanLalu As Decimal
    <DataMember()>
    Public Property NominalBulanIni As Decimal

End Class
