''' <summary>
''' What a data-access call did: its RESULTTYPE, whether rows came back, and the error text on failure.
''' </summary>
Public Class ExecutionResult
    Public Property Result As RESULTTYPE = RESULTTYPE.NOPROCESS
    Public Property IsHasResult As Boolean = False
    Public Property MessageException As String = ""
End Class
