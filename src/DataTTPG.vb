' Serializable data contract that groups a ticket identifier with a city, a person's name and a
' departure date and time, all kept as plain strings.
Imports Microsoft.VisualBasic
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.ServiceModel.Web

<DataContract()>
Public Class DataTTPG
    <DataMember()>
    Public Property cityName As String
    <DataMember()>
    Public Property ticketId As String
    <DataMember()>
    Public Property dateDepart As String
    <DataMember()>
    Public Property timeDepart As String
    <DataMember()>
    Public Property name As String
End Class
