Imports System.Data.SqlClient

''' <summary>
''' Plain SQL helpers on the main connection, for the report classes.
''' </summary>
Public Module mdlConnection

    ''' <summary>
    ''' Runs a statement that returns no rows on a new connection of its own, which the Finally
    ''' closes even when the statement throws.
    ''' </summary>
    Public Sub ExecQuery(pSql As String)
        Dim Cmd As New SqlCommand
        Cmd.Connection = New SqlConnection(Common.ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = Common.CommandTimeout
        Cmd.CommandText = pSql
        Cmd.Connection.Open()
        Try
            Cmd.ExecuteNonQuery()
        Finally
            Cmd.Connection.Close()
            Cmd.Dispose()
        End Try
    End Sub

    Public Function GetDataTable(pSql As String) As DataTable
        Dim Runner As New SqlRunnerEngine(Common.ConnectionString)
        Runner.SelectScript(pSql)
        ' When the runner produced no data set, callers get an empty table with no columns, so
        ' they can loop over its rows without a null check.
        If Runner.RunnerDataSet Is Nothing Then Return New DataTable()
        Return Runner.RunnerDataSet.Tables(0)
    End Function

End Module
