' Declares the serializable message shapes for a parcel-shipment service: InputPengirimanPaket
' carries a request to record a shipment, InputPengirimanPaket_Execution carries the reply with a
' NoPengiriman, and PengirimanPaketHariIni describes one row of a shipment listing. The classes
' hold data only and compute nothing, so every weight, cost and discount value is whatever the
' sender puts in. The data contract serializer writes and reads only members marked DataMember.
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Runtime.Serialization

''' <summary>
''' Request payload; because no member sets IsRequired, a member missing from an incoming message
''' keeps its default: Nothing for strings and 0 for Integer and Decimal.
''' </summary>
<DataContract()>
Public Class InputPengirimanPaket
    <DataMember()> Public Property TipeCustomer As String
    <DataMember()> Public Property KodeCustomer As String
    <DataMember()> Public Property NamaCustomer As String
    <DataMember()> Public Property AlamatCustomer As String
    <DataMember()> Public Property TelpCustomer As String
    <DataMember()> Public Property Email As String
    <DataMember()> Public Property PIC As String
    <DataMember()> Public Property NamaPenerima As String
    <DataMember()> Public Property AlamatPenerima As String
    <DataMember()> Public Property TelpPenerima As String
    <DataMember()> Public Property KodePickup As String
    <DataMember()> Public Property KodeDestinasi As String
    <DataMember()> Public Property KodeProduk As String
    <DataMember()> Public Property KodeLayanan As String
    <DataMember()> Public Property PaketKonten As String
    <DataMember()> Public Property Qty As Integer
    <DataMember()> Public Property Koli As Integer
    ''' <summary>
    ''' Koli is a whole count while PengaliKoli is Decimal, so the multiplier can be fractional;
    ''' nothing here relates the two.
    ''' </summary>
    <DataMember()> Public Property PengaliKoli As Decimal
    <DataMember()> Public Property FlagKoli As String
    <DataMember()> Public Property Berat As Decimal
    <DataMember()> Public Property Panjang As Decimal
    <DataMember()> Public Property Lebar As Decimal
    <DataMember()> Public Property Tinggi As Decimal
    ''' <summary>
    ''' The caller supplies BeratDimensi and BeratFinal alongside Berat and the three dimensions;
    ''' nothing here derives them, so they can disagree with the measured values.
    ''' </summary>
    <DataMember()> Public Property BeratDimensi As Decimal
    <DataMember()> Public Property BeratFinal As Decimal
    <DataMember()> Public Property Asuransi As String
    <DataMember()> Public Property NilaiBarang As Decimal
    <DataMember()> Public Property BiayaAsuransi As Decimal
    <DataMember()> Public Property PersenDiskon As Decimal
    <DataMember()> Public Property Diskon As Decimal
    <DataMember()> Public Property PersenDiskonSpesial As Decimal
    <DataMember()> Public Property DiskonSpesial As Decimal
    <DataMember()> Public Property BiayaKirimDasar As Decimal
    ''' <summary>
    ''' Nothing here checks TotalBiayaTanpaAsuransi or TotalBiayaKirim against the fee, insurance
    ''' and discount members above them.
    ''' </summary>
    <DataMember()> Public Property TotalBiayaTanpaAsuransi As Decimal
    <DataMember()> Public Property TotalBiayaKirim As Decimal
    <DataMember()> Public Property KodeAgenPenerima As String
    <DataMember()> Public Property Lintang As String
    <DataMember()> Public Property Bujur As String
    <DataMember()> Public Property UserId As String
    ''' <summary>
    ''' Authentication and Code travel in the same message as the shipment fields; this class does
    ''' not check them.
    ''' </summary>
    <DataMember()> Public Property Authentication As String
    <DataMember()> Public Property Code As String
End Class

''' <summary>
''' Reply to a submission; Result and Message are free-form strings, and NoPengiriman carries a
''' shipment number.
''' </summary>
<DataContract()>
Public Class InputPengirimanPaket_Execution
    <DataMember()> Public Property Result As String
    <DataMember()> Public Property Message As String
    <DataMember()> Public Property NoPengiriman As String
End Class

''' <summary>
''' One listing row that pairs codes with names (PickupPoint, DestinationPoint, NamaProduk, the
''' agent names), so a client can display it without separate lookups.
''' </summary>
<DataContract()>
Public Class PengirimanPaketHariIni
    <DataMember()> Public Property NoPengiriman As String
    <DataMember()> Public Property TglPengiriman As String
    <DataMember()> Public Property TipeCustomer As String
    <DataMember()> Public Property NamaCustomer As String
    <DataMember()> Public Property NamaPenerima As String
    <DataMember()> Public Property AlamatPenerima As String
    <DataMember()> Public Property KodePickup As String
    <DataMember()> Public Property PickupPoint As String
    <DataMember()> Public Property KodeDestinasi As String
    <DataMember()> Public Property DestinationPoint As String
    <DataMember()> Public Property KodeProduk As String
    <DataMember()> Public Property NamaProduk As String
    <DataMember()> Public Property Qty As Integer
    <DataMember()> Public Property BeratFinal As Decimal
    <DataMember()> Public Property PaketKonten As String
    <DataMember()> Public Property TotalBiayaKirim As Decimal
    <DataMember()> Public Property KodeAgen As String
    <DataMember()> Public Property NamaAgenPembuat As String
    <DataMember()> Public Property KodeAgenPenerima As String
    <DataMember()> Public Property NamaAgenPenerima As String
    <DataMember()> Public Property FlagKoli As String
    ''' <summary>
    ''' KoliAkhir is Decimal, whereas the request's Koli is Integer, so it can hold a non-whole
    ''' value.
    ''' </summary>
    <DataMember()> Public Property KoliAkhir As Decimal
End Class
