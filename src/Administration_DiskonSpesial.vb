Imports System.Data.SqlClient

''' <summary>
''' Each operation on the Administration_DiskonSpesial table is a method built the same way. It
''' picks the SQL text and runs it on a fresh connection or on the shared SqlTrans command. Rows
''' from the first result set are loaded into Rows by AssignResult. The outcome goes into both the
''' return value and LastExecutionResult. Rows, UpdateRow, pkId and LastExecutionResult therefore
''' reflect only the most recent calls on the instance.
''' </summary>
Public Class Administration_DiskonSpesial

    ''' <summary>
    ''' Used only when SqlTransObj is Nothing; the SqlTrans constructor leaves it empty, and every
    ''' method checks SqlTransObj first, so such an instance never opens a connection from this
    ''' string.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only when the method owns its connection; with the default
    ''' CloseConnection, closing the reader also closes that connection, so the later explicit
    ''' Connection.Close finds it already closed. The transaction path ignores this field and keeps
    ''' the shared connection open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of every data method, failures included, so the outcome can still be
    ''' inspected after IsKeyAvailable or after a call whose return value was discarded. Update's
    ''' early return when pkId is 0 leaves it unchanged.
    ''' </summary>
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    ''' <summary>
    ''' Holds the rows of the last statement that returned a result set; AssignResult clears it
    ''' first, so it never accumulates across calls. Row, RowCount and the DataTable property all
    ''' read from it.
    ''' </summary>
    Public Rows As List(Of Administration_DiskonSpesialRow) = New List(Of Administration_DiskonSpesialRow)
    ''' <summary>
    ''' Filled by BeginUpdate and read field by field by Update; callers change its properties
    ''' between those two calls to choose the new column values.
    ''' </summary>
    Public UpdateRow As Administration_DiskonSpesialRow = New Administration_DiskonSpesialRow
    ''' <summary>
    ''' Buffer of rows waiting for BulkInsert, which sends them in one copy and clears the list only
    ''' when the copy does not throw.
    ''' </summary>
    Public InsertRow As List(Of Administration_DiskonSpesialRow) = New List(Of Administration_DiskonSpesialRow)

    ''' <summary>
    ''' Refilled by PrepareNewColName each time the DataTable property is read.
    ''' </summary>
    Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
    ''' <summary>
    ''' When set, every method runs on this object's shared command, connection and transaction
    ''' instead of opening its own; no method here commits or rolls back.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Key stored by BeginUpdate for Update; while it is 0 Update does nothing. It is never reset
    ''' afterwards, so later Update calls keep targeting the same Id.
    ''' </summary>
    Private pkId As Integer = 0

