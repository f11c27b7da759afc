Imports RensaTix.Common

''' <summary>
''' Reads and writes the Administration_Produk table in one of two modes chosen by the constructor.
''' It either opens and closes its own SqlConnection for each call, or runs every statement on the
''' command of a SqlTrans object. Each data method records its outcome in both its return value and
''' LastExecutionResult.
''' </summary>
Public Class Administration_Produk

#Region "Constructor"
''' <summary>
''' Connection-string mode: each method builds a new SqlCommand and SqlConnection from this string,
''' opens it, and closes and disposes it before returning.
''' </summary>
Public Sub New(pConnectionString as String)
    ConnectionString = pConnectionString
End Sub

''' <summary>
''' Transaction mode: every method reuses SqlTransObj.SqlCmd, and BulkInsert uses its SqlCon and
''' SqlTrn. Nothing here opens or closes that connection, so its lifetime stays with the caller.
''' </summary>
Public Sub New(ByRef pSqlTransaction As SqlTrans)
    SqlTransObj = pSqlTransaction
End Sub
#End Region

#Region "Field Names"
    ''' <summary>
    ''' Used by GetData. The column order here is the order AssignResult reads by position (0 to 6),
    ''' so every SELECT in this region must keep it.
    ''' </summary>
    Private FAdministration_ProdukSA As String = "SELECT [KodeProduk], [NamaProduk], [Flag], [CB], [CO], [MB], [MO] FROM [Administration_Produk];"
    ''' <summary>
    ''' {0} is filled by String.Format with the caller's WHERE text exactly as given; for example,
    ''' "[Flag] = 'Y'" produces "... WHERE [Flag] = 'Y';".
    ''' </summary>
    Private FAdministration_ProdukSAF As String = "SELECT [KodeProduk], [NamaProduk], [Flag], [CB], [CO], [MB], [MO] FROM [Administration_Produk] WHERE {0};"
    ''' <summary>
    ''' {1} takes the row count and {0} the filter, so ("[Flag] = 'Y'", 10) becomes "SELECT TOP 10
    ''' ... WHERE [Flag] = 'Y';".
    ''' </summary>
    Private FAdministration_ProdukSAFTOPN As String = "SELECT TOP {1} [KodeProduk], [NamaProduk], [Flag], [CB], [CO], [MB], [MO] FROM [Administration_Produk] WHERE {0};"
    
    Private FAdministration_ProdukSK As String = "SELECT [KodeProduk], [NamaProduk], [Flag], [CB], [CO], [MB], [MO] FROM [Administration_Produk] WHERE [KodeProduk] = @pKodeProduk;"
    ''' <summary>
    ''' The INSERT produces no result set, so the reader's first result is the trailing SELECT. That
    ''' lets AssignResult load the row just stored into Rows.
    ''' </summary>
    Private FAdministration_ProdukI As String = "INSERT INTO [Administration_Produk] ([KodeProduk], [NamaProduk], [Flag], [CB], [CO], [MB], [MO]) VALUES (@pKodeProduk, @pNamaProduk, @pFlag, @pCB, @pCO, @pMB, @pMO); SELECT [KodeProduk], [NamaProduk], [Flag], [CB], [CO], [MB], [MO] FROM [Administration_Produk] WHERE [KodeProduk] = @pKodeProduk;"
    ''' <summary>
    ''' The SELECT runs before the DELETE so the reader still returns the row being removed, and
    ''' Rows ends up holding what was deleted.
    ''' </summary>
    Private FAdministration_ProdukD As String = "SELECT [KodeProduk], [NamaProduk], [Flag], [CB], [CO], [MB], [MO] FROM [Administration_Produk] WHERE [KodeProduk] = @pKodeProduk; DELETE FROM [Administration_Produk] WHERE [KodeProduk] = @pKodeProduk;"
    ''' <summary>
    ''' {0} appears twice, so the same filter text selects the rows and then deletes them.
    ''' </summary>
    Private FAdministration_ProdukDF As String = "SELECT [KodeProduk], [NamaProduk], [Flag], [CB], [CO], [MB], [MO] FROM [Administration_Produk] WHERE {0}; DELETE FROM [Administration_Produk] WHERE {0};"
    ''' <summary>
    ''' Returns no result set, so AssignResult finds no rows and leaves Rows empty.
    ''' </summary>
    Private FAdministration_ProdukT As String = "TRUNCATE TABLE [Administration_Produk];"
    
    Private FAdministration_ProdukU As String = "UPDATE [Administration_Produk] SET [KodeProduk] = @ppkKodeProduk, [NamaProduk] = @pNamaProduk, [Flag] = @pFlag, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [KodeProduk] = @pkKodeProduk; SELECT [KodeProduk], [NamaProduk], [Flag], [CB], [CO], [MB], [MO] FROM [Administration_Produk] WHERE [KodeProduk] = @ppkKodeProduk;"
    ''' <summary>
    ''' The SELECT precedes the UPDATE, so Rows gets the matching rows as they were before the
    ''' change; {1} is a raw SET list such as "[Flag] = 'N'".
    ''' </summary>
    Private FAdministration_ProdukUF As String = "SELECT [KodeProduk], [NamaProduk], [Flag], [CB], [CO], [MB], [MO] FROM [Administration_Produk] WHERE {0}; UPDATE [Administration_Produk] SET {1} WHERE {0};"
