''' <summary>
''' Checks two Service1 helpers without a database: stripping non-digits, and rejecting seat numbers
''' beyond a capacity of 40, such as 41.
''' </summary>
Public Class PureOperationTests

    <Fact>
    Public Sub RemoveNonNumericCharactersKeepsTheDigits()
        Assert.Equal("12", New Service1().RemoveNonNumericCharacters("A12"))
    End Sub

    <Fact>
    Public Sub IsSeatNumberValidChecksCountAndCapacity()
        Dim svc As New Service1()
        Assert.True(svc.IsSeatNumberValid(New List(Of Integer) From {1, 2}, 40, 3))
        Assert.False(svc.IsSeatNumberValid(New List(Of Integer) From {1, 41}, 40, 3))
    End Sub

End Class
