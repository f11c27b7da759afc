' Stand-in for SQL Server's client (System.Data.SqlClient): SQL Server can't be had here, so these types are
' backed by SQLite through Mono.Data.Sqlite. SqlDataAdapter fills a DataSet with a batch's first result set.

Namespace Global.System.Data.SqlClient

    Public Class SqlDataAdapter
        Private SelectCommand As SqlCommand

        Public Sub New(ByVal pSelectText As String, ByVal pConnection As SqlConnection)
            SelectCommand = New SqlCommand(pSelectText, pConnection)
        End Sub

        ''' <summary>Adds table "Table" with the rows; opens and closes the connection itself when it was closed.</summary>
        Public Function Fill(ByVal pDataSet As DataSet) As Integer
            Dim Connection As SqlConnection = SelectCommand.Connection
            Dim WasClosed As Boolean = Connection.Inner.State <> ConnectionState.Open
            If WasClosed Then Connection.Open()
            Dim Dr As New SqlDataReader(Nothing)
            Try
                SelectCommand.Run(Dr)
            Finally
                If WasClosed Then Connection.Close()
            End Try

            Dim Table As DataTable = pDataSet.Tables.Add("Table")
            For i As Integer = 0 To Dr.Names.Count - 1
                ' The column's type is that of its values (Object when they differ or are all NULL).
                Dim ColumnType As Type = Nothing
                For Each Values As Object() In Dr.Rows
                    If TypeOf Values(i) Is DBNull Then Continue For
                    If ColumnType Is Nothing Then
                        ColumnType = Values(i).GetType()
                    ElseIf ColumnType IsNot Values(i).GetType() Then
                        ColumnType = GetType(Object)
                    End If
                Next
                Dim Name As String = Dr.Names(i)
                Dim n As Integer = 1
                While Table.Columns.Contains(Name)
                    Name = Dr.Names(i) & n
                    n += 1
                End While
                Table.Columns.Add(Name, If(ColumnType, GetType(Object)))
            Next
            For Each Values As Object() In Dr.Rows
                Table.Rows.Add(Values)
            Next
            Return Dr.Rows.Count
        End Function
    End Class

End Namespace