#End Region

#Region "Variables"
    ''' <summary>
    ''' Key of the row being edited. BeginUpdate sets it, Update uses it in its WHERE clause and
    ''' then moves it to the new key; while it is Nothing, Update does nothing.
    ''' </summary>
    Private pkKodeProduk As String = Nothing
#End Region

#Region "Properties"
    Public ConnectionString As String = ""
    ''' <summary>
    ''' CloseConnection makes closing the reader also close the connection in connection-string
    ''' mode. The transaction branches call ExecuteReader() without it, so the shared connection
    ''' stays open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = Data.CommandBehavior.CloseConnection
    ''' <summary>
    ''' Replaced at the end of every data method except Update's early return, so it always reflects
    ''' the most recent completed call.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    Private SqlTransObj As SqlTrans

    ''' <summary>
    ''' Replaced wholesale by each AssignResult call, so it holds only the result of the most recent
    ''' read, insert, delete or update.
    ''' </summary>
    Public Rows As New List(Of Administration_ProdukRow)
    Public ReadOnly Property Row() As Administration_ProdukRow
        Get
            ' Indexes the first element without checking, so reading Row when Rows is empty (after
            ' an EMPTY or FAILED result) throws ArgumentOutOfRangeException.
            Return Rows(0)
        End Get
    End Property
    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property
    ''' <summary>
    ''' Holds the editable copy for the BeginUpdate, then Update sequence. BeginUpdate replaces it,
    ''' the caller changes its fields, and Update writes every field back, including KodeProduk as
    ''' the possible new key.
    ''' </summary>
    Public UpdateRow As New Administration_ProdukRow
    ''' <summary>
    ''' Staging list for BulkInsert, which empties it only after a successful copy; after a failure
    ''' the rows remain for a retry.
    ''' </summary>
    Public InsertRow As New List(Of Administration_ProdukRow)

    ''' <summary>
    ''' Builds a new table from the current Rows on every access, with CO and MO typed as DateTime
    ''' and the rest as String. It then hands the table to Common.ReplaceColumnName together with
    ''' the name pairs from PrepareNewColName.
    ''' </summary>
    Public ReadOnly Property Administration_ProdukDataTable() As Data.DataTable
        Get
            Dim Table As New Data.DataTable("Administration_Produk")
            Table.Columns.Add("KodeProduk", GetType(String))
            Table.Columns.Add("NamaProduk", GetType(String))
            Table.Columns.Add("Flag", GetType(String))
            Table.Columns.Add("CB", GetType(String))
            Table.Columns.Add("CO", GetType(DateTime))
            Table.Columns.Add("MB", GetType(String))
            Table.Columns.Add("MO", GetType(DateTime))
        
            For Each Row As Administration_ProdukRow In Rows
                Dim NewRow As Object() = {Row.KodeProduk, Row.NamaProduk, Row.Flag, Row.CB, Row.CO, Row.MB, Row.MO}
                Table.Rows.Add(NewRow)
            Next
            ' Refills SubColNameList just before it is used, so the pairs passed along are always
            ' the fixed set below.
            PrepareNewColName()
            Return Common.ReplaceColumnName(Table, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Pairs of a raw column name and a display label, for example "KodeProduk" to "Kode Produk".
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    Public Sub PrepareNewColName()
        ' Clearing first keeps repeated calls from piling up duplicate pairs.
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodeProduk", "Kode Produk"))
        SubColNameList.Add(New SubsColName("NamaProduk", "Nama Produk"))
        SubColNameList.Add(New SubsColName("Flag", "Flag"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub
#End Region

#Region "Methods"
''' <summary>
''' Loads every row of the table into Rows. The result is EMPTY when no rows come back, SUCCESS
''' otherwise, and FAILED with the exception message if the read throws.
''' </summary>
Public Function GetData() As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    ' The command is prepared outside the Try, so an error while opening the connection is not
    ' turned into a FAILED result here.
    If SqlTransObj Is Nothing Then
        Cmd = New SqlClient.SqlCommand
        Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = CommandTimeout
        Cmd.CommandText = FAdministration_ProdukSA
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
        SqlTransObj.SqlCmd.CommandText = FAdministration_ProdukSA
    End If

    Try
        If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            ' The shared command keeps whatever parameters the previous call added, so they are
            ' cleared before each run even when this query needs none.
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
        End If
        ' IsHasResult is True exactly when AssignResult put at least one row into Rows.
        Result.IsHasResult = AssignResult(Dr)
        ' Closing the reader at once also closes the connection in connection-string mode because
        ' of CommandBehaviour. Setting Dr to Nothing stops the Catch block from closing it a
        ' second time.
        Dr.Close() : Dr = Nothing
        
        If Rows.Count = 0 Then
            Result.Result = RESULTTYPE.EMPTY
        Else
            Result.Result = RESULTTYPE.SUCCESS
        End If
    Catch ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Result.MessageException = ex.Message
        Result.Result = RESULTTYPE.FAILED
    End Try

    ' Only connections this class opened are closed; the transaction's command is left open for
    ' further calls.
    If SqlTransObj Is Nothing Then
        Cmd.Connection.Close()
        Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
End Function

''' <summary>
''' Same flow as GetData, but filtered by key through a VarChar parameter. The result is EMPTY when
''' no row has that KodeProduk.
''' </summary>
Public Function GetDataByKey(pKodeProduk As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
        Cmd = New SqlClient.SqlCommand
        Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = CommandTimeout
        Cmd.CommandText = FAdministration_ProdukSK
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
        SqlTransObj.SqlCmd.CommandText = FAdministration_ProdukSK
    End If

    Try
        If SqlTransObj Is Nothing Then
            Cmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
            ' Parameters(0) refers to the parameter added on the line above, so the Add and index
            ' order must stay paired.
            Cmd.Parameters(0).Value = pKodeProduk
            
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(0).Value = pKodeProduk
            
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
        End If
        Result.IsHasResult = AssignResult(Dr)
        Dr.Close() : Dr = Nothing

        If Rows.Count = 0 Then
            Result.Result = RESULTTYPE.EMPTY
        Else
            Result.Result = RESULTTYPE.SUCCESS
        End If
    Catch ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Result.MessageException = ex.Message
        Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
        Cmd.Connection.Close()
        Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
End Function

''' <summary>
''' The filter text is inserted into the SQL as given, so it must be a valid WHERE body; an empty
''' string gives "WHERE ;", which fails and yields FAILED.
''' </summary>
Public Function GetDataFilter(Filter As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
        Cmd = New SqlClient.SqlCommand
        Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = CommandTimeout
        Cmd.CommandText = String.Format(FAdministration_ProdukSAF, Filter)
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
        SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_ProdukSAF, Filter)
    End If

    Try
        If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
        End If
        Result.IsHasResult = AssignResult(Dr)
        Dr.Close() : Dr = Nothing

        If Rows.Count = 0 Then
            Result.Result = RESULTTYPE.EMPTY
        Else
            Result.Result = RESULTTYPE.SUCCESS
        End If
    Catch ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Result.MessageException = ex.Message
        Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
        Cmd.Connection.Close()
        Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
End Function

''' <summary>
''' NumberOfRows is formatted straight into TOP; for example, 5 returns at most five matching rows,
''' in whatever order the server produces.
''' </summary>
Public Function GetDataFilterTopN(Filter As String, NumberOfRows As Integer) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
        Cmd = New SqlClient.SqlCommand
        Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = CommandTimeout
        Cmd.CommandText = String.Format(FAdministration_ProdukSAFTOPN, Filter, NumberOfRows)
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
        SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_ProdukSAFTOPN, Filter, NumberOfRows)
    End If

    Try
        If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
        End If
        Result.IsHasResult = AssignResult(Dr)
        Dr.Close() : Dr = Nothing

        If Rows.Count = 0 Then
            Result.Result = RESULTTYPE.EMPTY
        Else
            Result.Result = RESULTTYPE.SUCCESS
        End If
    Catch ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Result.MessageException = ex.Message
        Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
        Cmd.Connection.Close()
        Cmd.Dispose()
    End If
    
    LastExecutionResult = Result
    Return Result

End Function

''' <summary>
''' Inserts one row and reads it back into Rows. Each argument that is Nothing is sent as DBNull, so
''' the column is stored as NULL.
''' </summary>
Public Function Insert(pKodeProduk As Object, pNamaProduk As Object, pFlag As Object, pCB As Object, pCO As Object, pMB As Object, pMO As Object) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
        Cmd = New SqlClient.SqlCommand
        Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = CommandTimeout
        Cmd.CommandText = FAdministration_ProdukI
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
        SqlTransObj.SqlCmd.CommandText = FAdministration_ProdukI
    End If

    Try
        If SqlTransObj Is Nothing Then
            Cmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
            ' IIf evaluates both branches and returns Object, which suits these Object parameters;
            ' Nothing becomes DBNull.Value, and any other value is passed through unchanged.
            Cmd.Parameters(0).Value = IIf(pKodeProduk Is Nothing, DBNull.Value, pKodeProduk)
            Cmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
            Cmd.Parameters(1).Value = IIf(pNamaProduk Is Nothing, DBNull.Value, pNamaProduk)
            Cmd.Parameters.Add("@pFlag", SqlDbType.VarChar)
            Cmd.Parameters(2).Value = IIf(pFlag Is Nothing, DBNull.Value, pFlag)
            Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
            Cmd.Parameters(3).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
            ' CO and MO are typed DateTime, so a value the provider cannot convert to a date makes
            ' execution throw and the call returns FAILED.
            Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
            Cmd.Parameters(4).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
            Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
            Cmd.Parameters(5).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
            Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
            Cmd.Parameters(6).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)

            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeProduk Is Nothing, DBNull.Value, pKodeProduk)
            SqlTransObj.SqlCmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pNamaProduk Is Nothing, DBNull.Value, pNamaProduk)
            SqlTransObj.SqlCmd.Parameters.Add("@pFlag", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pFlag Is Nothing, DBNull.Value, pFlag)
            SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
            SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
            SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
            SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)

            Dr = SqlTransObj.SqlCmd.ExecuteReader()
        End If
        ' Rows now holds the freshly inserted row as read back by the trailing SELECT in the
        ' batch.
        Result.IsHasResult = AssignResult(Dr)
        Dr.Close() : Dr = Nothing
        ' Reported as SUCCESS without checking Rows, unlike the read methods, which distinguish
        ' EMPTY.
        Result.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Result.MessageException = ex.Message
        Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
        Cmd.Connection.Close()
        Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
End Function

''' <summary>
''' Reads the row for the key and then deletes it in one batch. Rows keeps the removed row, and
''' IsHasResult tells whether anything matched.
''' </summary>
Public Function DeleteByKey(pKodeProduk As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
        Cmd = New SqlClient.SqlCommand
        Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = CommandTimeout
        Cmd.CommandText = FAdministration_ProdukD
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
        SqlTransObj.SqlCmd.CommandText = FAdministration_ProdukD
    End If

    Try
        If SqlTransObj Is Nothing Then
            Cmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
            Cmd.Parameters(0).Value = pKodeProduk
            
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(0).Value = pKodeProduk
            
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
        End If
        Result.IsHasResult = AssignResult(Dr)
        ' The DELETE follows the SELECT in the same batch; the reader finishes processing the
        ' batch by the time it is closed here.
        Dr.Close() : Dr = Nothing
        ' SUCCESS is set even when no row had the key; check IsHasResult or RowCount to tell the
        ' two cases apart.
        Result.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Result.MessageException = ex.Message
        Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
        Cmd.Connection.Close()
        Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
End Function

''' <summary>
''' Like DeleteByKey but for every row matching the raw filter. Rows receives all of them as they
''' were just before deletion.
''' </summary>
Public Function DeleteFilter(Filter As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
        Cmd = New SqlClient.SqlCommand
        Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = CommandTimeout
        Cmd.CommandText = String.Format(FAdministration_ProdukDF, Filter)
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
        SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_ProdukDF, Filter)
    End If

    Try
        If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
        End If
        Result.IsHasResult = AssignResult(Dr)
        Dr.Close() : Dr = Nothing
        Result.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Result.MessageException = ex.Message
        Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
        Cmd.Connection.Close()
        Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
End Function

''' <summary>
''' Empties the table. Since no result set comes back, AssignResult clears Rows and IsHasResult ends
''' up False even on success.
''' </summary>
Public Function Truncate() As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
        Cmd = New SqlClient.SqlCommand
        Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = CommandTimeout
        Cmd.CommandText = FAdministration_ProdukT
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
        SqlTransObj.SqlCmd.CommandText = FAdministration_ProdukT
    End If

    Try
        If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
        End If
        Result.IsHasResult = AssignResult(Dr)
        Dr.Close() : Dr = Nothing
        Result.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Result.MessageException = ex.Message
        Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
        Cmd.Connection.Close()
        Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
End Function

''' <summary>
''' First step of an edit: it remembers the key in pkKodeProduk and loads the current values into a
''' new UpdateRow, not into Rows. The result is EMPTY when the key matches nothing, leaving
''' UpdateRow blank.
''' </summary>
Public Function BeginUpdate(pKodeProduk As String) As ExecutionResult
    ' Stored before the query runs, so the key is kept for Update even if this read fails or finds
    ' nothing.
    Me.pkKodeProduk = pKodeProduk

    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
        Cmd = New SqlClient.SqlCommand
        Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = CommandTimeout
        Cmd.CommandText = FAdministration_ProdukSK
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
        SqlTransObj.SqlCmd.CommandText = FAdministration_ProdukSK
    End If

    Try
        If SqlTransObj Is Nothing Then
            Cmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
            Cmd.Parameters(0).Value = pKodeProduk
            
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(0).Value = pKodeProduk
            
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
        End If

        ' Rows is cleared but not refilled here, so after BeginUpdate Rows is empty and Row would
        ' throw.
        Rows.Clear()
        UpdateRow = New Administration_ProdukRow
        ' Starts as EMPTY and becomes SUCCESS only inside the loop, so a key with no match leaves
        ' it EMPTY.
        Result.Result = RESULTTYPE.EMPTY
        While Dr.Read()
            UpdateRow.KodeProduk = Dr(0)  'KodeProduk - String
            ' DBNull columns become Nothing; Update later turns each Nothing back into DBNull, so
            ' a NULL field round-trips unchanged.
            UpdateRow.NamaProduk = IIf(Dr.IsDBNull(1), Nothing, Dr(1))  'NamaProduk - String
            UpdateRow.Flag = IIf(Dr.IsDBNull(2), Nothing, Dr(2))  'Flag - String
            UpdateRow.CB = IIf(Dr.IsDBNull(3), Nothing, Dr(3))  'CB - String
            UpdateRow.CO = IIf(Dr.IsDBNull(4), Nothing, Dr(4))  'CO - DateTime
            UpdateRow.MB = IIf(Dr.IsDBNull(5), Nothing, Dr(5))  'MB - String
            UpdateRow.MO = IIf(Dr.IsDBNull(6), Nothing, Dr(6))  'MO - DateTime
            Result.Result = RESULTTYPE.SUCCESS

        End While
        Dr.Close() : Dr = Nothing
    Catch ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Result.MessageException = ex.Message
        Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
        Cmd.Connection.Close()
        Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
