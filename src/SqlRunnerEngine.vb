Imports System.Data.SqlClient

''' <summary>
''' Runs a SELECT text and keeps its result in RunnerDataSet; RunnerDataSet is Nothing when the text fails.
''' </summary>
Public Class SqlRunnerEngine

    Public ConnectionString As String = ""
    Public RunnerDataSet As DataSet = Nothing
    Public MessageException As String = ""

    Public Sub New(pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    Public Sub SelectScript(pScript As String)
        RunnerDataSet = Nothing
        Try
            Dim Result As New DataSet()
            Dim Adapter As New SqlDataAdapter(pScript, New SqlConnection(ConnectionString))
            Adapter.Fill(Result)
            RunnerDataSet = Result
        Catch ex As Exception
            MessageException = ex.Message
        End Try
    End Sub

End Class
