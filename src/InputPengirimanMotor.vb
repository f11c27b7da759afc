' Holds a shipment-input request as one flat data contract carrying customer details, route codes,
' product and insurance choices, discount and cost figures, coordinates and credentials. Only
' members marked DataMember are read or written.
Imports System.Runtime.Serialization

''' <summary>
''' The contract namespace comes from RensaTix, so moving this class to another namespace
''' changes the wire contract.
''' </summary>
<DataContract()>
Public Class InputPengirimanMotor

    <DataMember()>
    Public Property TipeCustomer As String

    <DataMember()>
    Public Property NamaCustomer As String

    <DataMember()>
    Public Property AlamatCustomer As String

    <DataMember()>
    Public Property TelpCustomer As String

    <DataMember()>
    Public Property Email As String

    <DataMember()>
    Public Property KodePickup As String

    <DataMember()>
    Public Property KodeDestinasi As String

    <DataMember()>
    Public Property KodeProduk As String

    <DataMember()>
    Public Property KodeLayanan As String

    <DataMember()>
    Public Property PaketKonten As String

    ''' <summary>
    ''' Qty is an Integer and the money fields are Decimal, so any of these left out of an incoming
    ''' message deserializes as 0 instead of failing.
    ''' </summary>
    <DataMember()>
    Public Property Qty As Integer

    <DataMember()>
    Public Property Asuransi As String

    <DataMember()>
    Public Property NilaiBarang As Decimal

    <DataMember()>
    Public Property BiayaAsuransi As Decimal

    <DataMember()>
    Public Property PersenDiskon As Decimal

    <DataMember()>
    Public Property Diskon As Decimal

    <DataMember()>
    Public Property PersenDiskonSpesial As Decimal

    <DataMember()>
    Public Property DiskonSpesial As Decimal

    <DataMember()>
    Public Property BiayaKirimDasar As Decimal

    <DataMember()>
    Public Property TotalBiayaTanpaAsuransi As Decimal

    <DataMember()>
    Public Property TotalBiayaKirim As Decimal

    <DataMember()>
    Public Property KodeAgenPenerima As String

    ''' <summary>
    ''' Lintang and Bujur are plain strings, so deserialization does no numeric parsing or range
    ''' check on them.
    ''' </summary>
    <DataMember()>
    Public Property Lintang As String

    <DataMember()>
    Public Property Bujur As String

    <DataMember()>
    Public Property UserId As String

    ''' <summary>
    ''' No Order is set, so the serializer writes these members in alphabetical order rather than
    ''' declaration order, and clients that depend on element order must follow that.
    ''' </summary>
    <DataMember()>
    Public Property Authentication As String

    <DataMember()>
    Public Property Code As String

End Class
