' Stand-in for SQL Server's client (System.Data.SqlClient): SQL Server can't be had here, so these types are
' backed by SQLite through Mono.Data.Sqlite. SqlCommand runs a T-SQL batch statement by statement on SQLite.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    Public Class SqlCommand
        Implements IDisposable

        Public Property Connection As SqlConnection
        Public Property CommandType As CommandType = CommandType.Text
        Public Property CommandTimeout As Integer = 30
        Public Property CommandText As String
        Public ReadOnly Property Parameters As New SqlParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal pCommandText As String, ByVal pConnection As SqlConnection)
            CommandText = pCommandText
            Connection = pConnection
        End Sub

        Public Function ExecuteReader() As SqlDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Function ExecuteReader(ByVal pBehavior As CommandBehavior) As SqlDataReader
            Dim Result As New SqlDataReader(If((pBehavior And CommandBehavior.CloseConnection) <> 0, Connection, Nothing))
            Run(Result)
            Return Result
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Run(Nothing)
        End Function

        ' Runs every statement of the batch in order. The first one that returns columns (as SQL Server's first
        ' result set) is read completely into pResult before the statements after it run; the rest only execute.
        ' Returns the number of rows the other statements changed.
        Friend Function Run(ByVal pResult As SqlDataReader) As Integer
            Dim Affected As Integer = 0
            Dim HaveResult As Boolean = pResult Is Nothing
            For Each Statement As String In SqlDialect.Translate(CommandText)
                Using Cmd As New SqliteCommand(Statement, Connection.Inner)
                    If CommandTimeout > 0 Then Cmd.CommandTimeout = CommandTimeout
                    For Each P As SqlParameter In Parameters.Items
                        Cmd.Parameters.AddWithValue(P.ParameterName, SqlDialect.ToDbValue(P.Value, P.SqlDbType))
                    Next
                    Using Dr As SqliteDataReader = Cmd.ExecuteReader()
                        If Not HaveResult AndAlso Dr.FieldCount > 0 Then
                            HaveResult = True
                            For i As Integer = 0 To Dr.FieldCount - 1
                                pResult.Names.Add(Dr.GetName(i))
                            Next
                            While Dr.Read()
                                Dim Values(Dr.FieldCount - 1) As Object
                                For i As Integer = 0 To Dr.FieldCount - 1
                                    Values(i) = SqlDialect.ReadValue(Dr, i)
                                Next
                                pResult.Rows.Add(Values)
                            End While
                        ElseIf Dr.RecordsAffected > 0 Then
                            Affected += Dr.RecordsAffected
                        End If
                    End Using
                End Using
            Next
            Return Affected
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
