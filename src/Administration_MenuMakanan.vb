Imports System.Data.SqlClient

''' <summary>
''' Data access class for the Administration_MenuMakanan table. Each public operation builds one SQL
''' batch and runs it in one of two ways: on a connection the operation opens itself, when the
''' instance was built with a connection string, or on the command of a shared SqlTrans. Any rows
''' the batch returns are loaded into Rows, and the ExecutionResult is recorded in
''' LastExecutionResult. Rows, UpdateRow, InsertRow and the stored update key all live on the
''' instance, so each call that reads rows replaces what the previous call left there.
''' </summary>
Public Class Administration_MenuMakanan
    Public ConnectionString As String = ""
    ''' <summary>
    ''' CloseConnection means that closing the reader also closes the private connection in
    ''' standalone mode. The transaction path calls ExecuteReader without this value, so the shared
    ''' connection stays open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Replaced at the end of every operation with the same object that the operation returns.
    ''' IsKeyAvailable also updates it, through GetDataByKey.
    ''' </summary>
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    ''' <summary>
    ''' Filled by AssignResult from the rows returned by the last batch. It is cleared first, so it
    ''' never mixes results from two calls.
    ''' </summary>
    Public Rows As List(Of Administration_MenuMakananRow) = New List(Of Administration_MenuMakananRow)
    ''' <summary>
    ''' Holds the single row loaded by BeginUpdate. Callers edit its fields and then call Update,
    ''' which sends these values for the key that BeginUpdate stored.
    ''' </summary>
    Public UpdateRow As Administration_MenuMakananRow = New Administration_MenuMakananRow
    ''' <summary>
    ''' Rows queued for BulkInsert. The list is emptied only after a bulk copy succeeds, so a failed
    ''' copy leaves the rows queued.
    ''' </summary>
    Public InsertRow As List(Of Administration_MenuMakananRow) = New List(Of Administration_MenuMakananRow)
    ''' <summary>
    ''' Rebuilt by PrepareNewColName each time the DataTable property is read.
    ''' </summary>
    Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
    ''' <summary>
    ''' Set only by the SqlTrans constructor. While it is Nothing, each operation opens and closes
    ''' its own connection from ConnectionString.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Key captured by BeginUpdate and used by Update. It stays 0 until BeginUpdate runs, and
    ''' Update does nothing while it is 0.
    ''' </summary>
    Private pkKodeMenuId As Integer = 0
    ''' <summary>
    ''' All the templates share one column order, which AssignResult and BeginUpdate read by ordinal
    ''' (0 for KodeMenuId through 9 for MO). Any change to a column list has to keep that order.
    ''' </summary>
    Private FAdministration_MenuMakananSA As String = "SELECT [KodeMenuId], [KodeRestoran], [KodeTipeBus], [JudulMenu], [DetailMenu], [Status], [CB], [CO], [MB], [MO] FROM [Administration_MenuMakanan];"
    ''' <summary>
    ''' {0} is filled by String.Format with caller-supplied predicate text. For example, Filter
    ''' "[KodeMenuId] &gt; 10" yields "... FROM [Administration_MenuMakanan] WHERE [KodeMenuId] &gt;
    ''' 10;".
    ''' </summary>
    Private FAdministration_MenuMakananSAF As String = "SELECT [KodeMenuId], [KodeRestoran], [KodeTipeBus], [JudulMenu], [DetailMenu], [Status], [CB], [CO], [MB], [MO] FROM [Administration_MenuMakanan] WHERE {0};"
    ''' <summary>
    ''' {1} is the row count and {0} the predicate. Filter "[KodeMenuId] &gt; 10" with NumberOfRows
    ''' 5 gives "SELECT TOP 5 ... WHERE [KodeMenuId] &gt; 10;".
    ''' </summary>
    Private FAdministration_MenuMakananSAFTOPN As String = "SELECT TOP {1} [KodeMenuId], [KodeRestoran], [KodeTipeBus], [JudulMenu], [DetailMenu], [Status], [CB], [CO], [MB], [MO] FROM [Administration_MenuMakanan] WHERE {0};"
    Private FAdministration_MenuMakananSK As String = "SELECT [KodeMenuId], [KodeRestoran], [KodeTipeBus], [JudulMenu], [DetailMenu], [Status], [CB], [CO], [MB], [MO] FROM [Administration_MenuMakanan] WHERE [KodeMenuId] = @pKodeMenuId;"
    ''' <summary>
    ''' The INSERT leaves KodeMenuId out so the database assigns it. The trailing SELECT reads the
    ''' new row back through SCOPE_IDENTITY(), which is how Insert ends with the stored row, key
    ''' included, in Rows.
    ''' </summary>
    Private FAdministration_MenuMakananI As String = "INSERT INTO [Administration_MenuMakanan] ([KodeRestoran], [KodeTipeBus], [JudulMenu], [DetailMenu], [Status], [CB], [CO], [MB], [MO]) VALUES (@pKodeRestoran, @pKodeTipeBus, @pJudulMenu, @pDetailMenu, @pStatus, @pCB, @pCO, @pMB, @pMO); SELECT [KodeMenuId], [KodeRestoran], [KodeTipeBus], [JudulMenu], [DetailMenu], [Status], [CB], [CO], [MB], [MO] FROM [Administration_MenuMakanan] WHERE [KodeMenuId] = SCOPE_IDENTITY();"
    ''' <summary>
    ''' The SELECT runs before the DELETE in the same batch, so the reader returns the row as it was
    ''' just before removal.
    ''' </summary>
    Private FAdministration_MenuMakananD As String = "SELECT [KodeMenuId], [KodeRestoran], [KodeTipeBus], [JudulMenu], [DetailMenu], [Status], [CB], [CO], [MB], [MO] FROM [Administration_MenuMakanan] WHERE [KodeMenuId] = @pKodeMenuId; DELETE FROM [Administration_MenuMakanan] WHERE [KodeMenuId] = @pKodeMenuId;"
    ''' <summary>
    ''' Both {0} slots receive the same predicate, so the SELECT returns the rows that the DELETE
    ''' then removes.
    ''' </summary>
    Private FAdministration_MenuMakananDF As String = "SELECT [KodeMenuId], [KodeRestoran], [KodeTipeBus], [JudulMenu], [DetailMenu], [Status], [CB], [CO], [MB], [MO] FROM [Administration_MenuMakanan] WHERE {0}; DELETE FROM [Administration_MenuMakanan] WHERE {0};"
    Private FAdministration_MenuMakananT As String = "TRUNCATE TABLE [Administration_MenuMakanan];"
    Private FAdministration_MenuMakananU As String = "UPDATE [Administration_MenuMakanan] SET [KodeRestoran] = @pKodeRestoran, [KodeTipeBus] = @pKodeTipeBus, [JudulMenu] = @pJudulMenu, [DetailMenu] = @pDetailMenu, [Status] = @pStatus, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [KodeMenuId] = @pkKodeMenuId; SELECT [KodeMenuId], [KodeRestoran], [KodeTipeBus], [JudulMenu], [DetailMenu], [Status], [CB], [CO], [MB], [MO] FROM [Administration_MenuMakanan] WHERE [KodeMenuId] = @pkKodeMenuId;"
    ''' <summary>
    ''' Here the SELECT comes before the UPDATE, so the rows returned show values from before {1} is
    ''' applied. {1} is a SET list such as "[Status] = 'B'".
    ''' </summary>
    Private FAdministration_MenuMakananUF As String = "SELECT [KodeMenuId], [KodeRestoran], [KodeTipeBus], [JudulMenu], [DetailMenu], [Status], [CB], [CO], [MB], [MO] FROM [Administration_MenuMakanan] WHERE {0}; UPDATE [Administration_MenuMakanan] SET {1} WHERE {0};"

    Public ReadOnly Property Row() As Administration_MenuMakananRow
        Get
            ' Rows(0) throws ArgumentOutOfRangeException when the last query returned nothing, so
            ' check RowCount first.
            Return Rows(0)
        End Get
    End Property

    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh typed DataTable from Rows on every read, with KodeMenuId as Integer and CO
    ''' and MO as Date. It then renames the columns to the labels from PrepareNewColName through
    ''' ReplaceColumnName.
    ''' </summary>
    Public ReadOnly Property Administration_MenuMakananDataTable As DataTable
        Get
            Dim dt As DataTable = New DataTable("Administration_MenuMakanan")
            dt.Columns.Add("KodeMenuId", GetType(Integer))
            dt.Columns.Add("KodeRestoran", GetType(String))
            dt.Columns.Add("KodeTipeBus", GetType(String))
            dt.Columns.Add("JudulMenu", GetType(String))
            dt.Columns.Add("DetailMenu", GetType(String))
            dt.Columns.Add("Status", GetType(String))
            dt.Columns.Add("CB", GetType(String))
            dt.Columns.Add("CO", GetType(Date))
            dt.Columns.Add("MB", GetType(String))
            dt.Columns.Add("MO", GetType(Date))
            ' DataRowCollection.Add with an object array fills columns by position, so the ten
            ' values must follow the column order added above.
            For Each MenuRow As Administration_MenuMakananRow In Rows
                Dim nRow() As Object = {MenuRow.KodeMenuId, MenuRow.KodeRestoran, MenuRow.KodeTipeBus, MenuRow.JudulMenu, MenuRow.DetailMenu, MenuRow.Status, MenuRow.CB, MenuRow.CO, MenuRow.MB, MenuRow.MO}
                dt.Rows.Add(nRow)
            Next
            PrepareNewColName()
            Return ReplaceColumnName(dt, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Each pair maps a column name to a label with spaces, for example "KodeMenuId" to "Kode Menu
    ''' Id". The list is cleared first so repeated reads of the DataTable property don't add
    ''' duplicates.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodeMenuId", "Kode Menu Id"))
        SubColNameList.Add(New SubsColName("KodeRestoran", "Kode Restoran"))
        SubColNameList.Add(New SubsColName("KodeTipeBus", "Kode Tipe Bus"))
        SubColNameList.Add(New SubsColName("JudulMenu", "Judul Menu"))
        SubColNameList.Add(New SubsColName("DetailMenu", "Detail Menu"))
        SubColNameList.Add(New SubsColName("Status", "Status"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub

    ''' <summary>
    ''' Standalone mode: each operation opens a new connection from this string and closes it before
    ''' returning.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode: operations run through the SqlCmd of the given SqlTrans and never open or
    ''' close its connection. BulkInsert uses its SqlCon and SqlTrn instead.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Reads every row of the table into Rows. The result is EMPTY when no row comes back and
    ''' SUCCESS otherwise.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDR As SqlClient.SqlDataReader = Nothing
        ' The connection is opened outside the Try, so a failed Open reaches the caller as an
        ' exception rather than as a FAILED result.
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_MenuMakananSA
            SqlCmd.Connection.Open()
        Else
            ' On the shared command only the text, type and timeout change; its connection and
            ' transaction are whatever SqlTrans set up.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_MenuMakananSA
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)

            Else
                ' The shared command may still carry parameters from an earlier call, and clearing
                ' them keeps them out of this batch.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()

            End If
            ' AssignResult replaces Rows and reports whether any row was read. The reader is then
            ' closed at once, which in standalone mode also closes the connection through
            ' CommandBehaviour.
            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing
            ' The status comes from Rows, so a query matching nothing is EMPTY, not a failure.
            ' FAILED is set only by the Catch.
            If Rows.Count = 0 Then Result.Result = RESULTTYPE.EMPTY Else Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        ' Also reached after a caught exception, so a reader left open by a failure is closed
        ' here.
        If SqlDR IsNot Nothing Then SqlDR.Close()
        ' Only a command this method created is closed and disposed. The shared SqlTrans command
        ' must stay usable for later calls.
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Loads the rows whose KodeMenuId equals the given key into Rows. The result is EMPTY when
    ''' nothing matches and SUCCESS otherwise.
    ''' </summary>
    Public Function GetDataByKey(ByVal pKodeMenuId As Integer) As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDR As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_MenuMakananSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_MenuMakananSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' In both branches the command starts with no parameters, so index 0 is the key
                ' either way.
                SqlCmd.Parameters.Add("@pKodeMenuId", SqlDbType.Int)
                SqlCmd.Parameters(0).Value = pKodeMenuId
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)

            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeMenuId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeMenuId
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()

            End If
            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing
            If Rows.Count = 0 Then Result.Result = RESULTTYPE.EMPTY Else Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlDR IsNot Nothing Then SqlDR.Close()
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Filter is a complete SQL predicate placed as-is into the WHERE clause. It takes no
    ''' parameters, so any literal values must already be written in SQL form, such as quoted
    ''' strings.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDR As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FAdministration_MenuMakananSAF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_MenuMakananSAF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)

            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()

            End If
            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing
            If Rows.Count = 0 Then Result.Result = RESULTTYPE.EMPTY Else Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlDR IsNot Nothing Then SqlDR.Close()
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Returns at most NumberOfRows rows matching Filter. With no ORDER BY, the database decides
    ''' which rows TOP picks.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDR As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            ' The integer is formatted into the text, so NumberOfRows 0 gives TOP 0, which returns
            ' nothing and an EMPTY result.
            SqlCmd.CommandText = String.Format(FAdministration_MenuMakananSAFTOPN, Filter, NumberOfRows)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_MenuMakananSAFTOPN, Filter, NumberOfRows)
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)

            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()

            End If
            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing
            If Rows.Count = 0 Then Result.Result = RESULTTYPE.EMPTY Else Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlDR IsNot Nothing Then SqlDR.Close()
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Inserts one row from the nine column values, storing any argument passed as Nothing as NULL.
    ''' On success, Rows holds the new row with its generated KodeMenuId.
    ''' </summary>
    Public Function Insert(ByVal pKodeRestoran As Object, ByVal pKodeTipeBus As Object, ByVal pJudulMenu As Object, ByVal pDetailMenu As Object, ByVal pStatus As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object,
ByVal pMO As Object) As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDR As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_MenuMakananI
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_MenuMakananI
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                ' IIf evaluates both branches, which is harmless here because each branch is a
                ' plain value. The effect is that Nothing becomes DBNull.Value.
                SqlCmd.Parameters(0).Value = IIf(pKodeRestoran Is Nothing, DBNull.Value, pKodeRestoran)
                SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                SqlCmd.Parameters(1).Value = IIf(pKodeTipeBus Is Nothing, DBNull.Value, pKodeTipeBus)
                SqlCmd.Parameters.Add("@pJudulMenu", SqlDbType.VarChar)
                SqlCmd.Parameters(2).Value = IIf(pJudulMenu Is Nothing, DBNull.Value, pJudulMenu)
                SqlCmd.Parameters.Add("@pDetailMenu", SqlDbType.VarChar)
                SqlCmd.Parameters(3).Value = IIf(pDetailMenu Is Nothing, DBNull.Value, pDetailMenu)
                SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlCmd.Parameters(4).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlCmd.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                ' CO and MO are sent as DateTime, so a value that can't convert fails at execution
                ' and yields FAILED.
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlCmd.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlCmd.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlCmd.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)

            Else
                ' The parameters are added in the same order as the first branch, so the indexes
                ' assigned below line up with the Add calls.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeRestoran Is Nothing, DBNull.Value, pKodeRestoran)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeTipeBus Is Nothing, DBNull.Value, pKodeTipeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pJudulMenu", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pJudulMenu Is Nothing, DBNull.Value, pJudulMenu)
                SqlTransObj.SqlCmd.Parameters.Add("@pDetailMenu", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pDetailMenu Is Nothing, DBNull.Value, pDetailMenu)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()

            End If
            ' Because of the SELECT in the insert batch, IsHasResult tells whether the new row
            ' could be read back.
            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing
            ' Unlike the read methods, this sets SUCCESS even when no row came back; IsHasResult
            ' tells the two cases apart.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlDR IsNot Nothing Then SqlDR.Close()
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Deletes the row with the given key and leaves its former contents in Rows. IsHasResult is
    ''' False when no row had that key, while the result still reports SUCCESS.
    ''' </summary>
    Public Function DeleteByKey(ByVal pKodeMenuId As Integer) As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDR As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_MenuMakananD
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_MenuMakananD
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pKodeMenuId", SqlDbType.Int)
                SqlCmd.Parameters(0).Value = pKodeMenuId
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)

            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeMenuId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeMenuId
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()

            End If
            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlDR IsNot Nothing Then SqlDR.Close()
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Deletes every row matching Filter, first returning those rows into Rows. The same text fills
    ''' both WHERE clauses, so the rows returned are the rows deleted.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDR As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            ' An empty Filter produces "WHERE ;", which the server rejects before running
            ' anything, so the method returns FAILED and deletes nothing.
            SqlCmd.CommandText = String.Format(FAdministration_MenuMakananDF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_MenuMakananDF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)

            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()

            End If
            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlDR IsNot Nothing Then SqlDR.Close()
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Empties the whole table. TRUNCATE returns no rows, so AssignResult leaves Rows empty and
    ''' IsHasResult False.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDR As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_MenuMakananT
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_MenuMakananT
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)

            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()

            End If
            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlDR IsNot Nothing Then SqlDR.Close()
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' First step of a keyed update: stores the key for Update, clears Rows and copies the matching
    ''' row into UpdateRow. The result is EMPTY when no row has the key, and IsHasResult keeps its
    ''' default because AssignResult isn't used.
    ''' </summary>
    Public Function BeginUpdate(ByVal pKodeMenuId As Integer) As ExecutionResult
        pkKodeMenuId = pKodeMenuId
        Dim Result As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDR As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_MenuMakananSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_MenuMakananSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pKodeMenuId", SqlDbType.Int)
                SqlCmd.Parameters(0).Value = pKodeMenuId
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)

            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeMenuId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeMenuId
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()

            End If
            ' UpdateRow is replaced so that fields from an earlier row don't survive when no row
            ' matches.
            Rows.Clear()
            UpdateRow = New Administration_MenuMakananRow
            ' Starts at EMPTY and changes to SUCCESS on the first row read, so a key with no row
            ' leaves EMPTY.
            Result.Result = RESULTTYPE.EMPTY
            While SqlDR.Read
                ' A NULL key reads as 0, and the nullable text columns become Nothing, matching
                ' AssignResult.
                If SqlDR.IsDBNull(0) Then UpdateRow.KodeMenuId = 0 Else UpdateRow.KodeMenuId = SqlDR(0)
                UpdateRow.KodeRestoran = IIf(SqlDR.IsDBNull(1), Nothing, SqlDR(1))
                UpdateRow.KodeTipeBus = IIf(SqlDR.IsDBNull(2), Nothing, SqlDR(2))
                UpdateRow.JudulMenu = IIf(SqlDR.IsDBNull(3), Nothing, SqlDR(3))
                UpdateRow.DetailMenu = IIf(SqlDR.IsDBNull(4), Nothing, SqlDR(4))
                UpdateRow.Status = IIf(SqlDR.IsDBNull(5), Nothing, SqlDR(5))
                UpdateRow.CB = SqlDR(6)
                UpdateRow.CO = SqlDR(7)
                UpdateRow.MB = IIf(SqlDR.IsDBNull(8), Nothing, SqlDR(8))
                UpdateRow.MO = IIf(SqlDR.IsDBNull(9), Nothing, SqlDR(9))
                Result.Result = RESULTTYPE.SUCCESS
            End While
            SqlDR.Close()
            SqlDR = Nothing
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlDR IsNot Nothing Then SqlDR.Close()
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Second step of a keyed update: writes every non-key field of UpdateRow to the row whose key
    ''' BeginUpdate stored, then reads that row back into Rows. Without a prior BeginUpdate the key
    ''' is 0, and an empty ExecutionResult is returned without touching the database or
    ''' LastExecutionResult.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' For an Integer, Nothing compares as 0, so this test means no key has been stored.
        If pkKodeMenuId = Nothing Then Return New ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDR As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_MenuMakananU
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_MenuMakananU
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Runs GetDataByKey on its own connection before the update. That replaces Rows
                ' and LastExecutionResult, and both are overwritten again by this method's own
                ' results below.
                GetDataByKey(pkKodeMenuId)
                ' Parameters bind to the SQL by name. Their position only matters for the
                ' Parameters(n) assignments that follow each Add.
                SqlCmd.Parameters.Add("@pkKodeMenuId", SqlDbType.Int)
                SqlCmd.Parameters(0).Value = pkKodeMenuId
                SqlCmd.Parameters.Add("@ppkKodeMenuId", SqlDbType.Int)
                SqlCmd.Parameters(1).Value = UpdateRow.KodeMenuId
                SqlCmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                SqlCmd.Parameters(2).Value = IIf(UpdateRow.KodeRestoran Is Nothing, DBNull.Value, UpdateRow.KodeRestoran)
                SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                SqlCmd.Parameters(3).Value = IIf(UpdateRow.KodeTipeBus Is Nothing, DBNull.Value, UpdateRow.KodeTipeBus)
                SqlCmd.Parameters.Add("@pJudulMenu", SqlDbType.VarChar)
                SqlCmd.Parameters(4).Value = IIf(UpdateRow.JudulMenu Is Nothing, DBNull.Value, UpdateRow.JudulMenu)
                SqlCmd.Parameters.Add("@pDetailMenu", SqlDbType.VarChar)
                SqlCmd.Parameters(5).Value = IIf(UpdateRow.DetailMenu Is Nothing, DBNull.Value, UpdateRow.DetailMenu)
                SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlCmd.Parameters(6).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlCmd.Parameters(7).Value = UpdateRow.CB
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlCmd.Parameters(8).Value = UpdateRow.CO
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlCmd.Parameters(9).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlCmd.Parameters(10).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)

            Else
                ' No GetDataByKey call runs on this path. The shared command is cleared and given
                ' the same eleven parameters in the same order.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeMenuId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeMenuId
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeMenuId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeMenuId
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.KodeRestoran Is Nothing, DBNull.Value, UpdateRow.KodeRestoran)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.KodeTipeBus Is Nothing, DBNull.Value, UpdateRow.KodeTipeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pJudulMenu", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.JudulMenu Is Nothing, DBNull.Value, UpdateRow.JudulMenu)
                SqlTransObj.SqlCmd.Parameters.Add("@pDetailMenu", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.DetailMenu Is Nothing, DBNull.Value, UpdateRow.DetailMenu)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(8).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()

            End If
            ' The trailing SELECT returns the row after the update, so Rows holds the saved
            ' values. IsHasResult is False when no row matched the stored key.
            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlDR IsNot Nothing Then SqlDR.Close()
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Applies SetValues to every row matching Filter, and Rows receives those rows as they were
    ''' before the change. For example, Filter "[KodeMenuId] = 3" with SetValues "[Status] = 'B'"
    ''' runs "SELECT ... WHERE [KodeMenuId] = 3; UPDATE [Administration_MenuMakanan] SET [Status] =
    ''' 'B' WHERE [KodeMenuId] = 3;".
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDR As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FAdministration_MenuMakananUF, Filter, SetValues)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_MenuMakananUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlDR = SqlCmd.ExecuteReader(CommandBehaviour)

            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDR = SqlTransObj.SqlCmd.ExecuteReader()

            End If
            Result.IsHasResult = AssignResult(SqlDR)
            SqlDR.Close()
            SqlDR = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlDR IsNot Nothing Then SqlDR.Close()
        If SqlTransObj Is Nothing Then SqlCmd.Connection.Close() : SqlCmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Copies every row queued in InsertRow to the table in one SqlBulkCopy operation instead of
    ''' one INSERT per row. Rows and IsHasResult are not touched.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult
        Try
            ' The columns are untyped and hold whatever RowArray supplies. With no column
            ' mappings, SqlBulkCopy matches them to the table by position, so this order must
            ' match the table's column order.
            Dim dt As DataTable = New DataTable("Administration_MenuMakanan")
            ' KodeMenuId is sent too. If it is an identity column, as the SCOPE_IDENTITY lookup in
            ' Insert relies on, the default bulk copy options let the server assign its own value
            ' instead.
            dt.Columns.Add("KodeMenuId")
            dt.Columns.Add("KodeRestoran")
            dt.Columns.Add("KodeTipeBus")
            dt.Columns.Add("JudulMenu")
            dt.Columns.Add("DetailMenu")
            dt.Columns.Add("Status")
            dt.Columns.Add("CB")
            dt.Columns.Add("CO")
            dt.Columns.Add("MB")
            dt.Columns.Add("MO")
            For Each MenuRow As Administration_MenuMakananRow In InsertRow
                ' RowArray must yield its values in the same ten-column order as above.
                dt.Rows.Add(MenuRow.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                ' The Using blocks dispose the bulk copy and the connection even if WriteToServer
                ' throws. The exception then lands in the Catch as FAILED.
                Using SqlCon As SqlConnection = New SqlConnection(ConnectionString)
                    SqlCon.Open()
                    Using bulkCopy As SqlBulkCopy = New SqlBulkCopy(SqlCon)
                        bulkCopy.DestinationTableName = "Administration_MenuMakanan"
                        bulkCopy.WriteToServer(dt)
                    End Using
                    dt.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Passing SqlTrn enlists the copy in the shared transaction, so it commits or
                ' rolls back with the other statements run through that SqlTrans.
                Using bulkCopy As SqlBulkCopy = New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    bulkCopy.DestinationTableName = "Administration_MenuMakanan"
                    bulkCopy.WriteToServer(dt)
                End Using
                dt.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only when no exception occurred, so rows from a failed copy stay queued for
            ' another attempt.
            InsertRow.Clear()
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Returns True when a row with this key exists and False otherwise, including when the query
    ''' fails inside GetDataByKey's own Try. As a side effect it replaces Rows and
    ''' LastExecutionResult. A failure to open the connection passes through, since the Catch only
    ''' rethrows.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pKodeMenuId As Integer) As Boolean
        Try
            If GetDataByKey(pKodeMenuId).IsHasResult = True Then Return True Else Return False
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reader-to-row mapper used by every reading method except BeginUpdate. It clears Rows, builds
    ''' one Administration_MenuMakananRow per record by column ordinal, and returns True when at
    ''' least one row was read. It reads only the current result set, which in each batch here is
    ''' the only one that returns rows.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlClient.SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read
            Dim erow As Administration_MenuMakananRow = New Administration_MenuMakananRow
            ' A NULL KodeMenuId becomes 0. The nullable text columns become Nothing, which Insert
            ' and Update turn back into DBNull when they send values.
            If Dr.IsDBNull(0) Then erow.KodeMenuId = 0 Else erow.KodeMenuId = Dr(0)
            erow.KodeRestoran = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            erow.KodeTipeBus = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            erow.JudulMenu = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            erow.DetailMenu = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            erow.Status = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            erow.CB = Dr(6)
            erow.CO = Dr(7)
            erow.MB = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            erow.MO = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            Rows.Add(erow)
        End While
        ' A False result is what makes IsKeyAvailable report that the key was not found.
        If Rows.Count > 0 Then Return True Else Return False
    End Function
End Class
