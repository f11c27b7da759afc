' Carries the input for a claim, pairing a date, location coordinates, a status, a photo and a
' note with user, authentication and code strings.
Imports Microsoft.VisualBasic
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.ServiceModel.Web

Public Class InputClaimBon
    <DataMember()>
    Public Property Tanggal As String
    <DataMember()>
    Public Property Latitude As String
    <DataMember()>
    Public Property Longitude As String
    <DataMember()>
    Public Property Status As String
    <DataMember()>
    Public Property Photo As String
    ''' <summary>
    ''' Nominal is the only numeric member. Every other value, including the date and coordinates,
    ''' is kept as a string and is not parsed or checked here.
    ''' </summary>
    <DataMember()>
    Public Property Nominal As Double
    <DataMember()>
    Public Property Keterangan As String
    <DataMember()>
    Public Property UserId As String
    <DataMember()>
    Public Property Authentication As String
    <DataMember()>
    Public Property Code As String
End Class