#Region "Table Structure"

    ''' <summary>
    ''' Shortcut for the first loaded row; it throws ArgumentOutOfRangeException when the last read
    ''' returned no rows, so check RowCount or an EMPTY result first.
    ''' </summary>
    Public ReadOnly Property Row() As Administration_DiskonSpesialRow
        Get
            Return Rows(0)
        End Get
    End Property

    Public ReadOnly Property RowCount As Integer
        Get
            Return Rows.Count
        End Get
    End Property


    ''' <summary>
    ''' Builds a new typed DataTable from Rows on every read, so a table already returned does not
    ''' follow later changes to Rows. Columns are added in the same order as the values passed to
    ''' dt.Rows.Add.
    ''' </summary>
    Public ReadOnly Property Administration_DiskonSpesialDataTable() As DataTable
        Get
            Dim dt As DataTable = New DataTable("Administration_DiskonSpesial")
            dt.Columns.Add("Id", GetType(Integer))
            dt.Columns.Add("KodeAgen", GetType(String))
            dt.Columns.Add("PersentaseDiskon", GetType(Decimal))
            dt.Columns.Add("TglMulai", GetType(DateTime))
            dt.Columns.Add("TglAkhir", GetType(DateTime))
            dt.Columns.Add("CB", GetType(String))
            dt.Columns.Add("CO", GetType(DateTime))
            dt.Columns.Add("MB", GetType(String))
            dt.Columns.Add("MO", GetType(DateTime))
            For Each Row As Administration_DiskonSpesialRow In Rows
                dt.Rows.Add(Row.Id, Row.KodeAgen, Row.PersentaseDiskon, Row.TglMulai, Row.TglAkhir, Row.CB, Row.CO, Row.MB, Row.MO)
            Next
            ' The substitution list is rebuilt just before Common.ReplaceColumnName so it always
            ' pairs with the nine columns added above.
            PrepareNewColName()
            Return Common.ReplaceColumnName(dt, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Pairs each column name with a caption that splits it into words, e.g. "PersentaseDiskon"
    ''' with "Persentase Diskon". Clear runs first so repeated reads of the DataTable property do
    ''' not pile up duplicate pairs.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("Id", "Id"))
        SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
        SubColNameList.Add(New SubsColName("PersentaseDiskon", "Persentase Diskon"))
        SubColNameList.Add(New SubsColName("TglMulai", "Tgl Mulai"))
        SubColNameList.Add(New SubsColName("TglAkhir", "Tgl Akhir"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Instance that opens, uses and closes its own connection on each call, so every statement
    ''' runs outside any explicit transaction.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Only the reference is stored, so the caller keeps ownership of the connection and
    ''' transaction and decides when to commit or roll back.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

#End Region

#Region "SQL String Constants"

    ''' <summary>
    ''' Every SELECT below lists the nine columns in the same order because AssignResult and
    ''' BeginUpdate read them by ordinal 0 to 8; adding or reordering a column means changing all
    ''' these strings and both readers together.
    ''' </summary>
    Dim FAdministration_DiskonSpesialSA As String = "SELECT [Id], [KodeAgen], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_DiskonSpesial];"
    ''' <summary>
    ''' String.Format inserts the caller's filter verbatim at {0}, so it must be a complete T-SQL
    ''' predicate such as "[KodeAgen] = 'A01'"; an empty filter leaves "WHERE ;", which the server
    ''' rejects and the call reports as FAILED.
    ''' </summary>
    Dim FAdministration_DiskonSpesialSAF As String = "SELECT [Id], [KodeAgen], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_DiskonSpesial] WHERE {0};"
    ''' <summary>
    ''' {1} takes the row count and {0} the predicate; with no ORDER BY, the query does not fix
    ''' which rows TOP picks.
    ''' </summary>
    Dim FAdministration_DiskonSpesialSAFTOPN As String = "SELECT TOP {1} [Id], [KodeAgen], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_DiskonSpesial] WHERE {0};"
    Dim FAdministration_DiskonSpesialSK As String = "SELECT [Id], [KodeAgen], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_DiskonSpesial] WHERE [Id] = @pId;"
    ''' <summary>
    ''' The INSERT returns no result set, so the reader's first result set is the SELECT of the row
    ''' located by SCOPE_IDENTITY, which loads the inserted row with its generated Id into Rows.
    ''' </summary>
    Dim FAdministration_DiskonSpesialI As String = "INSERT INTO [Administration_DiskonSpesial] ([KodeAgen], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO]) VALUES (@pKodeAgen, @pPersentaseDiskon, @pTglMulai, @pTglAkhir, @pCB, @pCO, @pMB, @pMO); SELECT [Id], [KodeAgen], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_DiskonSpesial] WHERE [Id] = SCOPE_IDENTITY();"
    ''' <summary>
    ''' The SELECT runs before the DELETE, so Rows ends up holding the row as it was just before
    ''' removal; with no match Rows is empty.
    ''' </summary>
    Dim FAdministration_DiskonSpesialD As String = "SELECT [Id], [KodeAgen], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_DiskonSpesial] WHERE [Id] = @pId; DELETE FROM [Administration_DiskonSpesial] WHERE [Id] = @pId;"
    ''' <summary>
    ''' The same predicate text is placed in both statements, so the SELECT shows exactly the rows
    ''' the DELETE targets.
    ''' </summary>
    Dim FAdministration_DiskonSpesialDF As String = "SELECT [Id], [KodeAgen], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_DiskonSpesial] WHERE {0}; DELETE FROM [Administration_DiskonSpesial] WHERE {0};"
    ''' <summary>
    ''' TRUNCATE returns no result set, so after Truncate Rows is empty and IsHasResult is False
    ''' even on success.
    ''' </summary>
    Dim FAdministration_DiskonSpesialT As String = "TRUNCATE TABLE [Administration_DiskonSpesial];"
    Dim FAdministration_DiskonSpesialU As String = "UPDATE [Administration_DiskonSpesial] SET [KodeAgen] = @pKodeAgen, [PersentaseDiskon] = @pPersentaseDiskon, [TglMulai] = @pTglMulai, [TglAkhir] = @pTglAkhir, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [Id] = @pkId; SELECT [Id], [KodeAgen], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_DiskonSpesial] WHERE [Id] = @pkId;"
    ''' <summary>
    ''' Here the SELECT comes first, so Rows holds the matching rows as they were before {1}, a raw
    ''' SET list such as "[MB] = 'x'", is applied.
    ''' </summary>
    Dim FAdministration_DiskonSpesialUF As String = "SELECT [Id], [KodeAgen], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_DiskonSpesial] WHERE {0}; UPDATE [Administration_DiskonSpesial] SET {1} WHERE {0};"

#End Region

#Region "Select Command"

    ''' <summary>
    ''' Loads every row of the table into Rows; EMPTY means the table has no rows, FAILED means an
    ''' exception was caught and its message stored.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing

        ' Owned-connection path: a new connection and command for this call only. Open runs before
        ' the Try, so a failure to connect propagates as an exception instead of becoming a FAILED
        ' result.
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FAdministration_DiskonSpesialSA
            SqlCmd.Connection.Open()
        Else
            ' Transaction path: the shared command is reconfigured in place, so each call
            ' overwrites the text and settings left by the previous one.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_DiskonSpesialSA
        End If

        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Cleared because the shared command still carries the previous call's parameters,
                ' which would otherwise be sent along with this query.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' The reader must be closed before another command uses the same connection, because a
            ' connection allows one open reader at a time unless multiple active result sets are
            ' enabled.
            Res.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            ' Status comes from Rows rather than from IsHasResult, but both agree because
            ' AssignResult returns Rows.Count > 0.
            If Rows.Count = 0 Then '(ganti IsHasResult)
                Res.Result = RESULTTYPE.EMPTY
            Else
                Res.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            ' The reader is still Nothing when ExecuteReader itself threw, hence the check.
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try

        ' Only the connection created by this call is closed; a transaction's connection stays
        ' open for the caller's later calls.
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' Loads the rows whose Id equals pId into Rows; no match gives EMPTY with Rows empty.
    ''' </summary>
    Public Function GetDataByKey(ByVal pId As Integer) As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FAdministration_DiskonSpesialSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_DiskonSpesialSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' The key travels as a typed Int parameter rather than being formatted into the
                ' SQL text, so no quoting is involved.
                SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlCmd.Parameters(0).Value = pId
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pId
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Res.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            If Rows.Count = 0 Then '(ganti IsHasResult)
                Res.Result = RESULTTYPE.EMPTY
            Else
                Res.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' Runs the filtered SELECT with Filter as the WHERE predicate; Filter must follow the rules
    ''' given on that template.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FAdministration_DiskonSpesialSAF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_DiskonSpesialSAF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Res.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            If Rows.Count = 0 Then '(ganti IsHasResult)
                Res.Result = RESULTTYPE.EMPTY
            Else
                Res.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' Example: Filter "[KodeAgen] = 'A01'" with NumberOfRows 5 produces "SELECT TOP 5 [Id], ...
    ''' WHERE [KodeAgen] = 'A01';". NumberOfRows 0 yields TOP 0, which returns no rows and reports
    ''' EMPTY.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FAdministration_DiskonSpesialSAFTOPN, Filter, NumberOfRows)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_DiskonSpesialSAFTOPN, Filter, NumberOfRows)
        End If

        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Res.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            If Rows.Count = 0 Then '(ganti IsHasResult)
                Res.Result = RESULTTYPE.EMPTY
            Else
                Res.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Res
        Return Res
    End Function


