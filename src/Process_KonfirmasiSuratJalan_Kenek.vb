Imports System.Data.SqlClient
Public Class Process_KonfirmasiSuratJalan_Kenek
    ''' <summary>
    ''' Used only when no SqlTrans was supplied; each method call then opens and disposes a fresh
    ''' connection built from this string.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the standalone path, so closing the reader also closes that
    ''' connection. On the SqlTrans path readers run without it, which leaves the shared connection
    ''' open for later commands in the same transaction.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Set at the end of each method that reaches its final lines. The early return in Update
    ''' leaves the previous value. So does an exception raised before a method's Try, such as a
    ''' failed Connection.Open.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Replaced rather than appended to each time AssignResult runs. BeginUpdate clears it and
    ''' leaves it empty.
    ''' </summary>
    Public Rows As New List(Of Process_KonfirmasiSuratJalan_KenekRow)
    ''' <summary>
    ''' Filled by BeginUpdate with the current values of one record. Callers edit its fields and
    ''' then call Update, which writes every field back, including the key.
    ''' </summary>
    Public UpdateRow As New Process_KonfirmasiSuratJalan_KenekRow
    ''' <summary>
    ''' Buffer read by BulkInsert. Each row's RowArray must list its values in the table's column
    ''' order. The list is cleared only after a successful copy.
    ''' </summary>
    Public InsertRow As New List(Of Process_KonfirmasiSuratJalan_KenekRow)
    ''' <summary>
    ''' Rebuilt by PrepareNewColName on every read of the DataTable property, so it never
    ''' accumulates duplicate pairs.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' Set only by the second constructor. When present, every method runs on its SqlCmd, or on its
    ''' SqlCon and SqlTrn for the bulk copy, and never disposes any of them.
    ''' </summary>
    Private SqlTransObj As SqlTrans
#Region "Primary Key Variable(s)"
    ''' <summary>
    ''' Key captured by BeginUpdate and used by Update to locate the record. Update moves it to the
    ''' record's new key after a successful run.
    ''' </summary>
    Private pkNoKonfirmasiKenek As String = Nothing
#End Region
#Region "Rowdata"
    Public ReadOnly Property Row() As Process_KonfirmasiSuratJalan_KenekRow
        Get
            ' Indexes the first element directly, so it throws ArgumentOutOfRangeException when
            ' the last read produced no rows. Check RowCount or the result's IsHasResult before
            ' using it.
            Return Rows(0)
        End Get
    End Property
#End Region
#Region "RowCount"
    Public ReadOnly Property RowCount As Integer
        Get
            Return Rows.Count
        End Get
    End Property
