''' <summary>
''' Holds one bus trip record as a data contract. Only DataMember properties are serialized, each
''' under its own property name. All eight values, including the three times, are plain strings with
''' no parsing or validation.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class BusDetailRestoran

    <Runtime.Serialization.DataMember()>
    Public Property KodePerjalanan As String

    <Runtime.Serialization.DataMember()>
    Public Property NoPlat As String

    <Runtime.Serialization.DataMember()>
    Public Property Rute As String

    <Runtime.Serialization.DataMember()>
    Public Property NamaDriver As String

    <Runtime.Serialization.DataMember()>
    Public Property NamaKenek As String

    <Runtime.Serialization.DataMember()>
    Public Property WaktuKeberangkatan As String

    <Runtime.Serialization.DataMember()>
    Public Property WaktuSampai As String

    <Runtime.Serialization.DataMember()>
    Public Property WaktuTibaRestoran As String

End Class
