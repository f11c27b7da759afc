''' <summary>
''' Groups a bus's manifest lines under one BusId. Each ManifestPerjalananDriverDetail row gives a
''' route, an agent name and a count held as a string.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class ManifestPerjalananDriver

    <Runtime.Serialization.DataMember()>
    Public Property BusId As String

    ''' <summary>
    ''' This list is Nothing when incoming data omits it, and a For Each over it then raises
    ''' NullReferenceException.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property ManifestDetail As List(Of ManifestPerjalananDriverDetail)

End Class

<Runtime.Serialization.DataContract()>
Public Class ManifestPerjalananDriverDetail

    <Runtime.Serialization.DataMember()>
    Public Property Route As String

    <Runtime.Serialization.DataMember()>
    Public Property NamaAgen As String

    <Runtime.Serialization.DataMember()>
    Public Property Jumlah As String

End Class
