' Data contracts for listing and viewing delivery documents. DaftarSuratJalanMasukKeluar groups
' incoming and outgoing SuratJalan lists. SuratJalanInformation wraps a single SuratJalan with
' Result and Message status and its PengirimanPaketSummary rows. None of these types contains
' logic, and only DataMember properties are serialized.
Imports System.Runtime.Serialization

<DataContract()>
Public Class DaftarSuratJalanMasukKeluar
    <DataMember()>
    Public Property SuratJalanMasuk As List(Of SuratJalan)
    <DataMember()>
    Public Property SuratJalanKeluar As List(Of SuratJalan)
End Class
<DataContract()>
Public Class SuratJalan
    <DataMember()>
    Public Property NoSuratJalan As String
    <DataMember()>
    Public Property TglSuratJalan As String
    ''' <summary>
    ''' This property is spelled DestinasiPoint, while the other contracts use DestinationPoint.
    ''' Because element names come from property names, renaming either one changes the wire format.
    ''' </summary>
    <DataMember()>
    Public Property DestinasiPoint As String
    <DataMember()>
    Public Property KodePerjalanan As String
    <DataMember()>
    Public Property WaktuKeberangkatan As String
    <DataMember()>
    Public Property TipeBus As String
    <DataMember()>
    Public Property NoPlatKendaraan As String
    <DataMember()>
    Public Property CatatanJadwal As String
    ''' <summary>
    ''' Unlike the print contract, SuratJalan carries only agent names, with no agent codes.
    ''' </summary>
    <DataMember()>
    Public Property AgenPembuat As String
    <DataMember()>
    Public Property AgenPenerima As String
    <DataMember()>
    Public Property CatatanSuratJalan As String
    ''' <summary>
    ''' StatusKonfirmasi is free text, and this code does not restrict its allowed values.
    ''' </summary>
    <DataMember()>
    Public Property StatusKonfirmasi As String
    <DataMember()>
    Public Property JumlahSTT As Integer
End Class
<DataContract()>
Public Class SuratJalanInformation
    <DataMember()>
    Public Property Result As String
    <DataMember()>
    Public Property Message As String
    <DataMember()>
    Public Property DetailSuratJalan As SuratJalan
    ''' <summary>
    ''' Each summary row carries more fields than DaftarPengirimanDiSJ, such as customer and product
    ''' details.
    ''' </summary>
    <DataMember()>
    Public Property DaftarDataPengirimanDiSJ As List(Of PengirimanPaketSummary)
End Class
<DataContract()>
Public Class PengirimanPaketSummary
    <DataMember()>
    Public Property NoPengiriman As String
    <DataMember()>
    Public Property TipeCustomer As String
    <DataMember()>
    Public Property NamaCustomer As String
    <DataMember()>
    Public Property NamaPenerima As String
    <DataMember()>
    Public Property AlamatPenerima As String
    <DataMember()>
    Public Property DestinationPoint As String
    <DataMember()>
    Public Property NamaProduk As String
    <DataMember()>
    Public Property PaketKonten As String
End Class
