' Serializable menu entry tied to a trip, carrying an integer menu id with title and detail text.
Imports Microsoft.VisualBasic
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.ServiceModel.Web

<DataContract()>
Public Class MenuMakananByPerjalanan
    <DataMember()>
    Public Property kodeMenuId As Integer
    <DataMember()>
    Public Property judulMenu As String
    <DataMember()>
    Public Property detailMenu As String
End Class
