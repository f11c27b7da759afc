' Defines the serializable data shapes for package shipments, with no behaviour of their own. The
' shapes are a flat shipment history row, a print result that carries Result and Message beside
' the shipment details, a settings object holding a default pickup and three lists, and a
' tariff-check input. Each class is a property bag that DataContractSerializer reads and writes by
' member name, so the property names form the wire format shared with whatever consumes these
' classes.
Imports System.ServiceModel
Imports System.Runtime.Serialization
Imports System.ServiceModel.Description

''' <summary>
''' DataContract makes serialization opt-in: a property without DataMember would be silently
''' dropped, and renaming a DataMember property changes its element name on the wire.
''' </summary>
<DataContract()>
Public Class PengirimanPaketRiwayat
    <DataMember()>
    Public Property NoPengiriman As String
    <DataMember()>
    Public Property TglPengiriman As String
    <DataMember()>
    Public Property TipeCustomer As String
    <DataMember()>
    Public Property NamaCustomer As String
    <DataMember()>
    Public Property NamaPenerima As String
    <DataMember()>
    Public Property AlamatPenerima As String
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
    Public Property Qty As Integer
    <DataMember()>
    Public Property BeratFinal As Decimal
    <DataMember()>
    Public Property PaketKonten As String
    <DataMember()>
    Public Property TotalBiayaKirim As Decimal
    <DataMember()>
    Public Property KodeAgen As String
    <DataMember()>
    Public Property NamaAgenPembuat As String
    <DataMember()>
    Public Property KodeAgenPenerima As String
    <DataMember()>
    Public Property NamaAgenPenerima As String
    <DataMember()>
    Public Property FlagKoli As String
    <DataMember()>
    Public Property KoliAkhir As Decimal
End Class

<DataContract()>
Public Class PrintPengirimanPaket
    <DataMember()>
    Public Property Result As String
    <DataMember()>
    Public Property Message As String
    <DataMember()>
    Public Property NoPengiriman As String
    <DataMember()>
    Public Property TglPengiriman As String
    <DataMember()>
    Public Property TipeCustomer As String
    <DataMember()>
    Public Property KodeCustomer As String
    <DataMember()>
    Public Property NamaCustomer As String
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
    Public Property PickupPoint As String
    <DataMember()>
    Public Property DestinationPoint As String
    <DataMember()>
    Public Property BeratFinal As Decimal
    <DataMember()>
    Public Property QtyOrKoli As Integer
    <DataMember()>
    Public Property Dimensi As String
    <DataMember()>
    Public Property Produk As String
    <DataMember()>
    Public Property PaketKonten As String
    <DataMember()>
    Public Property Layanan As String
    <DataMember()>
    Public Property Asuransi As String
    ''' <summary>
    ''' BiayaAsuransi and TotalBiayaKirim are Decimal, while Asuransi beside them is a String.
    ''' </summary>
    <DataMember()>
    Public Property BiayaAsuransi As Decimal
    <DataMember()>
    Public Property TotalBiayaKirim As Decimal
    <DataMember()>
    Public Property KodeAgenPembuat As String
    <DataMember()>
    Public Property AgenPembuat As String
    <DataMember()>
    Public Property KodeAgenPenerima As String
    <DataMember()>
    Public Property AgenPenerima As String
    <DataMember()>
    Public Property DisclaimerPengirimanPaket As String
    ''' <summary>
    ''' The four discount amounts and percentages are Strings rather than Decimal, so any arithmetic
    ''' on them requires the consumer to parse them first.
    ''' </summary>
    <DataMember()>
    Public Property BesarDiskonUmum As String
    <DataMember()>
    Public Property BesarDiskonSpesial As String
    <DataMember()>
    Public Property PersenDiskonUmum As String
    <DataMember()>
    Public Property PersenDiskonSpesial As String
End Class

<DataContract()>
Public Class PengirimanMotorSetting
    <DataMember()>
    Public Property KodeAgen As String
    <DataMember()>
    Public Property KodePickupDefault As String
    <DataMember()>
    Public Property PickupDefault As String
    <DataMember()>
    Public Property produkList As List(Of ProdukList)
    <DataMember()>
    Public Property pickupPointList As List(Of PickupPointList)
    <DataMember()>
    Public Property destinationPointList As List(Of DestinationPointList)
End Class

<DataContract()>
Public Class CekTarifPengirimanMotor
    <DataMember()>
    Public Property Qty As Integer
    <DataMember()>
    Public Property Asuransi As String
    <DataMember()>
    Public Property NilaiBarang As Decimal
    <DataMember()>
    Public Property KodePickup As String
    <DataMember()>
    Public Property KodeDestinasi As String
    <DataMember()>
    Public Property KodeProduk As String
    <DataMember()>
    Public Property KodeLayanan As String
    <DataMember()>
    Public Property UserId As String
    <DataMember()>
    Public Property Authentication As String
    <DataMember()>
    Public Property Code As String
End Class