End Function

''' <summary>
''' Second step of an edit. It writes every field of UpdateRow to the row whose key BeginUpdate
''' remembered, then reads the row back under its possibly new key. Example: BeginUpdate("A01"), set
''' UpdateRow.KodeProduk = "A02", then Update() renames the row to A02, and Rows and pkKodeProduk
''' now refer to "A02".
''' </summary>
Public Function Update() As ExecutionResult
    ' With a String, "= Nothing" is also True for "", so both Nothing and an empty key return a
    ' fresh ExecutionResult at once. No SQL runs, and LastExecutionResult keeps its previous
    ' value.
    If pkKodeProduk = Nothing Then
        Return New ExecutionResult
    End If

    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
        Cmd = New SqlClient.SqlCommand
        Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = CommandTimeout
        Cmd.CommandText = FAdministration_ProdukU
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
        SqlTransObj.SqlCmd.CommandText = FAdministration_ProdukU
    End If

    Try
        If SqlTransObj Is Nothing Then
            ' Reads the current row for the remembered key on a separate connection, which also
            ' replaces Rows and LastExecutionResult. Both are overwritten again later in this
            ' method.
            GetDataByKey(pkKodeProduk)

            Cmd.Parameters.Add("@pkKodeProduk", SqlDbType.VarChar)
            Cmd.Parameters(0).Value = pkKodeProduk
            Cmd.Parameters.Add("@ppkKodeProduk", SqlDbType.VarChar)
            ' The new key comes from UpdateRow, so leaving UpdateRow.KodeProduk as loaded keeps
            ' the key unchanged.
            Cmd.Parameters(1).Value = UpdateRow.KodeProduk
            Cmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
            Cmd.Parameters(2).Value = IIf(UpdateRow.NamaProduk Is Nothing, DBNull.Value, UpdateRow.NamaProduk)
            Cmd.Parameters.Add("@pFlag", SqlDbType.VarChar)
            Cmd.Parameters(3).Value = IIf(UpdateRow.Flag Is Nothing, DBNull.Value, UpdateRow.Flag)
            Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
            Cmd.Parameters(4).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
            Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
            Cmd.Parameters(5).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
            Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
            Cmd.Parameters(6).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
            Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
            Cmd.Parameters(7).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)

            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            SqlTransObj.SqlCmd.Parameters.Add("@pkKodeProduk", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeProduk
            SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeProduk", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeProduk
            SqlTransObj.SqlCmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.NamaProduk Is Nothing, DBNull.Value, UpdateRow.NamaProduk)
            SqlTransObj.SqlCmd.Parameters.Add("@pFlag", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.Flag Is Nothing, DBNull.Value, UpdateRow.Flag)
            SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
            SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
            SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
            SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)

            Dr = SqlTransObj.SqlCmd.ExecuteReader()
        End If
        ' The trailing SELECT uses the new key, so Rows holds the updated row even when KodeProduk
        ' was changed.
        Result.IsHasResult = AssignResult(Dr)
        Dr.Close() : Dr = Nothing
        ' Moves the remembered key to the new value so a later Update call finds the renamed row.
        ' On failure this line is skipped and the old key stays.
        pkKodeProduk = UpdateRow.KodeProduk
        Result.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Result.MessageException = ex.Message
        Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
        Cmd.Connection.Close()
        Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
