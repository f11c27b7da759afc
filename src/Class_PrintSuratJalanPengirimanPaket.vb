' Serializable contracts for a printable delivery document: PrintSuratJalanPengiriman carries
' Result and Message status text, header fields, two counts and a nested list of
' DaftarPengirimanDiSJ rows. Both classes are plain property bags with no logic.
' DataContractSerializer writes only members marked DataMember and uses each property name as its
' element name, so renaming a property changes the serialized shape.
Imports System.Runtime.Serialization

<DataContract()>
Public Class PrintSuratJalanPengiriman
    <DataMember()>
    Public Property Result As String
    <DataMember()>
    Public Property Message As String
    <DataMember()>
    Public Property NoSuratJalan As String
    ''' <summary>
    ''' Dates and times are held as plain strings, so no format is enforced here.
    ''' </summary>
    <DataMember()>
    Public Property TglSuratJalan As String
    <DataMember()>
    Public Property DestinationPoint As String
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
    <DataMember()>
    Public Property KodeAgenPembuat As String
    <DataMember()>
    Public Property AgenPembuat As String
    <DataMember()>
    Public Property KodeAgenPenerima As String
    <DataMember()>
    Public Property AgenPenerima As String
    <DataMember()>
    Public Property CatatanSuratJalan As String
    ''' <summary>
    ''' Nothing here keeps JumlahSTT equal to the count of DaftarPengirimanDiSJ, and the two can
    ''' drift apart.
    ''' </summary>
    <DataMember()>
    Public Property JumlahSTT As Integer
    <DataMember()>
    Public Property SJYangKe As Integer
    ''' <summary>
    ''' The property shares its name with its element type, which VB resolves without conflict. The
    ''' list is Nothing until a caller assigns one.
    ''' </summary>
    <DataMember()>
    Public Property DaftarPengirimanDiSJ As List(Of DaftarPengirimanDiSJ)
End Class
<DataContract()>
Public Class DaftarPengirimanDiSJ
    <DataMember()>
    Public Property NoPengiriman As String
    <DataMember()>
    Public Property NamaPenerima As String
    <DataMember()>
    Public Property AlamatPenerima As String
End Class