#End Region
#Region "DataTable"
    Public ReadOnly Property Process_KonfirmasiSuratJalan_KenekDataTable As DataTable
        Get
            ' Columns are typed and listed in the same order as the row fields added below. They
            ' carry the database names at this point and are renamed only at the end.
            Dim dt As New DataTable("Process_KonfirmasiSuratJalan_Kenek")
            dt.Columns.Add("NoKonfirmasiKenek", GetType(System.String))
            dt.Columns.Add("TglKonfirmasiKenek", GetType(System.DateTime))
            dt.Columns.Add("NoSuratJalan", GetType(System.String))
            dt.Columns.Add("QtyPaket", GetType(System.Int32))
            dt.Columns.Add("Catatan", GetType(System.String))
            dt.Columns.Add("KodeKenek", GetType(System.String))
            dt.Columns.Add("CB", GetType(System.String))
            dt.Columns.Add("CO", GetType(System.DateTime))
            dt.Columns.Add("MB", GetType(System.String))
            dt.Columns.Add("MO", GetType(System.DateTime))
            ' Each read of this property builds a new table from the current contents of Rows.
            For Each dr In Rows
                dt.Rows.Add(dr.NoKonfirmasiKenek, dr.TglKonfirmasiKenek, dr.NoSuratJalan, dr.QtyPaket, dr.Catatan, dr.KodeKenek, dr.CB, dr.CO, dr.MB, dr.MO)
            Next
            ' The name pairs are regenerated here on every call, so the renaming step always
            ' receives the full list of ten columns.
            PrepareNewColName() 'Generate SubColNameList
            ' Returns whatever Common.ReplaceColumnName produces from the raw table and the name
            ' pairs. For example, the column NoSuratJalan is paired with "No Surat Jalan".
            Return Common.ReplaceColumnName(dt, SubColNameList)
        End Get
    End Property
    ''' <summary>
    ''' Pairs each database column name with a spaced label. The first value of each pair must match
    ''' a column created in the DataTable property, so a new column needs an entry in both places.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("NoKonfirmasiKenek", "No Konfirmasi Kenek"))
        SubColNameList.Add(New SubsColName("TglKonfirmasiKenek", "Tgl Konfirmasi Kenek"))
        SubColNameList.Add(New SubsColName("NoSuratJalan", "No Surat Jalan"))
        SubColNameList.Add(New SubsColName("QtyPaket", "Qty Paket"))
        SubColNameList.Add(New SubsColName("Catatan", "Catatan"))
        SubColNameList.Add(New SubsColName("KodeKenek", "Kode Kenek"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub
#End Region
#Region "Contructor"
    ''' <summary>
    ''' Standalone mode: SqlTransObj stays Nothing, so each method opens and closes its own
    ''' connection.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub
    ''' <summary>
    ''' Transaction mode: every command goes through the shared SqlTrans, and ConnectionString stays
    ''' empty and unused. ByRef has no visible effect because the parameter is never reassigned.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub
#End Region
#Region "Standard Constants:  Select All Query, Insert, Update, Delete, Truncate"
    ''' <summary>
    ''' All select texts list the same ten columns in the same order, because AssignResult and
    ''' BeginUpdate read the fields by ordinal 0 to 9.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalan_KenekSA As String = "SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [QtyPaket], [Catatan], [KodeKenek], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan_Kenek];"
    ''' <summary>
    ''' String.Format puts the filter into {0} as raw SQL text, with no parameters, so it must be a
    ''' complete condition such as [KodeKenek] = 'K01'.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalan_KenekSAF As String = "SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [QtyPaket], [Catatan], [KodeKenek], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan_Kenek] WHERE {0};"
    ''' <summary>
    ''' {1} receives the row count and {0} the filter. With NumberOfRows 5 and Filter "QtyPaket &gt;
    ''' 0", the command becomes SELECT TOP 5 ... WHERE QtyPaket &gt; 0.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalan_KenekSAFTOPN As String = "SELECT TOP {1} [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [QtyPaket], [Catatan], [KodeKenek], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan_Kenek] WHERE {0};"
    Private FProcess_KonfirmasiSuratJalan_KenekSK As String = "SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [QtyPaket], [Catatan], [KodeKenek], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan_Kenek] WHERE [NoKonfirmasiKenek] = @pNoKonfirmasiKenek;"
    ''' <summary>
    ''' The trailing select re-reads the inserted record by its key, so the reader returns it and
    ''' Rows holds the record as the database stored it.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalan_KenekI As String = "INSERT INTO [Process_KonfirmasiSuratJalan_Kenek] ([NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [QtyPaket], [Catatan], [KodeKenek], [CB], [CO], [MB], [MO]) VALUES (@pNoKonfirmasiKenek, @pTglKonfirmasiKenek, @pNoSuratJalan, @pQtyPaket, @pCatatan, @pKodeKenek, @pCB, @pCO, @pMB, @pMO); SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [QtyPaket], [Catatan], [KodeKenek], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan_Kenek] WHERE [NoKonfirmasiKenek] = @pNoKonfirmasiKenek;"
    ''' <summary>
    ''' The select runs before the delete, so the reader returns exactly the rows that are about to
    ''' be removed.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalan_KenekD As String = "SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [QtyPaket], [Catatan], [KodeKenek], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan_Kenek] WHERE [NoKonfirmasiKenek] = @pNoKonfirmasiKenek; DELETE FROM [Process_KonfirmasiSuratJalan_Kenek] WHERE [NoKonfirmasiKenek] = @pNoKonfirmasiKenek;"
    ''' <summary>
    ''' Same select-then-delete order as the keyed delete. {0} appears twice, and both occurrences
    ''' receive the same filter text.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalan_KenekDF As String = "SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [QtyPaket], [Catatan], [KodeKenek], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan_Kenek] WHERE {0}; DELETE FROM [Process_KonfirmasiSuratJalan_Kenek] WHERE {0};"
    ''' <summary>
    ''' TRUNCATE returns no result set, so AssignResult reads nothing and leaves Rows empty.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalan_KenekT As String = "TRUNCATE TABLE [Process_KonfirmasiSuratJalan_Kenek];"
    Private FProcess_KonfirmasiSuratJalan_KenekU As String = "UPDATE [Process_KonfirmasiSuratJalan_Kenek] SET [NoKonfirmasiKenek] = @ppkNoKonfirmasiKenek, [TglKonfirmasiKenek] = @pTglKonfirmasiKenek, [NoSuratJalan] = @pNoSuratJalan, [QtyPaket] = @pQtyPaket, [Catatan] = @pCatatan, [KodeKenek] = @pKodeKenek, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [NoKonfirmasiKenek] = @pkNoKonfirmasiKenek; SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [QtyPaket], [Catatan], [KodeKenek], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan_Kenek] WHERE [NoKonfirmasiKenek] = @ppkNoKonfirmasiKenek;"
    ''' <summary>
    ''' Unlike the keyed update, the select runs before the update here. Rows therefore receives the
    ''' matching rows as they were before SET {1} was applied.
    ''' </summary>
    Private FProcess_KonfirmasiSuratJalan_KenekUF As String = "SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [QtyPaket], [Catatan], [KodeKenek], [CB], [CO], [MB], [MO] FROM [Process_KonfirmasiSuratJalan_Kenek] WHERE {0}; UPDATE [Process_KonfirmasiSuratJalan_Kenek] SET {1} WHERE {0};"
#End Region
#Region "Standard Function Select Query All Fields"
    ''' <summary>
    ''' Reads the whole table into Rows. Result is EMPTY for zero rows and SUCCESS otherwise.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim ExecResult As New ExecutionResult()
        Dim SqlCmd As SqlCommand = Nothing, Dr As SqlDataReader = Nothing
        ' Pattern shared by every command method: either build a private command and open its
        ' connection, or reconfigure the shared command from SqlTransObj. The open happens outside
        ' the Try, so a connection failure reaches the caller as an exception, not as a FAILED
        ' result.
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_KonfirmasiSuratJalan_KenekSA
            SqlCmd.Connection.Open()
        Else
            ' Only the type, timeout and text of the shared command are set. Its connection is
            ' whatever SqlTrans gave it, and it is not opened here.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KonfirmasiSuratJalan_KenekSA
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command may still hold parameters from an earlier call, so they are
                ' cleared before running a text that needs none.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            'Assign DataReader To Rows
            ExecResult.IsHasResult = AssignResult(Dr)
            ' Setting Dr to Nothing after closing it keeps the Catch block from closing it a
            ' second time if a later step throws.
            Dr.Close() : Dr = Nothing
            ' Rows.Count decides between EMPTY and SUCCESS. It agrees with IsHasResult because
            ' AssignResult has just refilled Rows.
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' Any exception raised inside the Try is reported through MessageException and
            ' RESULTTYPE.FAILED instead of being rethrown.
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        ' Only the private command and connection are disposed. The shared SqlTrans objects stay
        ' with whoever created them.
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Dispose() : SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function
#End Region
#Region "Standard Function Select Query All Fields By Primary Key"
    ''' <summary>
    ''' Parameterized lookup by NoKonfirmasiKenek. Rows ends with the matching records, normally
    ''' zero or one.
    ''' </summary>
    Public Function GetDataByKey(ByVal pNoKonfirmasiKenek As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult()
        Dim SqlCmd As SqlCommand = Nothing, Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_KonfirmasiSuratJalan_KenekSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KonfirmasiSuratJalan_KenekSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Each parameter is addressed by index right after being added, so the indexes
                ' must follow the order of the Add calls.
                SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlCmd.Parameters(0).Value = pNoKonfirmasiKenek
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Cleared first so that only this call's parameter is sent and index 0 refers to
                ' it.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoKonfirmasiKenek
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            'Assign DataReader To Rows
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Dispose() : SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function
#End Region 'GetDataByKey()
#Region "Standard Function Select Query All Fields With Filter"
    ''' <summary>
    ''' Filter goes into the WHERE clause as text. Braces inside Filter do not disturb formatting
    ''' because it is a format argument, not part of the format string. An empty filter leaves WHERE
    ''' with nothing after it; SQL Server rejects that, and the error comes back as FAILED.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult()
        Dim SqlCmd As SqlCommand = Nothing, Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalan_KenekSAF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalan_KenekSAF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            'Assign DataReader To Rows
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Dispose() : SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function
#End Region
#Region "Standard Function Select Query All Fields With Filter"
    ''' <summary>
    ''' Works like GetDataFilter but returns at most NumberOfRows rows. Which rows those are is
    ''' decided by the server unless the filter text ends with an ORDER BY clause.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim ExecResult As New ExecutionResult()
        Dim SqlCmd As SqlCommand = Nothing, Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalan_KenekSAFTOPN, Filter, NumberOfRows)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalan_KenekSAFTOPN, Filter, NumberOfRows)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            'Assign DataReader To Rows
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Dispose() : SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function
#End Region 'GetDataFilterTopN()
#Region "Standard Insert Function"
    ''' <summary>
    ''' Every argument is an Object so callers can pass Nothing for a NULL column. Nothing is mapped
    ''' to DBNull.Value, and any other value is handed to ADO.NET for conversion to the declared
    ''' SqlDbType.
    ''' </summary>
    Public Function Insert(ByVal pNoKonfirmasiKenek As Object, ByVal pTglKonfirmasiKenek As Object, ByVal pNoSuratJalan As Object, ByVal pQtyPaket As Object, ByVal pCatatan As Object, ByVal pKodeKenek As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
        Dim ExecResult As New ExecutionResult()
        Dim SqlCmd As SqlCommand = Nothing, Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_KonfirmasiSuratJalan_KenekI
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KonfirmasiSuratJalan_KenekI
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                ' Nothing becomes DBNull.Value, so the column is written as NULL; any other value
                ' is passed unchanged.
                SqlCmd.Parameters(0).Value = IIf(pNoKonfirmasiKenek Is Nothing, DBNull.Value, pNoKonfirmasiKenek)
                SqlCmd.Parameters.Add("@pTglKonfirmasiKenek", SqlDbType.DateTime)
                SqlCmd.Parameters(1).Value = IIf(pTglKonfirmasiKenek Is Nothing, DBNull.Value, pTglKonfirmasiKenek)
                SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlCmd.Parameters(2).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
                SqlCmd.Parameters.Add("@pQtyPaket", SqlDbType.Int)
                SqlCmd.Parameters(3).Value = IIf(pQtyPaket Is Nothing, DBNull.Value, pQtyPaket)
                SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlCmd.Parameters(4).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                SqlCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                SqlCmd.Parameters(5).Value = IIf(pKodeKenek Is Nothing, DBNull.Value, pKodeKenek)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlCmd.Parameters(6).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlCmd.Parameters(7).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlCmd.Parameters(8).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlCmd.Parameters(9).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                ' The reader's result set comes from the select that follows the insert, so
                ' AssignResult puts the stored record into Rows.
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pNoKonfirmasiKenek Is Nothing, DBNull.Value, pNoKonfirmasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglKonfirmasiKenek", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTglKonfirmasiKenek Is Nothing, DBNull.Value, pTglKonfirmasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pQtyPaket", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pQtyPaket Is Nothing, DBNull.Value, pQtyPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pKodeKenek Is Nothing, DBNull.Value, pKodeKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            ' SUCCESS is set whenever no exception occurred, whether or not the re-read found the
            ' row. IsHasResult shows whether Rows was filled.
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Dispose() : SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function
#End Region 'Insert()
#Region "Standard Delete Function"
    ''' <summary>
    ''' Deletes one record by key. Afterwards Rows holds the deleted record, or nothing when the key
    ''' did not exist. Result is SUCCESS in both cases.
    ''' </summary>
    Public Function DeleteByKey(ByVal pNoKonfirmasiKenek As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult()
        Dim SqlCmd As SqlCommand = Nothing, Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_KonfirmasiSuratJalan_KenekD
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KonfirmasiSuratJalan_KenekD
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlCmd.Parameters(0).Value = pNoKonfirmasiKenek
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoKonfirmasiKenek
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' IsHasResult shows whether anything was deleted, because the select returns the same
            ' rows the delete removes.
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Dispose() : SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function
#End Region
#Region "Standard DeleteFilter End Function"
   
    ''' <summary>
    ''' Removes every row matching Filter and returns those rows in Rows. For example, Filter
    ''' "[KodeKenek] = 'K01'" with three matching rows gives RowCount 3, and those rows are gone
    ''' from the table.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult()
        Dim SqlCmd As SqlCommand = Nothing, Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            ' The filter is substituted into both the select and the delete, so the two statements
            ' see the same condition.
            SqlCmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalan_KenekDF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalan_KenekDF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Dispose() : SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function
#End Region 'DeleteFilter()
#Region "Standard Truncate Function"
    ''' <summary>
    ''' Empties the table. IsHasResult comes back False here because TRUNCATE returns no rows, and
    ''' Rows is cleared as a side effect.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim ExecResult As New ExecutionResult()
        Dim SqlCmd As SqlCommand = Nothing, Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_KonfirmasiSuratJalan_KenekT
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KonfirmasiSuratJalan_KenekT
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Dispose() : SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function
#End Region 'Truncate()
#Region "Standard Begin Update Function"
    ''' <summary>
    ''' First half of the keyed update: stores the key, then loads the record into UpdateRow so the
    ''' caller can change fields before calling Update. Result is SUCCESS when the key exists and
    ''' EMPTY otherwise. In the EMPTY case the key is still stored and UpdateRow holds a freshly
    ''' created row.
    ''' </summary>
    Public Function BeginUpdate(ByVal pNoKonfirmasiKenek As String) As ExecutionResult
        pkNoKonfirmasiKenek = pNoKonfirmasiKenek
        Dim ExecResult As New ExecutionResult()
        Dim SqlCmd As SqlCommand = Nothing, Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_KonfirmasiSuratJalan_KenekSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KonfirmasiSuratJalan_KenekSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlCmd.Parameters(0).Value = pNoKonfirmasiKenek
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoKonfirmasiKenek
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is cleared but not refilled, so after BeginUpdate RowCount is 0 and the record
            ' is available only through UpdateRow.
            Rows.Clear()
            ' A new row replaces any earlier one, so values from a previous BeginUpdate are not
            ' carried into this update.
            UpdateRow = New Process_KonfirmasiSuratJalan_KenekRow
            ' HasRows is read before the loop. If several rows matched, the loop would leave
            ' UpdateRow holding the values of the last one.
            ExecResult.IsHasResult = Dr.HasRows
            While Dr.Read
                ' The key column is cast without a DBNull check, so a NULL key would throw and the
                ' method would report FAILED.
                UpdateRow.NoKonfirmasiKenek = CType(Dr(0), System.String)
                UpdateRow.TglKonfirmasiKenek = CType(IIf(Dr.IsDBNull(1), Nothing, Dr(1)), System.Nullable(Of System.DateTime))
                UpdateRow.NoSuratJalan = CType(IIf(Dr.IsDBNull(2), Nothing, Dr(2)), System.String)
                ' A NULL quantity is read as 0, so a later Update writes 0 rather than NULL unless
                ' the caller changes the field.
                If Dr.IsDBNull(3) Then
                    UpdateRow.QtyPaket = 0
                Else
                    UpdateRow.QtyPaket = CType(Dr(3), System.Int32)
                End If
                UpdateRow.Catatan = CType(IIf(Dr.IsDBNull(4), Nothing, Dr(4)), System.String)
                UpdateRow.KodeKenek = CType(IIf(Dr.IsDBNull(5), Nothing, Dr(5)), System.String)
                UpdateRow.CB = CType(IIf(Dr.IsDBNull(6), Nothing, Dr(6)), System.String)
                UpdateRow.CO = CType(IIf(Dr.IsDBNull(7), Nothing, Dr(7)), System.Nullable(Of System.DateTime))
                UpdateRow.MB = CType(IIf(Dr.IsDBNull(8), Nothing, Dr(8)), System.String)
                UpdateRow.MO = CType(IIf(Dr.IsDBNull(9), Nothing, Dr(9)), System.Nullable(Of System.DateTime))
            End While
            Dr.Close() : Dr = Nothing
            ' EMPTY means no record matched the key. Update can still be called afterwards, but
            ' its WHERE then matches no row.
            If ExecResult.IsHasResult Then
                ExecResult.Result = RESULTTYPE.SUCCESS
            Else
                ExecResult.Result = RESULTTYPE.EMPTY
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Dispose() : SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function
#End Region 'BeginUpdate()
#Region "Standard Update Function"
    ''' <summary>
    ''' Second half of the keyed update: writes every field of UpdateRow to the record identified by
    ''' the key stored in BeginUpdate, then reads the result back into Rows.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' In Visual Basic, comparing a String to Nothing with = is also true for an empty string.
        ' So both an unset key and "" return a blank ExecutionResult without touching the database
        ' or LastExecutionResult.
        If pkNoKonfirmasiKenek = Nothing Then Return New ExecutionResult()
        Dim ExecResult As New ExecutionResult()
        Dim SqlCmd As SqlCommand = Nothing, Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FProcess_KonfirmasiSuratJalan_KenekU
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_KonfirmasiSuratJalan_KenekU
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Runs a separate keyed select on its own connection before the update. It
                ' replaces Rows and LastExecutionResult, and both are overwritten again below by
                ' the update's own read-back and result.
                GetDataByKey(pkNoKonfirmasiKenek)
                ' Parameter 0 locates the record by the key stored in BeginUpdate. Parameter 1
                ' supplies the key it should have afterwards. When the caller left
                ' UpdateRow.NoKonfirmasiKenek unchanged, both carry the same value.
                SqlCmd.Parameters.Add("@pkNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlCmd.Parameters(0).Value = pkNoKonfirmasiKenek
                SqlCmd.Parameters.Add("@ppkNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlCmd.Parameters(1).Value = UpdateRow.NoKonfirmasiKenek
                SqlCmd.Parameters.Add("@pTglKonfirmasiKenek", SqlDbType.DateTime)
                SqlCmd.Parameters(2).Value = IIf(UpdateRow.TglKonfirmasiKenek Is Nothing, DBNull.Value, UpdateRow.TglKonfirmasiKenek)
                SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlCmd.Parameters(3).Value = IIf(UpdateRow.NoSuratJalan Is Nothing, DBNull.Value, UpdateRow.NoSuratJalan)
                SqlCmd.Parameters.Add("@pQtyPaket", SqlDbType.Int)
                ' A QtyPaket value is sent as is; Nothing is sent as NULL.
                SqlCmd.Parameters(4).Value = IIf(UpdateRow.QtyPaket Is Nothing, DBNull.Value, UpdateRow.QtyPaket)
                SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlCmd.Parameters(5).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                SqlCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                SqlCmd.Parameters(6).Value = IIf(UpdateRow.KodeKenek Is Nothing, DBNull.Value, UpdateRow.KodeKenek)
                SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlCmd.Parameters(7).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlCmd.Parameters(8).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlCmd.Parameters(9).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlCmd.Parameters(10).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Cleared first so indexes 0 to 10 refer to the parameters added here and not to
                ' any left on the shared command.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkNoKonfirmasiKenek
                SqlTransObj.SqlCmd.Parameters.Add("@ppkNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.NoKonfirmasiKenek
                SqlTransObj.SqlCmd.Parameters.Add("@pTglKonfirmasiKenek", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.TglKonfirmasiKenek Is Nothing, DBNull.Value, UpdateRow.TglKonfirmasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.NoSuratJalan Is Nothing, DBNull.Value, UpdateRow.NoSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pQtyPaket", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.QtyPaket Is Nothing, DBNull.Value, UpdateRow.QtyPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.KodeKenek Is Nothing, DBNull.Value, UpdateRow.KodeKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' The read-back uses the new key, so Rows holds the updated record. IsHasResult is
            ' False when no row matched the old key.
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            ' Keeps the stored key in step with a renamed record. For example, BeginUpdate("A"),
            ' then UpdateRow.NoKonfirmasiKenek = "B", then Update() changes A to B, and a second
            ' Update() targets B.
            pkNoKonfirmasiKenek = UpdateRow.NoKonfirmasiKenek
            ' SUCCESS only means no exception was raised. An update that matched nothing still
            ' reports SUCCESS, with IsHasResult False.
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Dispose() : SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function
#End Region
#Region "Standard UpdateFilter Function"
    
    ''' <summary>
    ''' SetValues is raw SQL for the SET clause, such as "[Catatan] = 'ok', [MB] = 'U1'", and Filter
    ''' is raw SQL for the WHERE clause. Rows receives the matching rows as they were before the
    ''' update.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult()
        Dim SqlCmd As SqlCommand = Nothing, Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlCommand()
            SqlCmd.Connection = New SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            ' Filter fills both {0} positions. For example, Filter "[NoSuratJalan] = 'SJ1'" with
            ' SetValues "[QtyPaket] = 0" first selects the SJ1 rows and then sets their quantity
            ' to 0.
            SqlCmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalan_KenekUF, Filter, SetValues)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_KonfirmasiSuratJalan_KenekUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            'Assign DataReader To Record
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Dispose() : SqlCmd.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function
#End Region 'UpdateFilter()
#Region "BulkInsert Function"
    ''' <summary>
    ''' Copies every row in InsertRow into the table in one SqlBulkCopy operation. It neither reads
    ''' nor changes Rows.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim ExecResult As New ExecutionResult()
        Try
            ' Columns are untyped and take each row's RowArray positionally. With no column
            ' mappings set, SqlBulkCopy matches source and destination columns by ordinal, so the
            ' order here and in RowArray must follow the table's column order.
            Dim dt As New DataTable("Process_KonfirmasiSuratJalan_Kenek")
            dt.Columns.Add("NoKonfirmasiKenek")
            dt.Columns.Add("TglKonfirmasiKenek")
            dt.Columns.Add("NoSuratJalan")
            dt.Columns.Add("QtyPaket")
            dt.Columns.Add("Catatan")
            dt.Columns.Add("KodeKenek")
            dt.Columns.Add("CB")
            dt.Columns.Add("CO")
            dt.Columns.Add("MB")
            dt.Columns.Add("MO")
            For Each dr In InsertRow
                dt.Rows.Add(dr.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                Using SqlCon As New SqlConnection(ConnectionString)
                    SqlCon.Open()
                    ' The Using blocks close the connection even when WriteToServer throws, and
                    ' the Catch below then reports the exception as FAILED.
                    Using sqlBulk As New SqlBulkCopy(SqlCon)
                        ' Same table name that every query constant in this class targets.
                        sqlBulk.DestinationTableName = "Process_KonfirmasiSuratJalan_Kenek"
                        sqlBulk.WriteToServer(dt)
                    End Using
                    dt.Dispose()
                    ExecResult.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Runs on the shared connection inside the shared transaction, so the copied rows
                ' are committed or rolled back together with the rest of the SqlTrans work.
                Using sqlBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    sqlBulk.DestinationTableName = "Process_KonfirmasiSuratJalan_Kenek"
                    sqlBulk.WriteToServer(dt)
                End Using
                dt.Dispose()
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only on success. After a failure, InsertRow keeps its rows so the same batch
            ' can be sent again.
            InsertRow.Clear()
        Catch ex As Exception
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function
#End Region
#Region "IsKeyAvailable Function"
    ''' <summary>
    ''' Returns True when a record with this key already exists, by delegating to GetDataByKey. As a
    ''' side effect, Rows and LastExecutionResult are replaced with that lookup's outcome. Query
    ''' errors are caught inside GetDataByKey, so only exceptions raised before its Try, such as a
    ''' failed connection open, reach the rethrow here.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pNoKonfirmasiKenek As String) As Boolean
        Try
            Dim ExecResult As ExecutionResult = GetDataByKey(pNoKonfirmasiKenek)
            If ExecResult.IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region 'IsKeyAvaiable()
#Region "AssignResult Function"
    ''' <summary>
    ''' Shared reader-to-Rows mapper used by each method that runs a reader, except BeginUpdate. It
    ''' reads by ordinal 0 to 9, so the column order of every select constant must match. Returns
    ''' True when at least one row was read.
    ''' </summary>
    Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        ' Clearing first makes each call replace the previous contents, so Rows never mixes the
        ' results of two commands.
        Rows.Clear()
        While Dr.Read
            Dim dro As New Process_KonfirmasiSuratJalan_KenekRow
            ' The key column is cast directly, so a NULL key would throw, and the calling method's
            ' Catch would report FAILED.
            dro.NoKonfirmasiKenek = CType(Dr(0), System.String)
            ' Nullable columns become Nothing when the database holds NULL. Date columns go into
            ' Nullable(Of DateTime) fields.
            dro.TglKonfirmasiKenek = CType(IIf(Dr.IsDBNull(1), Nothing, Dr(1)), System.Nullable(Of System.DateTime))
            dro.NoSuratJalan = CType(IIf(Dr.IsDBNull(2), Nothing, Dr(2)), System.String)
            ' Unlike the other nullable columns, a NULL quantity is mapped to 0, so NULL and zero
            ' look the same in Rows.
            If Dr.IsDBNull(3) Then
                dro.QtyPaket = 0
            Else
                dro.QtyPaket = CType(Dr(3), System.Int32)
            End If
            dro.Catatan = CType(IIf(Dr.IsDBNull(4), Nothing, Dr(4)), System.String)
            dro.KodeKenek = CType(IIf(Dr.IsDBNull(5), Nothing, Dr(5)), System.String)
            dro.CB = CType(IIf(Dr.IsDBNull(6), Nothing, Dr(6)), System.String)
            dro.CO = CType(IIf(Dr.IsDBNull(7), Nothing, Dr(7)), System.Nullable(Of System.DateTime))
            dro.MB = CType(IIf(Dr.IsDBNull(8), Nothing, Dr(8)), System.String)
            dro.MO = CType(IIf(Dr.IsDBNull(9), Nothing, Dr(9)), System.Nullable(Of System.DateTime))
            Rows.Add(dro)
        End While
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region
End Class