End Function

''' <summary>
''' Applies a raw SET list to every row matching a raw filter. For example, ("[Flag] = 'Y'", "[Flag]
''' = 'N'") loads the rows flagged Y into Rows with their old values, then sets them to N.
''' </summary>
Public Function UpdateFilter(Filter As String, SetValues As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
        Cmd = New SqlClient.SqlCommand
        Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = CommandTimeout
        Cmd.CommandText = String.Format(FAdministration_ProdukUF, Filter, SetValues)
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
        SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_ProdukUF, Filter, SetValues)
    End If

    Try
        If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader()
        End If
        Result.IsHasResult = AssignResult(Dr)
        Dr.Close() : Dr = Nothing
        Result.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Result.MessageException = ex.Message
        Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
        Cmd.Connection.Close()
        Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
End Function

''' <summary>
''' Copies every staged InsertRow entry to the server in one SqlBulkCopy operation, then empties
''' InsertRow. With a transaction the copy joins it; otherwise it uses its own connection.
''' </summary>
Public Function BulkInsert() As ExecutionResult
    Dim Result As New ExecutionResult
    Try

        Dim Table As New Data.DataTable("Administration_Produk")
        ' Columns are added without a type, so each defaults to String; the values are converted
        ' to the destination column types during the copy.
        Table.Columns.Add("KodeProduk")
        Table.Columns.Add("NamaProduk")
        Table.Columns.Add("Flag")
        Table.Columns.Add("CB")
        Table.Columns.Add("CO")
        Table.Columns.Add("MB")
        Table.Columns.Add("MO")
        
        For Each Row As Administration_ProdukRow In InsertRow
            ' RowArray supplies the values of one row. Without ColumnMappings, SqlBulkCopy matches
            ' columns by position, so their order must follow the destination table's column
            ' order.
            Table.Rows.Add(Row.RowArray)
        Next
        
        If SqlTransObj Is Nothing Then
            ' Using disposes the connection even when WriteToServer throws, and the Catch below
            ' then reports FAILED.
            Using Cn As New SqlClient.SqlConnection(ConnectionString)
                Cn.Open()
                Using bc As New SqlClient.SqlBulkCopy(Cn)
                    bc.DestinationTableName = "Administration_Produk"
                    bc.WriteToServer(Table)
                End Using
                Table.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
                InsertRow.Clear()
                ' Leaves the Try after the connection-string path so execution does not fall
                ' through to the transaction copy below.
                Exit Try
            End Using
        End If

        ' Passing the transaction's connection and SqlTrn makes the copy part of the caller's
        ' transaction, so it commits or rolls back with the rest.
        Using bc As New SqlClient.SqlBulkCopy(SqlTransObj.SqlCon, SqlClient.SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
            bc.DestinationTableName = "Administration_Produk"
            bc.WriteToServer(Table)
        End Using
        Table.Dispose()
        Result.Result = RESULTTYPE.SUCCESS
        ' The list is emptied only after the write succeeded; on an exception control jumps to
        ' Catch first and the staged rows remain.
        InsertRow.Clear()
    Catch ex As Exception
        Result.MessageException = ex.Message
        Result.Result = RESULTTYPE.FAILED
    End Try

    LastExecutionResult = Result
    Return Result

End Function

''' <summary>
''' Returns True when a row with this key already exists, that is, when GetDataByKey filled Rows. As
''' a side effect it replaces Rows and LastExecutionResult.
''' </summary>
Public Function IsKeyAvailable(pKodeProduk As String) As Boolean
    Try
        If GetDataByKey(pKodeProduk).IsHasResult = True Then
            Return True
        Else
            Return False
        End If
    Catch ex As Exception
        ' GetDataByKey catches its own execution errors, so only exceptions it lets through, such
        ' as a failure to open the connection, are rethrown here unchanged.
        Throw
    End Try
End Function

''' <summary>
''' Central reader for every method except BeginUpdate. It reads columns by position 0 to 6 in the
''' order of the SELECT texts above, and only the reader's first result set.
''' </summary>
Public Function AssignResult(Dr As SqlClient.SqlDataReader) As Boolean
    ' Clearing first means a read that returns nothing leaves Rows empty instead of keeping stale
    ' rows from an earlier call.
    Rows.Clear()
    While Dr.Read()
        Dim Row As New Administration_ProdukRow
        ' KodeProduk is assigned without a DBNull check, while every other column maps DBNull to
        ' Nothing.
        Row.KodeProduk = Dr(0)  'KodeProduk - String
        Row.NamaProduk = IIf(Dr.IsDBNull(1), Nothing, Dr(1))  'NamaProduk - String
        Row.Flag = IIf(Dr.IsDBNull(2), Nothing, Dr(2))  'Flag - String
        Row.CB = IIf(Dr.IsDBNull(3), Nothing, Dr(3))  'CB - String
        Row.CO = IIf(Dr.IsDBNull(4), Nothing, Dr(4))  'CO - DateTime
        Row.MB = IIf(Dr.IsDBNull(5), Nothing, Dr(5))  'MB - String
        Row.MO = IIf(Dr.IsDBNull(6), Nothing, Dr(6))  'MO - DateTime

        Rows.Add(Row)
    End While

    ' True exactly when at least one row was read; callers store this in IsHasResult.
    If Rows.Count > 0 Then
        Return True
    Else
        Return False
    End If
End Function
#End Region

End Class
