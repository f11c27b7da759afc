' Defines three independent data contracts for a SuratJalan exchange: destination entries,
' available schedule rows and available shipment rows. None of them references another. They can
' be linked only through shared codes: KodeAgen and DestinationPoint appear in both
' DestinasiSuratJalan and DataPengirimanTersediaSuratJalan.
Imports System.Runtime.Serialization

<DataContract()>
Public Class DestinasiSuratJalan

    <DataMember()>
    Public Property KodeDestinasi As String

    <DataMember()>
    Public Property DestinationPoint As String

    <DataMember()>
    Public Property KodeAgen As String

    <DataMember()>
    Public Property NamaAgen As String

End Class

<DataContract()>
Public Class JadwalTersediaSuratJalan

    <DataMember()>
    Public Property KodePerjalanan As String

    ''' <summary>
    ''' WaktuKeberangkatan is a String, so its format is whatever the sender supplies, and nothing
    ''' here parses or validates it.
    ''' </summary>
    <DataMember()>
    Public Property WaktuKeberangkatan As String

    <DataMember()>
    Public Property Origin As String

    <DataMember()>
    Public Property Destination As String

    <DataMember()>
    Public Property NamaTipeBus As String

    <DataMember()>
    Public Property NoPlatKendaraan As String

    <DataMember()>
    Public Property NamaDriver As String

    <DataMember()>
    Public Property Catatan As String

    <DataMember()>
    Public Property QtyPaket As Integer

End Class

<DataContract()>
Public Class DataPengirimanTersediaSuratJalan

    <DataMember()>
    Public Property NoPengiriman As String

    ''' <summary>
    ''' TglPengiriman is also carried as text, so no date conversion or validation happens at this
    ''' layer.
    ''' </summary>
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
    Public Property TelpPenerima As String

    <DataMember()>
    Public Property DestinationPoint As String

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

    ''' <summary>
    ''' KoliAkhir and Qty are separate Integer members, and each defaults to 0 when it is absent
    ''' from the message.
    ''' </summary>
    <DataMember()>
    Public Property KoliAkhir As Integer

End Class