#End Region

#Region "Insert Command"

    ''' <summary>
    ''' Inserts one row and reads it back into Rows; Id is not passed because the table generates
    ''' it. Each argument is Object so callers can pass Nothing for a NULL column.
    ''' </summary>
    Public Function Insert(pKodeAgen As Object, pPersentaseDiskon As Object, pTglMulai As Object, pTglAkhir As Object, pCB As Object, pCO As Object, pMB As Object, pMO As Object) As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FAdministration_DiskonSpesialI
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_DiskonSpesialI
        End If

        Try
            ' Parameters are added and then set by position, so each Parameters(n) index must
            ' match the order of the Add calls.
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                ' Only Nothing becomes DBNull.Value; any other value, an empty string included, is
                ' sent as given and converted by the provider to the declared SqlDbType.
                SqlCmd.Parameters(0).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlCmd.Parameters.Add("@pPersentaseDiskon", SqlDbType.Decimal)
                SqlCmd.Parameters(1).Value = IIf(pPersentaseDiskon Is Nothing, DBNull.Value, pPersentaseDiskon)
                SqlCmd.Parameters.Add("@pTglMulai", SqlDbType.DateTime)
                SqlCmd.Parameters(2).Value = IIf(pTglMulai Is Nothing, DBNull.Value, pTglMulai)
                SqlCmd.Parameters.Add("@pTglAkhir", SqlDbType.DateTime)
                SqlCmd.Parameters(3).Value = IIf(pTglAkhir Is Nothing, DBNull.Value, pTglAkhir)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlCmd.Parameters(4).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlCmd.Parameters(5).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlCmd.Parameters(6).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlCmd.Parameters(7).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersentaseDiskon", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pPersentaseDiskon Is Nothing, DBNull.Value, pPersentaseDiskon)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglMulai", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pTglMulai Is Nothing, DBNull.Value, pTglMulai)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglAkhir", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pTglAkhir Is Nothing, DBNull.Value, pTglAkhir)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Res.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            ' SUCCESS only means no exception occurred; IsHasResult shows whether the inserted row
            ' was read back.
            Res.Result = RESULTTYPE.SUCCESS


        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Res
        Return Res
    End Function

