''' <summary>
''' Pairs a Result string with a Message string in one serializable response.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class InputClaimBon_Execution

    <Runtime.Serialization.DataMember()>
    Property Result As String

    <Runtime.Serialization.DataMember()>
    Property Message As String

End Class
