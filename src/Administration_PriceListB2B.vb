Imports System.ServiceModel.Activation
Imports System.Data.SqlClient
Imports System.ServiceModel

''' <summary>
''' Reads and writes the Administration_PriceListB2B SQL Server table and keeps results as
''' Administration_PriceListB2BRow objects in the public Rows list. The query methods build SQL from
''' private templates and run it either on a fresh SqlConnection made from ConnectionString or on
''' the shared SqlTrans command, depending on which constructor was used. Apart from BeginUpdate,
''' they pass the reader to AssignResult, which replaces Rows, and they store their ExecutionResult
''' in LastExecutionResult as well as returning it. Keyed updates need a set order of calls:
''' BeginUpdate loads the row into UpdateRow and remembers its key, the caller edits UpdateRow, then
''' Update writes it back. BulkInsert sends the rows queued in InsertRow.
''' </summary>
Public Class Administration_PriceListB2B

    ''' <summary>
    ''' Read only when SqlTransObj is Nothing, where each method opens a new SqlConnection with it.
    ''' It stays empty when the SqlTrans constructor is used, and the transaction paths never look
    ''' at it.
    ''' </summary>
    Public ConnectionString As String = ""

    ''' <summary>
    ''' Pairs each DataTable column name with its display name for ReplaceColumnName. It is rebuilt
    ''' by PrepareNewColName on every read of the DataTable property.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)

    ''' <summary>
    ''' Passed to ExecuteReader only on the non-transaction path. With the default CloseConnection,
    ''' closing the reader also closes that method's own connection before the explicit Close after
    ''' the Try block. The shared transaction command is run without it, so closing its reader
    ''' leaves the transaction's connection open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection

    ''' <summary>
    ''' Overwritten near the end of each data method, so it reflects only the most recent call.
    ''' Update's early exit when no key is set leaves it unchanged. Update's non-transaction path
    ''' calls GetDataByKey, which writes it once before Update writes it again.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult

    ''' <summary>
    ''' Cleared and refilled by AssignResult in every method that calls it, not only the GetData
    ''' methods. After Insert it holds the new row, after DeleteByKey or DeleteFilter it holds the
    ''' rows as they were before deletion, and after Truncate it is empty.
    ''' </summary>
    Public Rows As New List(Of Administration_PriceListB2BRow)

    ''' <summary>
    ''' Set only by the SqlTrans constructor. While it is set, every method reuses its SqlCmd, and
    ''' BulkInsert uses its SqlCon and SqlTrn. This class does not open, close or dispose that
    ''' object.
    ''' </summary>
    Private SqlTransObj As SqlTrans

    ''' <summary>
    ''' Update rows.
    ''' </summary>
    Public UpdateRow As New Administration_PriceListB2BRow

    ''' <summary>
    ''' Key remembered by BeginUpdate for the later Update call. The value 0 means BeginUpdate has
    ''' not run, and Update then returns a blank ExecutionResult without touching the database. A
    ''' row whose real key is 0 would be treated the same way.
    ''' </summary>
    Private pkId As Integer = 0

    ''' <summary>
    ''' Insert rows.
    ''' </summary>
    Public InsertRow As New List(Of Administration_PriceListB2BRow)

    ''' <summary>
    ''' Get single of the rows.
    ''' </summary>
    Public ReadOnly Property Row() As Administration_PriceListB2BRow
        Get
            ' Returns only the first element of Rows. When the last query found nothing, List
            ' indexing throws ArgumentOutOfRangeException, so check RowCount or the
            ' ExecutionResult first.
            Return Rows(0)
        End Get
    End Property

    ''' <summary>
    ''' Get number of the rows.
    ''' </summary>
    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Get datatable of the rows with property name as the column name, if there is any manipulated column names (not same case) then defined column name will be used.
    ''' </summary>
    Public ReadOnly Property Administration_PriceListB2BDataTable() As DataTable
        Get
            ' Builds a new typed table from the current Rows each time it is read. Later edits to
            ' Rows do not reach a table already returned.
            Dim dt As New DataTable("Administration_PriceListB2B")

            ' The order of these eleven columns must match the order of the object array built for
            ' each row below, because DataRowCollection.Add fills columns by position.
            dt.Columns.Add("Id", GetType(Integer))
            dt.Columns.Add("KodePickup", GetType(String))
            dt.Columns.Add("KodeDestinasi", GetType(String))
            dt.Columns.Add("KodeLayanan", GetType(String))
            dt.Columns.Add("KodeCustomer", GetType(String))
            dt.Columns.Add("HargaPerKoli", GetType(Decimal))
            dt.Columns.Add("MaxKgPerKoli", GetType(Decimal))
            dt.Columns.Add("CB", GetType(String))
            dt.Columns.Add("CO", GetType(Date))
            dt.Columns.Add("MB", GetType(String))
            dt.Columns.Add("MO", GetType(Date))
            For Each Administration_PriceListB2BRow As Administration_PriceListB2BRow In Rows
                ' Values go in by position, Id first and MO last, matching the Columns.Add calls
                ' above.
                dt.Rows.Add(New Object() {Administration_PriceListB2BRow.Id, Administration_PriceListB2BRow.KodePickup, Administration_PriceListB2BRow.KodeDestinasi, Administration_PriceListB2BRow.KodeLayanan, Administration_PriceListB2BRow.KodeCustomer, Administration_PriceListB2BRow.HargaPerKoli, Administration_PriceListB2BRow.MaxKgPerKoli, Administration_PriceListB2BRow.CB, Administration_PriceListB2BRow.CO, Administration_PriceListB2BRow.MB, Administration_PriceListB2BRow.MO})
            Next
            ' The mapping is rebuilt first so ReplaceColumnName always sees the full list. Callers
            ' receive the table that ReplaceColumnName returns rather than dt itself.
            PrepareNewColName()
            Return ReplaceColumnName(dt, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Clears the list before adding, so calling it more than once does not duplicate pairs. Each
    ''' pair maps a column name to a spaced display name, for example "HargaPerKoli" to "Harga Per
    ''' Koli", while "Id" keeps its name.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("Id", "Id"))
        SubColNameList.Add(New SubsColName("KodePickup", "Kode Pickup"))
        SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
        SubColNameList.Add(New SubsColName("KodeLayanan", "Kode Layanan"))
        SubColNameList.Add(New SubsColName("KodeCustomer", "Kode Customer"))
        SubColNameList.Add(New SubsColName("HargaPerKoli", "Harga Per Koli"))
        SubColNameList.Add(New SubsColName("MaxKgPerKoli", "Max Kg Per Koli"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub

    ''' <summary>
    ''' Non-transaction mode. Every method opens and closes its own connection from this string.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        Me.ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode. Only the reference is stored, and all later commands run on the SqlTrans
    ''' object's command.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Column order here (Id at 0 through MO at 10) is what AssignResult and BeginUpdate read by
    ''' ordinal. Every SELECT in this class lists the columns in this same order.
    ''' </summary>
    Private FAdministration_PriceListB2BSA As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeLayanan], [KodeCustomer], [HargaPerKoli], [MaxKgPerKoli], [CB], [CO], [MB], [MO] FROM [Administration_PriceListB2B];"

    ''' <summary>
    ''' Loads the whole table into Rows. Result is EMPTY when the table has no rows, SUCCESS when it
    ''' has some, and FAILED with the exception message when the read throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlRead As SqlDataReader = Nothing

        ' The same object decides the mode in every method: a fresh command and connection when no
        ' SqlTrans was given, otherwise the shared command, whose text and timeout are overwritten
        ' here.
        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_PriceListB2BSA
            ' The connection is opened before the Try block, so a failure to open propagates to
            ' the caller as an exception instead of coming back as a FAILED result.
            SqlCmd.Connection.Open()
        Else '===> Transaction Query
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListB2BSA
        End If

        Try
            If SqlTransObj Is Nothing Then '===> NON Transaction Query
                SqlRead = SqlCmd.ExecuteReader(CommandBehaviour)
            Else '===> Transaction Query
                ' The shared command can still carry parameters from an earlier call made through
                ' it, so they are cleared even though this query binds none.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlRead = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult replaces Rows with the reader's rows and returns True when at least one
            ' row was read.
            ExecResult.IsHasResult = AssignResult(SqlRead)
            SqlRead.Close()
            SqlRead = Nothing

            ' Rows was just refilled from this query, so its count gives the same answer as
            ' IsHasResult.
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' On failure, Rows holds whatever AssignResult managed to add before the exception, or
            ' its old contents if the reader never opened.
            If SqlRead IsNot Nothing Then SqlRead.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        ' Runs whether or not the query failed. The connection Close comes after the reader has
        ' already closed it under CloseConnection, and the shared transaction command is left
        ' alone.
        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    Private FAdministration_PriceListB2BSK As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeLayanan], [KodeCustomer], [HargaPerKoli], [MaxKgPerKoli], [CB], [CO], [MB], [MO] FROM [Administration_PriceListB2B] WHERE [Id] = @pId;"

    ''' <summary>
    ''' Rows ends up with the matching row or is emptied. The result is EMPTY or SUCCESS in the same
    ''' way as GetData.
    ''' </summary>
    Public Function GetDataByKey(ByVal pId As Integer) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlRead As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_PriceListB2BSK
            SqlCmd.Connection.Open()
        Else '===> Transaction Query
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListB2BSK
        End If

        Try
            If SqlTransObj Is Nothing Then '===> NON Transaction Query
                ' @pId is the command's only parameter, so it is addressed by index 0.
                SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlCmd.Parameters(0).Value = pId
                SqlRead = SqlCmd.ExecuteReader(CommandBehaviour)
            Else '===> Transaction Query
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pId
                SqlRead = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlRead)
            SqlRead.Close()
            SqlRead = Nothing

            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If SqlRead IsNot Nothing Then SqlRead.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' {0} receives the caller's filter text unchanged, with no parameters bound.
    ''' </summary>
    Private FAdministration_PriceListB2BSAF As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeLayanan], [KodeCustomer], [HargaPerKoli], [MaxKgPerKoli], [CB], [CO], [MB], [MO] FROM [Administration_PriceListB2B] WHERE {0};"

    ''' <summary>
    ''' Filter must be a complete SQL condition with any literal values written into it. For
    ''' example, "[KodeCustomer] = 'C1'" produces "... WHERE [KodeCustomer] = 'C1';". An empty
    ''' Filter leaves "WHERE ;", which the server rejects, so the result is FAILED.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlRead As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FAdministration_PriceListB2BSAF, Filter)
            SqlCmd.Connection.Open()
        Else '===> Transaction Query
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PriceListB2BSAF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then '===> NON Transaction Query
                SqlRead = SqlCmd.ExecuteReader(CommandBehaviour)
            Else '===> Transaction Query
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlRead = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlRead)
            SqlRead.Close()
            SqlRead = Nothing

            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If SqlRead IsNot Nothing Then SqlRead.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' {0} is the filter and {1} is the row limit.
    ''' </summary>
    Private FAdministration_PriceListB2BSAFTOPN As String = "SELECT TOP {1} [Id], [KodePickup], [KodeDestinasi], [KodeLayanan], [KodeCustomer], [HargaPerKoli], [MaxKgPerKoli], [CB], [CO], [MB], [MO] FROM [Administration_PriceListB2B] WHERE {0};"

    ''' <summary>
    ''' For Filter "[HargaPerKoli] &gt; 0" and NumberOfRows 5 the text becomes "SELECT TOP 5 ...
    ''' WHERE [HargaPerKoli] &gt; 0;". There is no ORDER BY, so which five rows come back is left to
    ''' the server.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlRead As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FAdministration_PriceListB2BSAFTOPN, Filter, NumberOfRows)
            SqlCmd.Connection.Open()
        Else '===> Transaction Query
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PriceListB2BSAFTOPN, Filter, NumberOfRows)
        End If

        Try
            If SqlTransObj Is Nothing Then '===> NON Transaction Query
                SqlRead = SqlCmd.ExecuteReader(CommandBehaviour)
            Else '===> Transaction Query
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlRead = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlRead)
            SqlRead.Close()
            SqlRead = Nothing

            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If SqlRead IsNot Nothing Then SqlRead.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Id is not in the insert list. The trailing SELECT fetches the new row through
    ''' SCOPE_IDENTITY(), so the reader's only result set is the inserted row with its generated Id.
    ''' </summary>
    Private FAdministration_PriceListB2BI As String = "INSERT INTO [Administration_PriceListB2B] ([KodePickup], [KodeDestinasi], [KodeLayanan], [KodeCustomer], [HargaPerKoli], [MaxKgPerKoli], [CB], [CO], [MB], [MO]) VALUES (@pKodePickup, @pKodeDestinasi, @pKodeLayanan, @pKodeCustomer, @pHargaPerKoli, @pMaxKgPerKoli, @pCB, @pCO, @pMB, @pMO); SELECT [Id], [KodePickup], [KodeDestinasi], [KodeLayanan], [KodeCustomer], [HargaPerKoli], [MaxKgPerKoli], [CB], [CO], [MB], [MO] FROM [Administration_PriceListB2B] WHERE [Id] = SCOPE_IDENTITY();"

    ''' <summary>
    ''' Parameters are typed Object so a caller can pass Nothing for any column, and Nothing becomes
    ''' DBNull.Value, which stores NULL.
    ''' </summary>
    Public Function Insert(ByVal pKodePickup As Object, ByVal pKodeDestinasi As Object, ByVal pKodeLayanan As Object, ByVal pKodeCustomer As Object, ByVal pHargaPerKoli As Object, ByVal pMaxKgPerKoli As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlRead As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_PriceListB2BI
            SqlCmd.Connection.Open()
        Else '===> Transaction Query
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListB2BI
        End If

        Try
            If SqlTransObj Is Nothing Then '===> NON Transaction Query
                SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                ' Parameters are read back by index, so each index must stay in step with the
                ' order of the Add calls.
                SqlCmd.Parameters(0).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlCmd.Parameters(1).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlCmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
                SqlCmd.Parameters(2).Value = IIf(pKodeLayanan Is Nothing, DBNull.Value, pKodeLayanan)
                SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                SqlCmd.Parameters(3).Value = IIf(pKodeCustomer Is Nothing, DBNull.Value, pKodeCustomer)
                SqlCmd.Parameters.Add("@pHargaPerKoli", SqlDbType.Decimal)
                SqlCmd.Parameters(4).Value = IIf(pHargaPerKoli Is Nothing, DBNull.Value, pHargaPerKoli)
                SqlCmd.Parameters.Add("@pMaxKgPerKoli", SqlDbType.Decimal)
                SqlCmd.Parameters(5).Value = IIf(pMaxKgPerKoli Is Nothing, DBNull.Value, pMaxKgPerKoli)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlCmd.Parameters(6).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlCmd.Parameters(7).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlCmd.Parameters(8).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlCmd.Parameters(9).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                ' The INSERT returns no result set, so the reader starts directly on the SELECT's
                ' row.
                SqlRead = SqlCmd.ExecuteReader(CommandBehaviour)
            Else '===> Transaction Query
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeLayanan Is Nothing, DBNull.Value, pKodeLayanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pKodeCustomer Is Nothing, DBNull.Value, pKodeCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pHargaPerKoli", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pHargaPerKoli Is Nothing, DBNull.Value, pHargaPerKoli)
                SqlTransObj.SqlCmd.Parameters.Add("@pMaxKgPerKoli", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pMaxKgPerKoli Is Nothing, DBNull.Value, pMaxKgPerKoli)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlRead = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows is replaced by the inserted row as stored, including defaults the server
            ' applied, so callers can read the new Id from Row.
            ExecResult.IsHasResult = AssignResult(SqlRead)
            SqlRead.Close()
            SqlRead = Nothing

            ' SUCCESS is set without checking Rows. IsHasResult is what shows whether the inserted
            ' row was read back.
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlRead IsNot Nothing Then SqlRead.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' The SELECT runs before the DELETE in the same batch, so the reader returns the row as it was
    ''' before removal.
    ''' </summary>
    Private FAdministration_PriceListB2BD As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeLayanan], [KodeCustomer], [HargaPerKoli], [MaxKgPerKoli], [CB], [CO], [MB], [MO] FROM [Administration_PriceListB2B] WHERE [Id] = @pId; DELETE FROM [Administration_PriceListB2B] WHERE [Id] = @pId;"

    ''' <summary>
    ''' On return Rows holds the deleted row. IsHasResult False with Result SUCCESS means no row had
    ''' that key.
    ''' </summary>
    Public Function DeleteByKey(ByVal pId As Integer) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlRead As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_PriceListB2BD
            SqlCmd.Connection.Open()
        Else '===> Transaction Query
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListB2BD
        End If

        Try
            If SqlTransObj Is Nothing Then '===> NON Transaction Query
                SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlCmd.Parameters(0).Value = pId
                SqlRead = SqlCmd.ExecuteReader(CommandBehaviour)
            Else '===> Transaction Query
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pId
                SqlRead = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlRead)
            SqlRead.Close()
            SqlRead = Nothing

            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlRead IsNot Nothing Then SqlRead.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' {0} appears twice, so one filter text controls both the rows returned and the rows deleted.
    ''' </summary>
    Private FAdministration_PriceListB2BDF As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeLayanan], [KodeCustomer], [HargaPerKoli], [MaxKgPerKoli], [CB], [CO], [MB], [MO] FROM [Administration_PriceListB2B] WHERE {0}; DELETE FROM [Administration_PriceListB2B] WHERE {0};"

    ''' <summary>
    ''' Filter follows the same rules as in GetDataFilter. Rows receives every matching row captured
    ''' before the DELETE, and an empty match still gives SUCCESS.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlRead As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FAdministration_PriceListB2BDF, Filter)
            SqlCmd.Connection.Open()
        Else '===> Transaction Query
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PriceListB2BDF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then '===> NON Transaction Query
                SqlRead = SqlCmd.ExecuteReader(CommandBehaviour)
            Else '===> Transaction Query
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlRead = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlRead)
            SqlRead.Close()
            SqlRead = Nothing

            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlRead IsNot Nothing Then SqlRead.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' TRUNCATE removes every row and returns no result set. On SQL Server it also resets the
    ''' table's identity seed.
    ''' </summary>
    Private FAdministration_PriceListB2BT As String = "TRUNCATE TABLE [Administration_PriceListB2B];"

    ''' <summary>
    ''' AssignResult reads nothing, so Rows is emptied, IsHasResult is False, and Result is SUCCESS
    ''' when the statement runs.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlRead As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_PriceListB2BT
            SqlCmd.Connection.Open()
        Else '===> Transaction Query
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListB2BT
        End If

        Try
            If SqlTransObj Is Nothing Then '===> NON Transaction Query
                SqlRead = SqlCmd.ExecuteReader(CommandBehaviour)
            Else '===> Transaction Query
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlRead = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlRead)
            SqlRead.Close()
            SqlRead = Nothing

            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlRead IsNot Nothing Then SqlRead.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Writes all ten data columns at once, so every field of UpdateRow is stored, including ones
    ''' the caller did not change. The trailing SELECT returns the row after the change.
    ''' </summary>
    Private FAdministration_PriceListB2BU As String = "UPDATE [Administration_PriceListB2B] SET [KodePickup] = @pKodePickup, [KodeDestinasi] = @pKodeDestinasi, [KodeLayanan] = @pKodeLayanan, [KodeCustomer] = @pKodeCustomer, [HargaPerKoli] = @pHargaPerKoli, [MaxKgPerKoli] = @pMaxKgPerKoli, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [Id] = @pkId; SELECT [Id], [KodePickup], [KodeDestinasi], [KodeLayanan], [KodeCustomer], [HargaPerKoli], [MaxKgPerKoli], [CB], [CO], [MB], [MO] FROM [Administration_PriceListB2B] WHERE [Id] = @pkId;"

    ''' <summary>
    ''' Step one of a keyed update. It loads the stored row into UpdateRow for the caller to edit
    ''' before calling Update.
    ''' </summary>
    Public Function BeginUpdate(ByVal pId As Integer) As ExecutionResult
        ' The key is kept before the query runs, so it stays set even if the row is not found or
        ' the read fails, and a later Update will still target it.
        pkId = pId
        Dim ExecResult As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlRead As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            ' Reuses the by-key SELECT template, so @pId is the parameter name here.
            SqlCmd.CommandText = FAdministration_PriceListB2BSK
            SqlCmd.Connection.Open()
        Else '===> Transaction Query
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListB2BSK
        End If

        Try
            If SqlTransObj Is Nothing Then '===> NON Transaction Query
                SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlCmd.Parameters(0).Value = pId
                SqlRead = SqlCmd.ExecuteReader(CommandBehaviour)
            Else '===> Transaction Query
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pId
                SqlRead = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows is emptied and not refilled here. UpdateRow starts as a fresh object, so when
            ' no row matches it keeps the defaults of a new Administration_PriceListB2BRow.
            Rows.Clear()
            UpdateRow = New Administration_PriceListB2BRow
            ' The result stays EMPTY unless the loop reads a row. IsHasResult is not set by this
            ' method.
            ExecResult.Result = RESULTTYPE.EMPTY

            ' Values go straight into UpdateRow instead of through AssignResult. If several rows
            ' were returned, each one overwrites the last.
            While SqlRead.Read()
                If SqlRead.IsDBNull(0) Then
                    UpdateRow.Id = Nothing
                Else
                    UpdateRow.Id = SqlRead(0)
                End If
                UpdateRow.KodePickup = IIf(SqlRead.IsDBNull(1), Nothing, SqlRead(1))
                UpdateRow.KodeDestinasi = IIf(SqlRead.IsDBNull(2), Nothing, SqlRead(2))
                UpdateRow.KodeLayanan = IIf(SqlRead.IsDBNull(3), Nothing, SqlRead(3))
                UpdateRow.KodeCustomer = IIf(SqlRead.IsDBNull(4), Nothing, SqlRead(4))
                If SqlRead.IsDBNull(5) Then
                    UpdateRow.HargaPerKoli = Nothing
                Else
                    ' The price value is converted with CDbl before it is stored. MaxKgPerKoli
                    ' below gets the same treatment.
                    UpdateRow.HargaPerKoli = CDbl(SqlRead(5))
                End If
                If SqlRead.IsDBNull(6) Then
                    UpdateRow.MaxKgPerKoli = Nothing
                Else
                    UpdateRow.MaxKgPerKoli = CDbl(SqlRead(6))
                End If
                UpdateRow.CB = IIf(SqlRead.IsDBNull(7), Nothing, SqlRead(7))
                UpdateRow.CO = IIf(SqlRead.IsDBNull(8), Nothing, SqlRead(8))
                UpdateRow.MB = IIf(SqlRead.IsDBNull(9), Nothing, SqlRead(9))
                UpdateRow.MO = IIf(SqlRead.IsDBNull(10), Nothing, SqlRead(10))
                ExecResult.Result = RESULTTYPE.SUCCESS
            End While

            SqlRead.Close()
            SqlRead = Nothing

        Catch ex As Exception
            If SqlRead IsNot Nothing Then SqlRead.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Step two of a keyed update. It sends every field of UpdateRow for the key stored by
    ''' BeginUpdate.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' Without a prior BeginUpdate, pkId is still 0, and a blank ExecutionResult comes back
        ' without any database call.
        If pkId = 0 Then
            Return New ExecutionResult
        End If
        Dim ExecResult As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlRead As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = FAdministration_PriceListB2BU
            SqlCmd.Connection.Open()
        Else '===> Transaction Query
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListB2BU
        End If

        Try
            If SqlTransObj Is Nothing Then '===> NON Transaction Query
                ' Only on this path, GetDataByKey runs first on its own connection. It replaces
                ' Rows with the row as currently stored and writes LastExecutionResult, before the
                ' update runs.
                GetDataByKey(pkId)
                ' @pkId at index 0 is the key the WHERE clause matches. Each value index that
                ' follows must stay in step with its Add call.
                SqlCmd.Parameters.Add("@pkId", SqlDbType.Int)
                SqlCmd.Parameters(0).Value = pkId
                SqlCmd.Parameters.Add("@ppkId", SqlDbType.Int)
                SqlCmd.Parameters(1).Value = UpdateRow.Id
                SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlCmd.Parameters(2).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
                SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlCmd.Parameters(3).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                SqlCmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
                SqlCmd.Parameters(4).Value = IIf(UpdateRow.KodeLayanan Is Nothing, DBNull.Value, UpdateRow.KodeLayanan)
                SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                SqlCmd.Parameters(5).Value = IIf(UpdateRow.KodeCustomer Is Nothing, DBNull.Value, UpdateRow.KodeCustomer)
                SqlCmd.Parameters.Add("@pHargaPerKoli", SqlDbType.Decimal)
                SqlCmd.Parameters(6).Value = IIf(UpdateRow.HargaPerKoli Is Nothing, DBNull.Value, UpdateRow.HargaPerKoli)
                SqlCmd.Parameters.Add("@pMaxKgPerKoli", SqlDbType.Decimal)
                SqlCmd.Parameters(7).Value = IIf(UpdateRow.MaxKgPerKoli Is Nothing, DBNull.Value, UpdateRow.MaxKgPerKoli)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlCmd.Parameters(8).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlCmd.Parameters(9).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlCmd.Parameters(10).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlCmd.Parameters(11).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlRead = SqlCmd.ExecuteReader(CommandBehaviour)
            Else '===> Transaction Query
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkId
                SqlTransObj.SqlCmd.Parameters.Add("@ppkId", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.Id
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.KodeLayanan Is Nothing, DBNull.Value, UpdateRow.KodeLayanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.KodeCustomer Is Nothing, DBNull.Value, UpdateRow.KodeCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pHargaPerKoli", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.HargaPerKoli Is Nothing, DBNull.Value, UpdateRow.HargaPerKoli)
                SqlTransObj.SqlCmd.Parameters.Add("@pMaxKgPerKoli", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.MaxKgPerKoli Is Nothing, DBNull.Value, UpdateRow.MaxKgPerKoli)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlRead = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows receives the row returned by the trailing SELECT after the update. When no row
            ' had the key, IsHasResult is False while Result is still SUCCESS.
            ExecResult.IsHasResult = AssignResult(SqlRead)
            SqlRead.Close()
            SqlRead = Nothing

            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlRead IsNot Nothing Then SqlRead.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' The SELECT runs before the UPDATE, so the rows returned show the values from before
    ''' SetValues was applied. {0} is used by both statements.
    ''' </summary>
    Private FAdministration_PriceListB2BUF As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeLayanan], [KodeCustomer], [HargaPerKoli], [MaxKgPerKoli], [CB], [CO], [MB], [MO] FROM [Administration_PriceListB2B] WHERE {0}; UPDATE [Administration_PriceListB2B] SET {1} WHERE {0};"

    ''' <summary>
    ''' SetValues is a raw SET list. For example, Filter "[KodeCustomer] = 'C1'" with SetValues
    ''' "[HargaPerKoli] = 15000" gives "... WHERE [KodeCustomer] = 'C1'; UPDATE
    ''' [Administration_PriceListB2B] SET [HargaPerKoli] = 15000 WHERE [KodeCustomer] = 'C1';".
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim SqlCmd As SqlCommand = Nothing
        Dim SqlRead As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = CommandTimeout
            SqlCmd.CommandText = String.Format(FAdministration_PriceListB2BUF, Filter, SetValues)
            SqlCmd.Connection.Open()
        Else '===> Transaction Query
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PriceListB2BUF, Filter, SetValues)
        End If

        Try
            If SqlTransObj Is Nothing Then '===> NON Transaction Query
                SqlRead = SqlCmd.ExecuteReader(CommandBehaviour)
            Else '===> Transaction Query
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlRead = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlRead)
            SqlRead.Close()
            SqlRead = Nothing

            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If SqlRead IsNot Nothing Then SqlRead.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then '===> NON Transaction Query
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Insert rows in bulk.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        ' Sends every queued InsertRow entry to the table in one SqlBulkCopy pass instead of one
        ' INSERT per row. No Rows or reader is involved.
        Dim ExecResult As New ExecutionResult
        Try
            ' Columns are added without a type, so they are string columns, and SqlBulkCopy
            ' converts the values to the server column types while writing.
            Dim Administration_PriceListB2BDT As New DataTable("Administration_PriceListB2B")
            ' No ColumnMappings are set, so SqlBulkCopy matches these columns to the table's
            ' columns by position. This list must keep the table's column order.
            Administration_PriceListB2BDT.Columns.Add("Id")
            Administration_PriceListB2BDT.Columns.Add("KodePickup")
            Administration_PriceListB2BDT.Columns.Add("KodeDestinasi")
            Administration_PriceListB2BDT.Columns.Add("KodeLayanan")
            Administration_PriceListB2BDT.Columns.Add("KodeCustomer")
            Administration_PriceListB2BDT.Columns.Add("HargaPerKoli")
            Administration_PriceListB2BDT.Columns.Add("MaxKgPerKoli")
            Administration_PriceListB2BDT.Columns.Add("CB")
            Administration_PriceListB2BDT.Columns.Add("CO")
            Administration_PriceListB2BDT.Columns.Add("MB")
            Administration_PriceListB2BDT.Columns.Add("MO")
            For Each Administration_PriceListB2BRow As Administration_PriceListB2BRow In InsertRow
                ' Each row's RowArray becomes one DataRow, with its values taken in the column
                ' order declared above.
                Administration_PriceListB2BDT.Rows.Add(Administration_PriceListB2BRow.RowArray)
            Next
            If SqlTransObj Is Nothing Then '===> NON Transaction Query
                Using SqlCon As New SqlConnection(ConnectionString)
                    SqlCon.Open()
                    ' The copy runs on a connection opened just for it, and the Using blocks close
                    ' it even when WriteToServer throws.
                    Using sbc As New SqlBulkCopy(SqlCon)
                        sbc.DestinationTableName = "Administration_PriceListB2B"
                        sbc.WriteToServer(Administration_PriceListB2BDT)
                    End Using
                    Administration_PriceListB2BDT.Dispose()
                    ExecResult.Result = RESULTTYPE.SUCCESS
                End Using
            Else '===> Transaction Query
                ' The shared connection and transaction are passed in, so the copied rows belong
                ' to the caller's transaction.
                Using sbc As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    sbc.DestinationTableName = "Administration_PriceListB2B"
                    sbc.WriteToServer(Administration_PriceListB2BDT)
                End Using
                Administration_PriceListB2BDT.Dispose()
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
            ' The queue is cleared only after a successful write. After a failure the rows stay in
            ' InsertRow and can be sent again.
            InsertRow.Clear()
        Catch ex As Exception
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Is key available in database or not.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pId As Integer) As Boolean
        ' Calls GetDataByKey, so Rows and LastExecutionResult are replaced as a side effect. A
        ' failed query inside GetDataByKey returns IsHasResult False, so False can mean either
        ' that the key is missing or that the read failed, while a failure to open the connection
        ' propagates as an exception.
        Try
            If GetDataByKey(pId).IsHasResult Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Assign values from data reader into properties' rows, can be modified if necessary.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        ' Rows is cleared first so it reflects only this reader. Only the reader's current result
        ' set is read, which is the SELECT's rows in the batches above.
        Rows.Clear()

        ' Columns are read by ordinal 0 to 10, matching the column order of every SELECT template,
        ' so reordering a template's columns would put values into the wrong properties.
        While Dr.Read()
            Dim R As New Administration_PriceListB2BRow
            If Dr.IsDBNull(0) Then
                R.Id = Nothing
            Else
                ' A non-null Id is assigned from the raw reader value. The code field columns that
                ' follow map DBNull to Nothing through IIf.
                R.Id = Dr(0)
            End If
            R.KodePickup = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            R.KodeDestinasi = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            R.KodeLayanan = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            R.KodeCustomer = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            If Dr.IsDBNull(5) Then
                R.HargaPerKoli = Nothing
            Else
                ' The price and weight columns are converted with CDbl when not null, the same
                ' conversion BeginUpdate uses.
                R.HargaPerKoli = CDbl(Dr(5))
            End If
            If Dr.IsDBNull(6) Then
                R.MaxKgPerKoli = Nothing
            Else
                R.MaxKgPerKoli = CDbl(Dr(6))
            End If
            R.CB = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            R.CO = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            R.MB = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            R.MO = IIf(Dr.IsDBNull(10), Nothing, Dr(10))

            Rows.Add(R)
        End While

        ' True exactly when this reader produced at least one row. Callers store it as
        ' IsHasResult.
        If Rows.Count() > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
