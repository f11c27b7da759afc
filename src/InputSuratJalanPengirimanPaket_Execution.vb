' Response contract with Result and Message status and a NoSuratJalan value.
Imports System.Runtime.Serialization

<DataContract()>
Public Class InputSuratJalanPengirimanPaket_Execution
    <DataMember()>
    Public Property Result As String
    <DataMember()>
    Public Property Message As String
    <DataMember()>
    Public Property NoSuratJalan As String
End Class
