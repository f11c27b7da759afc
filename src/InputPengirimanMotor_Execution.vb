' Returns a shipment-input outcome as Result, Message and NoPengiriman strings.
Imports System.Runtime.Serialization

<DataContract()>
Public Class InputPengirimanMotor_Execution

    <DataMember()>
    Public Property Result As String

    <DataMember()>
    Public Property Message As String

    <DataMember()>
    Public Property NoPengiriman As String

End Class
