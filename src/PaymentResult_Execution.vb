' Data contract that reports a payment execution outcome as a result string plus a message string.
Imports Microsoft.VisualBasic
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.ServiceModel.Web

<DataContract()>
Public Class PaymentResult_Execution
    <DataMember()>
    Public Property Result As String
    <DataMember()>
    Public Property Message As String
End Class
