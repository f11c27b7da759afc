''' <summary>
''' Holds one agent's commission summary for the span from TglAwal to TglAkhir as a data contract.
''' Retail and B2B counts and amounts are kept as Decimal. Each group has its own total and status
''' string, and there is also an overall total and status.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class KomisiPaketAgen

    <Runtime.Serialization.DataMember()>
    Public Property KodeAgen() As String

    ''' <summary>
    ''' The period bounds are strings, so their format and their order are not enforced.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property TglAwal() As String

    <Runtime.Serialization.DataMember()>
    Public Property TglAkhir() As String

    ''' <summary>
    ''' Counts use Decimal like the amounts do, so a fractional count would serialize without
    ''' rounding.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property JumlahRetailKirim() As Decimal

    <Runtime.Serialization.DataMember()>
    Public Property NominalSetorRetail() As Decimal

    <Runtime.Serialization.DataMember()>
    Public Property JumlahRetailTerima() As Decimal

    <Runtime.Serialization.DataMember()>
    Public Property NominalTerimaRetail() As Decimal

    ''' <summary>
    ''' This total, like the other totals, is a stored value. Nothing in this class derives it from
    ''' the counts and amounts or checks it against them.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property TotalAkhirRetail() As Decimal

    <Runtime.Serialization.DataMember()>
    Public Property StatusAkhirRetail() As String

    <Runtime.Serialization.DataMember()>
    Public Property JumlahB2BKirim() As Decimal

    <Runtime.Serialization.DataMember()>
    Public Property NominalTerimaB2BKirim() As Decimal

    <Runtime.Serialization.DataMember()>
    Public Property JumlahB2BTerima() As Decimal

    <Runtime.Serialization.DataMember()>
    Public Property NominalTerimaB2BTerima() As Decimal

    <Runtime.Serialization.DataMember()>
    Public Property TotalAkhirB2B() As Decimal

    <Runtime.Serialization.DataMember()>
    Public Property StatusAkhirB2B() As String

    <Runtime.Serialization.DataMember()>
    Public Property TotalAkhirKeseluruhan() As Decimal

    <Runtime.Serialization.DataMember()>
    Public Property StatusAkhirKeseluruhan() As String

End Class
