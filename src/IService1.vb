Imports System.CodeDom
Imports System.ServiceModel
Imports System.Runtime.Serialization

Partial Public Interface I_BRIVETROService

    <OperationContract()> Function ListBusRestoran(UserId As String, Authentication As String, Code As String) As List(Of BusDetailRestoran)
    <OperationContract()> Function ManifestPerjalananRestoran(UserId As String, Authentication As String, Code As String, KodePerjalanan As String) As ManifestPerjalananDriver
    <OperationContract()> Function IsSeatNumberValid(seatNumberList As List(Of Integer), maxCapacity As Integer, totalEmptySeat As Integer) As Boolean

    <OperationContract()> Function ViewListClaimBon(UserId As String, Authentication As String, Code As String) As List(Of ClaimBon)
    <OperationContract()> Function ViewClaimBon(UserId As String, Authentication As String, Code As String, Idx As String) As ClaimBon
    <OperationContract()> Function InsertClaimBon(p_ As InputClaimBon) As InputClaimBon_Execution
    <OperationContract()> Function MenuMakananByPerjalanan(KodePerjalanan As String, UserId As String, Authentication As String, Code As String) As List(Of MenuMakananByPerjalanan)

    <OperationContract()> Function PaymentResult(p_ As PaymentRequest) As PaymentResult_Execution
End Interface


<System.Serializable> Public Class Point
    Public No As Integer
    Public PointCode As String

    Public Sub New(_No As Integer, _Code As String)
        Me.No = _No
        Me.PointCode = _Code
    End Sub
End Class

<System.Serializable> Public Class SeatPoint
    Public No As Integer
    Public SeatNo As String
    Public PointCode As String

    Public Sub New(_No As Integer, _SeatNo As String, _Code As String)
        Me.No = _No
        Me.SeatNo = _SeatNo
        Me.PointCode = _Code
    End Sub
End Class

<DataContract()> Public Class CompositeType

    <DataMember()> Public Property BoolValue() As Boolean

    <DataMember()> Public Property StringValue() As String

End Class