#End Region

#Region "Delete Command"

    ''' <summary>
    ''' Deletes the row with the given Id after copying it into Rows; the result is SUCCESS even
    ''' when nothing matched, in which case IsHasResult is False.
    ''' </summary>
    Public Function DeleteByKey(ByVal pId As Integer) As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FAdministration_DiskonSpesialD
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_DiskonSpesialD
        End If

        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlCmd.Parameters(0).Value = pId
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pId
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Res.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            Res.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' Deletes every row matching Filter after loading them into Rows, so callers can see what was
    ''' removed; Filter must be a complete predicate, as for GetDataFilter.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FAdministration_DiskonSpesialDF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_DiskonSpesialDF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Res.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            Res.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' Empties the whole table with TRUNCATE TABLE, which also resets the identity seed, so Ids
    ''' restart from the seed on the next insert.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FAdministration_DiskonSpesialT
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_DiskonSpesialT
        End If

        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Res.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            Res.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Res
        Return Res
    End Function

#End Region

#Region "Update Command"

    ''' <summary>
    ''' First step of a two-step update: stores pId in pkId and copies the current row into
    ''' UpdateRow, so the caller can change fields before calling Update.
    ''' </summary>
    Public Function BeginUpdate(ByVal pId As Integer) As ExecutionResult
        ' Assigned before the query runs, so pkId holds pId even if the row is missing or the read
        ' fails, and Update will then still run against that Id.
        pkId = pId
        Dim Res As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FAdministration_DiskonSpesialSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_DiskonSpesialSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlCmd.Parameters(0).Value = pId
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pId
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is cleared but not refilled; the row goes only into UpdateRow, and IsHasResult
            ' is never set here.
            Rows.Clear()
            UpdateRow = New Administration_DiskonSpesialRow
            ' Starts as EMPTY and becomes SUCCESS only after a row is read, so a missing Id leaves
            ' UpdateRow as a new blank row.
            Res.Result = RESULTTYPE.EMPTY
            While (SqlDr.Read())
                ' A NULL Id is stored as 0, as AssignResult also does.
                If SqlDr.IsDBNull(0) Then
                    UpdateRow.Id = 0
                Else
                    UpdateRow.Id = SqlDr(0)
                End If
                ' IIf evaluates both arms, which is harmless here because indexing a NULL column
                ' returns DBNull.Value instead of throwing.
                UpdateRow.KodeAgen = IIf(SqlDr.IsDBNull(1), Nothing, SqlDr(1))
                If SqlDr.IsDBNull(2) Then
                    UpdateRow.PersentaseDiskon = Nothing
                Else
                    ' Example: a stored 12.50 arrives as Decimal 12.50 and is stored as Double
                    ' 12.5 through CDbl.
                    UpdateRow.PersentaseDiskon = CDbl(SqlDr(2))
                End If
                UpdateRow.TglMulai = IIf(SqlDr.IsDBNull(3), Nothing, SqlDr(3))
                UpdateRow.TglAkhir = IIf(SqlDr.IsDBNull(4), Nothing, SqlDr(4))
                UpdateRow.CB = IIf(SqlDr.IsDBNull(5), Nothing, SqlDr(5))
                UpdateRow.CO = IIf(SqlDr.IsDBNull(6), Nothing, SqlDr(6))
                UpdateRow.MB = IIf(SqlDr.IsDBNull(7), Nothing, SqlDr(7))
                UpdateRow.MO = IIf(SqlDr.IsDBNull(8), Nothing, SqlDr(8))
                Res.Result = RESULTTYPE.SUCCESS
            End While
            SqlDr.Close()
            SqlDr = Nothing

        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' Second step of the update: writes every field of UpdateRow to the row with Id pkId, so
    ''' fields the caller left alone are written back with the values BeginUpdate read.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' Returns a fresh result without touching the database or LastExecutionResult, so a row
        ' whose Id is 0 cannot be changed through this method.
        If pkId = 0 Then
            Return New ExecutionResult 'BeginUpdate blm dieksekusi
        End If
        Dim Res As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FAdministration_DiskonSpesialU
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_DiskonSpesialU
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' Refreshes Rows and LastExecutionResult from the key on a separate connection;
                ' AssignResult below replaces Rows again with the row read back after the UPDATE.
                GetDataByKey(pkId)
                ' The Add calls fix positions 0 to 9, and the indexed assignments depend on those
                ' positions.
                SqlCmd.Parameters.Add("@pkId", SqlDbType.Int)
                SqlCmd.Parameters(0).Value = pkId
                SqlCmd.Parameters.Add("@ppkId", SqlDbType.Int)
                SqlCmd.Parameters(1).Value = UpdateRow.Id
                SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                ' As in Insert, a field left as Nothing is written as NULL, so clearing a property
                ' in UpdateRow clears that column.
                SqlCmd.Parameters(2).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                SqlCmd.Parameters.Add("@pPersentaseDiskon", SqlDbType.Decimal)
                SqlCmd.Parameters(3).Value = IIf(UpdateRow.PersentaseDiskon Is Nothing, DBNull.Value, UpdateRow.PersentaseDiskon)
                SqlCmd.Parameters.Add("@pTglMulai", SqlDbType.DateTime)
                SqlCmd.Parameters(4).Value = IIf(UpdateRow.TglMulai Is Nothing, DBNull.Value, UpdateRow.TglMulai)
                SqlCmd.Parameters.Add("@pTglAkhir", SqlDbType.DateTime)
                SqlCmd.Parameters(5).Value = IIf(UpdateRow.TglAkhir Is Nothing, DBNull.Value, UpdateRow.TglAkhir)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlCmd.Parameters(6).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlCmd.Parameters(7).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlCmd.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlCmd.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkId
                SqlTransObj.SqlCmd.Parameters.Add("@ppkId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.Id
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersentaseDiskon", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.PersentaseDiskon Is Nothing, DBNull.Value, UpdateRow.PersentaseDiskon)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglMulai", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.TglMulai Is Nothing, DBNull.Value, UpdateRow.TglMulai)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglAkhir", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.TglAkhir Is Nothing, DBNull.Value, UpdateRow.TglAkhir)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Res.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            ' SUCCESS does not mean a row changed; if no row has Id pkId, the UPDATE touches
            ' nothing and Rows comes back empty.
            Res.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' Loads the rows matching Filter into Rows and then applies SetValues to them. Both strings
    ''' are inserted verbatim: Filter "[Id] = 7" with SetValues "[MB] = 'x'" gives "... WHERE [Id] =
    ''' 7; UPDATE [Administration_DiskonSpesial] SET [MB] = 'x' WHERE [Id] = 7;".
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FAdministration_DiskonSpesialUF, Filter, SetValues)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_DiskonSpesialUF, Filter, SetValues)
        End If

        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Res.IsHasResult = AssignResult(SqlDr)
            SqlDr.Close()
            SqlDr = Nothing
            Res.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Res
        Return Res
    End Function

#End Region

#Region "Utils"

    ''' <summary>
    ''' Sends every row in InsertRow to the table in one SqlBulkCopy operation instead of one INSERT
    ''' per row; nothing is read back, so Rows and the generated Ids are not updated.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult
        Try
            'prepare temporary datatable 
            Dim dt As DataTable = New DataTable("Administration_DiskonSpesial")
            ' Columns added without a type hold strings, so each value from RowArray is stored as
            ' text and converted to the destination column type when written.
            dt.Columns.Add("Id")
            dt.Columns.Add("KodeAgen")
            dt.Columns.Add("PersentaseDiskon")
            dt.Columns.Add("TglMulai")
            dt.Columns.Add("TglAkhir")
            dt.Columns.Add("CB")
            dt.Columns.Add("CO")
            dt.Columns.Add("MB")
            dt.Columns.Add("MO")

            ' No ColumnMappings are set, so SqlBulkCopy matches columns by position; RowArray must
            ' list values in the table's column order, Id first. An empty InsertRow produces an
            ' empty copy.
            For Each r As Administration_DiskonSpesialRow In InsertRow
                dt.Rows.Add(r.RowArray)
            Next

            ' Without a SqlTrans the copy runs on its own connection outside any transaction;
            ' otherwise it joins the caller's connection and transaction, so rolling that
            ' transaction back also removes the copied rows.
            If SqlTransObj Is Nothing Then
                Using SqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(ConnectionString)
                    'Bikin koneksi baru
                    SqlConn.Open()
                    Using bulkCopy As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(SqlConn)
                        ' Without the KeepIdentity option, the server ignores the supplied Id
                        ' values for an identity column and assigns its own.
                        bulkCopy.DestinationTableName = "Administration_DiskonSpesial"
                        bulkCopy.WriteToServer(dt)
                    End Using
                    dt.Dispose()
                    Res.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                Using bulkCopy As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(SqlTransObj.SqlCon, SqlClient.SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    'Gunakan koneksi yg disediakan
                    bulkCopy.DestinationTableName = "Administration_DiskonSpesial"
                    bulkCopy.WriteToServer(dt)
                End Using
                dt.Dispose()
                Res.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only when the copy did not throw, so after a failure InsertRow still holds
            ' the rows and BulkInsert can be called again.
            InsertRow.Clear()

        Catch ex As Exception
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = Res
        Return Res
    End Function

    ''' <summary>
    ''' Returns True only when a row with Id pId exists; as a side effect it replaces Rows and
    ''' LastExecutionResult through GetDataByKey.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pId As Integer) As Boolean
        Try
            If GetDataByKey(pId).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Throw without an argument rethrows with the original stack trace; GetDataByKey
            ' already turns query errors into a FAILED result, so exceptions reaching here come
            ' from outside its Try, such as opening the connection.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Public so other code can fill Rows from a reader it opened. It reads only the current result
    ''' set and expects the nine columns in SELECT order. Closing the reader is left to the caller.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlClient.SqlDataReader) As Boolean
        Rows.Clear()
        ' Each Read creates a new row object, so entries in Rows are distinct instances even when
        ' their values repeat.
        While Dr.Read()
            Dim Row As Administration_DiskonSpesialRow = New Administration_DiskonSpesialRow
            If Dr.IsDBNull(0) Then
                Row.Id = 0
            Else
                Row.Id = Dr(0)
            End If
            Row.KodeAgen = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            If Dr.IsDBNull(2) Then
                Row.PersentaseDiskon = Nothing
            Else
                Row.PersentaseDiskon = CDbl(Dr(2))
            End If
            Row.TglMulai = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            Row.TglAkhir = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            Row.CB = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            Row.CO = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            Row.MB = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            Row.MO = IIf(Dr.IsDBNull(8), Nothing, Dr(8))

            Rows.Add(Row)
        End While
        ' True exactly when at least one row was read; every caller stores this as IsHasResult.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

End Class
