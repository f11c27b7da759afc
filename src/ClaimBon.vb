' Defines a serializable claim record. Each property is serialized under its own name, so renaming
' one changes the wire format.
Imports System.Runtime.Serialization

<DataContract()>
Public Class ClaimBon

    ''' <summary>
    ''' These properties have no access modifier, so Visual Basic makes them Public.
    ''' </summary>
    <DataMember()>
    Property Idx As String

    <DataMember()>
    Property UserId As String

    <DataMember()>
    Property Tanggal As String

    <DataMember()>
    Property Status As String

    <DataMember()>
    Property Photo As String

    <DataMember()>
    Property Latitude As String

    <DataMember()>
    Property Longtitude As String

    <DataMember()>
    Property TanggalBayar As String

    ''' <summary>
    ''' Nominal is the only numeric member, and it stays 0 when incoming data omits it.
    ''' </summary>
    <DataMember()>
    Property Nominal As Double

    <DataMember()>
    Property Keterangan As String


End Class
