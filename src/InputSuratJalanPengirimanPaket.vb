' Request contract for creating a delivery document. It bundles the target codes, a list of
' shipment numbers, coordinates and caller credentials.
Imports System.Runtime.Serialization

<DataContract()>
Public Class InputSuratJalanPengirimanPaket
    <DataMember()>
    Public Property KodeDestinasi As String
    <DataMember()>
    Public Property KodePerjalanan As String
    <DataMember()>
    Public Property KodeAgenPenerima As String
    <DataMember()>
    Public Property Catatan As String
    ''' <summary>
    ''' Nothing here stops this list from being Nothing or empty.
    ''' </summary>
    <DataMember()>
    Public Property NoPengiriman As List(Of String)
    ''' <summary>
    ''' Coordinates travel as strings and are not parsed here.
    ''' </summary>
    <DataMember()>
    Public Property Lintang As String
    <DataMember()>
    Public Property Bujur As String
    <DataMember()>
    Public Property UserId As String
    <DataMember()>
    Public Property Authentication As String
    <DataMember()>
    Public Property Code As String
End Class
