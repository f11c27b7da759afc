' Carries the response of a tariff check as a data contract. Status text, product fields, decimal
' cost and discount figures and a nested list of DaftarPerjalananTersedia items are serialized
' together, and nothing is computed here.
Imports System.Runtime.Serialization

<DataContract()>
Public Class CekTarifPengirimanMotor_Execution

    <DataMember()>
    Public Property Result As String

    <DataMember()>
    Public Property Message As String

    <DataMember()>
    Public Property KodeProduk As String

    <DataMember()>
    Public Property Produk As String

    <DataMember()>
    Public Property BiayaAsuransi As Decimal

    <DataMember()>
    Public Property PersenDiskonSpesial As Decimal

    <DataMember()>
    Public Property NilaiDiskonSpesial As Decimal

    <DataMember()>
    Public Property PersenDiskonUmum As Decimal

    <DataMember()>
    Public Property NilaiDiskonUmum As Decimal

    <DataMember()>
    Public Property BiayaKirimDasar As Decimal

    <DataMember()>
    Public Property TotalBiayaTanpaAsuransi As Decimal

    <DataMember()>
    Public Property TotalBiayaKirim As Decimal
    <DataMember()>
    Public Property Catatan As String

    <DataMember()>
    Public Property KodeAgenTujuan As String

    <DataMember()>
    Public Property AgenTujuan As String

    ''' <summary>
    ''' The wire element name keeps this property's lower-case spelling, so renaming it or changing
    ''' its case breaks existing clients. A missing element leaves the list Nothing rather than
    ''' empty.
    ''' </summary>
    <DataMember()>
    Public Property daftarPerjalananTersediaList As List(Of DaftarPerjalananTersedia)

End Class
