''' <summary>
''' Holds one passenger record as a data contract. Every one of its eleven members is a string, so
''' age, seat and time values are neither parsed nor range-checked here.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class DipassPenumpang

    <Runtime.Serialization.DataMember()>
    Public Property Pnr As String

    <Runtime.Serialization.DataMember()>
    Public Property Nama As String

    <Runtime.Serialization.DataMember()>
    Public Property Nik As String

    <Runtime.Serialization.DataMember()>
    Public Property Jekel As String

    <Runtime.Serialization.DataMember()>
    Public Property Phone As String

    <Runtime.Serialization.DataMember()>
    Public Property Umur As String

    <Runtime.Serialization.DataMember()>
    Public Property KotaAsal As String

    <Runtime.Serialization.DataMember()>
    Public Property KotaTiba As String

    ''' <summary>
    ''' WaktuAsal and Jam are separate strings, so joining them into a single moment is left to
    ''' whatever reads this record.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property WaktuAsal As String

    <Runtime.Serialization.DataMember()>
    Public Property Jam As String

    <Runtime.Serialization.DataMember()>
    Public Property Kursi As String

End Class
