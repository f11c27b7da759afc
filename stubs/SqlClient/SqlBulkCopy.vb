' Stand-in for SQL Server's client (System.Data.SqlClient): SQL Server can't be had here, so these types are
' backed by SQLite through Mono.Data.Sqlite. SqlBulkCopy inserts a DataTable's rows by column ordinal.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    Public Enum SqlBulkCopyOptions
        [Default] = 0
    End Enum

    Public Class SqlBulkCopy
        Implements IDisposable

        Private Connection As SqlConnection
        Private Transaction As SqlTransaction
        Public Property DestinationTableName As String

        Public Sub New(ByVal pConnection As SqlConnection)
            Connection = pConnection
        End Sub

        Public Sub New(ByVal pConnection As SqlConnection, ByVal pOptions As SqlBulkCopyOptions, ByVal pTransaction As SqlTransaction)
            Connection = pConnection
            Transaction = pTransaction
        End Sub

        Public Sub WriteToServer(ByVal pTable As DataTable)
            Dim Table As String = "[" & DestinationTableName.Trim("["c, "]"c) & "]"

            ' Declared types of the destination's columns, so values are stored as the command's parameters store them.
            Dim Types As New List(Of SqlDbType)
            Using Info As New SqliteCommand("PRAGMA table_info(" & Table & ")", Connection.Inner)
                Using Dr As SqliteDataReader = Info.ExecuteReader()
                    While Dr.Read()
                        Types.Add(SqlDialect.TypeOfDeclared(Convert.ToString(Dr("type"))))
                    End While
                End Using
            End Using

            Dim Names As New List(Of String)
            For i As Integer = 0 To pTable.Columns.Count - 1
                Names.Add("@c" & i)
            Next
            Using Cmd As New SqliteCommand("INSERT INTO " & Table & " VALUES (" & String.Join(", ", Names) & ")", Connection.Inner)
                If Transaction IsNot Nothing Then Cmd.Transaction = Transaction.Inner
                For Each Row As DataRow In pTable.Rows
                    Cmd.Parameters.Clear()
                    For i As Integer = 0 To pTable.Columns.Count - 1
                        Cmd.Parameters.AddWithValue(Names(i), SqlDialect.ToDbValue(Row(i), If(i < Types.Count, Types(i), SqlDbType.Variant)))
                    Next
                    Cmd.ExecuteNonQuery()
                Next
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
