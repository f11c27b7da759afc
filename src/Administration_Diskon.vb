Imports System.Data.SqlClient

Public Class Administration_Diskon
  ''' <summary>
  ''' Used only when no SqlTrans was given. Each execution method then opens its own connection from
  ''' this string and disposes it before returning.
  ''' </summary>
  Public ConnectionString As String = ""
  ''' <summary>
  ''' Passed only on the standalone path. With CloseConnection, closing the reader also closes that
  ''' call's connection. The transaction path calls ExecuteReader without it, so the shared
  ''' connection stays open for later commands.
  ''' </summary>
  Public CommandBehaviour As CommandBehavior = Data.CommandBehavior.CloseConnection
  ''' <summary>
  ''' Overwritten at the end of every execution method, including the GetDataByKey call inside
  ''' IsKeyAvailable, so it describes only the most recent call.
  ''' </summary>
  Public LastExecutionResult As ExecutionResult = New ExecutionResult
  ''' <summary>
  ''' Each execution method except BulkInsert clears this list once its reader is open, and all but
  ''' BeginUpdate refill it from the reader. It therefore holds only the latest result, and if
  ''' ExecuteReader throws first, the previous rows stay.
  ''' </summary>
  Public Rows As List(Of Administration_DiskonRow) = New List(Of Administration_DiskonRow)
  ''' <summary>
  ''' Staging row for the BeginUpdate and Update pair: BeginUpdate loads the stored values here, the
  ''' caller edits its fields, and Update sends every field back as a parameter.
  ''' </summary>
  Public UpdateRow As Administration_DiskonRow = New Administration_DiskonRow
  ''' <summary>
  ''' Queue of rows for BulkInsert, which sends them all in one bulk copy and empties the list only
  ''' after the write succeeds.
  ''' </summary>
  Public InsertRow As List(Of Administration_DiskonRow) = New List(Of Administration_DiskonRow)
  ''' <summary>
  ''' Rebuilt by PrepareNewColName every time the DataTable property is read, so its contents never
  ''' accumulate.
  ''' </summary>
  Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
  ''' <summary>
  ''' Shortcut to the first result row. Rows(0) throws ArgumentOutOfRangeException when the last
  ''' query returned nothing, so check RowCount or the EMPTY result before reading it.
  ''' </summary>
  Public ReadOnly Property Row As Administration_DiskonRow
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
  ''' Builds a new DataTable from Rows on every read, so later queries do not change a table that
  ''' was already handed out.
  ''' </summary>
  Public ReadOnly Property Administration_DiskonDataTable As DataTable
    Get
      Dim Results As DataTable = New DataTable("Administration_Diskon")
      Results.Columns.Add("Id", GetType(Int32))
      Results.Columns.Add("PersentaseDiskon", GetType(Decimal))
      Results.Columns.Add("TglMulai", GetType(DateTime))
      Results.Columns.Add("TglAkhir", GetType(DateTime))
      Results.Columns.Add("CB", GetType(String))
      Results.Columns.Add("CO", GetType(DateTime))
      Results.Columns.Add("MB", GetType(String))
      Results.Columns.Add("MO", GetType(DateTime))
      For Each R As Administration_DiskonRow In Rows
        ' NewR(7) declares indices 0 to 7: one slot for each of the eight columns, filled in the
        ' same order the columns were added above, because Rows.Add with an array matches values
        ' by position.
        Dim NewR(7) As Object
        NewR(0) = R.Id
        NewR(1) = R.PersentaseDiskon
        NewR(2) = R.TglMulai
        NewR(3) = R.TglAkhir
        NewR(4) = R.CB
        NewR(5) = R.CO
        NewR(6) = R.MB
        NewR(7) = R.MO
        Results.Rows.Add(NewR)
      Next
      ' Refills the name pairs right before passing them and the table to
      ' Common.ReplaceColumnName, so the pairs always cover all eight columns.
      PrepareNewColName()
      Return Common.ReplaceColumnName(Results, SubColNameList)
    End Get
  End Property
  ''' <summary>
  ''' Clears first so repeated reads of the DataTable property do not add duplicate pairs. Each pair
  ''' holds a column name and a spaced label, such as PersentaseDiskon with Persentase Diskon.
  ''' </summary>
  Public Sub PrepareNewColName()
    SubColNameList.Clear()
    SubColNameList.Add(New SubsColName("Id", "Id"))
    SubColNameList.Add(New SubsColName("PersentaseDiskon", "Persentase Diskon"))
    SubColNameList.Add(New SubsColName("TglMulai", "Tgl Mulai"))
    SubColNameList.Add(New SubsColName("TglAkhir", "Tgl Akhir"))
    SubColNameList.Add(New SubsColName("CB", "C B"))
    SubColNameList.Add(New SubsColName("CO", "C O"))
    SubColNameList.Add(New SubsColName("MB", "M B"))
    SubColNameList.Add(New SubsColName("MO", "M O"))
  End Sub
#Region " Generated Code " 
  ''' <summary>
  ''' Standalone mode: SqlTransObj stays Nothing, and every execution method works on a connection
  ''' of its own made from this string.
  ''' </summary>
  Public Sub New(ByVal pConnectionString As String)
    ConnectionString = pConnectionString
  End Sub
  ''' <summary>
  ''' Transaction mode: every execution method runs on SqlTransObj's shared SqlCmd, and BulkInsert
  ''' runs on its SqlCon and SqlTrn. None of them disposes these objects, so their lifetime is left
  ''' to the caller, and ConnectionString stays at its initial value.
  ''' </summary>
  Public Sub New(ByRef pSqlTransaction As SqlTrans)
    SqlTransObj = pSqlTransaction
  End Sub
  ''' <summary>
  ''' Nothing selects standalone mode; every execution method branches on this field.
  ''' </summary>
  Private SqlTransObj As SqlTrans
  ''' <summary>
  ''' Key captured by BeginUpdate and consumed by Update. Update treats 0 as unset.
  ''' </summary>
  Private pkId As Integer = 0
#End Region
#Region " Generated Executions "

  ''' <summary>
  ''' Reads every row of the table into Rows. Result is EMPTY when no row came back, SUCCESS
  ''' otherwise, and FAILED with MessageException set when the query throws.
  ''' </summary>
  Public Function GetData() As ExecutionResult
    Dim ExecResult As ExecutionResult = New ExecutionResult
    Dim scmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    If SqlTransObj Is Nothing Then
      scmd = New SqlCommand
      scmd.Connection = New SqlConnection(ConnectionString)
      scmd.CommandType = CommandType.Text
      scmd.CommandTimeout = Common.CommandTimeout
      scmd.CommandText = FAdministration_DiskonSA
      ' Open sits outside the Try, so a connection failure reaches the caller as an exception
      ' instead of a FAILED result. The same holds in every method built this way.
      scmd.Connection.Open()
    Else
      ' The shared command keeps its settings between calls, so type, timeout and text are all
      ' reset before each use.
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_DiskonSA
    End If
    Try
      If SqlTransObj Is Nothing Then
        Dr = scmd.ExecuteReader(CommandBehaviour)
      Else
        ' Clears parameters left on the shared command by a previous call; otherwise a leftover
        ' parameter such as @pId from another method would be sent with this query.
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader
      End If
      ExecResult.IsHasResult = AssignResult(Dr)
      ' On the standalone path, closing the reader also closes the connection because of
      ' CommandBehaviour. Setting Dr to Nothing makes the check after the Try close it only when
      ' an exception left it open.
      Dr.Close()
      Dr = Nothing
      ' The choice between EMPTY and SUCCESS comes from Rows.Count, which AssignResult has just
      ' refilled. An empty table gives EMPTY, not FAILED.
      If Rows.Count = 0 Then
        ExecResult.Result = RESULTTYPE.EMPTY
      Else
        ExecResult.Result = RESULTTYPE.SUCCESS
      End If
    Catch ex As Exception
      ExecResult.MessageException = ex.Message
      ExecResult.Result = RESULTTYPE.FAILED
    End Try
    If Dr IsNot Nothing Then Dr.Close()
    ' Only the connection and command created by this call are disposed; the shared transaction
    ' objects are left untouched.
    If SqlTransObj Is Nothing Then
      scmd.Connection.Dispose()
      scmd.Dispose()
    End If
    LastExecutionResult = ExecResult
    Return ExecResult
  End Function

  Public Function GetDataByKey(ByVal pId As Int32) As ExecutionResult
    Dim ExecResult As ExecutionResult = New ExecutionResult
    Dim scmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    If SqlTransObj Is Nothing Then
      scmd = New SqlCommand
      scmd.Connection = New SqlConnection(ConnectionString)
      scmd.CommandType = CommandType.Text
      scmd.CommandTimeout = Common.CommandTimeout
      scmd.CommandText = FAdministration_DiskonSK
      scmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_DiskonSK
    End If
    Try
      If SqlTransObj Is Nothing Then
        scmd.Parameters.Add("@pId", SqlDbType.Int)
        ' Parameters(0) is the @pId added just above. Setting values by index depends on the order
        ' of the Add calls.
        scmd.Parameters(0).Value = pId
        Dr = scmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(0).Value = pId
        Dr = SqlTransObj.SqlCmd.ExecuteReader
      End If
      ExecResult.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      If Rows.Count = 0 Then
        ExecResult.Result = RESULTTYPE.EMPTY
      Else
        ExecResult.Result = RESULTTYPE.SUCCESS
      End If
    Catch ex As Exception
      ExecResult.MessageException = ex.Message
      ExecResult.Result = RESULTTYPE.FAILED
    End Try
    If Dr IsNot Nothing Then Dr.Close()
    If SqlTransObj Is Nothing Then
      scmd.Connection.Dispose()
      scmd.Dispose()
    End If
    LastExecutionResult = ExecResult
    Return ExecResult
  End Function

  ''' <summary>
  ''' Filter is placed verbatim into the {0} slot after WHERE, so it must be a complete SQL
  ''' condition. For example, "[PersentaseDiskon] &gt; 10" yields SELECT ... WHERE
  ''' [PersentaseDiskon] &gt; 10;.
  ''' </summary>
  Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
    Dim ExecResult As ExecutionResult = New ExecutionResult
    Dim scmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    If SqlTransObj Is Nothing Then
      scmd = New SqlCommand
      scmd.Connection = New SqlConnection(ConnectionString)
      scmd.CommandType = CommandType.Text
      scmd.CommandTimeout = Common.CommandTimeout
      scmd.CommandText = String.Format(FAdministration_DiskonSAF, Filter)
      scmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_DiskonSAF, Filter)
    End If
    Try
      If SqlTransObj Is Nothing Then
        Dr = scmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader
      End If
      ExecResult.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      If Rows.Count = 0 Then
        ExecResult.Result = RESULTTYPE.EMPTY
      Else
        ExecResult.Result = RESULTTYPE.SUCCESS
      End If
    Catch ex As Exception
      ExecResult.MessageException = ex.Message
      ExecResult.Result = RESULTTYPE.FAILED
    End Try
    If Dr IsNot Nothing Then Dr.Close()
    If SqlTransObj Is Nothing Then
      scmd.Connection.Dispose()
      scmd.Dispose()
    End If
    LastExecutionResult = ExecResult
    Return ExecResult
  End Function

  ''' <summary>
  ''' String.Format puts NumberOfRows into {1} right after TOP and Filter into {0}. For example,
  ''' Filter "[Id] &gt; 100" with 5 gives SELECT TOP 5 ... WHERE [Id] &gt; 100;.
  ''' </summary>
  Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
    Dim ExecResult As ExecutionResult = New ExecutionResult
    Dim scmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    If SqlTransObj Is Nothing Then
      scmd = New SqlCommand
      scmd.Connection = New SqlConnection(ConnectionString)
      scmd.CommandType = CommandType.Text
      scmd.CommandTimeout = Common.CommandTimeout
      scmd.CommandText = String.Format(FAdministration_DiskonSAFTOPN, Filter, NumberOfRows)
      scmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_DiskonSAFTOPN, Filter, NumberOfRows)
    End If
    Try
      If SqlTransObj Is Nothing Then
        Dr = scmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader
      End If
      ExecResult.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      If Rows.Count = 0 Then
        ExecResult.Result = RESULTTYPE.EMPTY
      Else
        ExecResult.Result = RESULTTYPE.SUCCESS
      End If
    Catch ex As Exception
      ExecResult.MessageException = ex.Message
      ExecResult.Result = RESULTTYPE.FAILED
    End Try
    If Dr IsNot Nothing Then Dr.Close()
    If SqlTransObj Is Nothing Then
      scmd.Connection.Dispose()
      scmd.Dispose()
    End If
    LastExecutionResult = ExecResult
    Return ExecResult
  End Function

  ''' <summary>
  ''' Each argument is an Object so that Nothing can be passed for any column. Id is not a parameter
  ''' because the batch reads it back with SCOPE_IDENTITY, so after success Rows holds the inserted
  ''' row with its new Id.
  ''' </summary>
  Public Function Insert(ByVal pPersentaseDiskon As Object, ByVal pTglMulai As Object, ByVal pTglAkhir As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
    Dim ExecResult As ExecutionResult = New ExecutionResult
    Dim scmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    If SqlTransObj Is Nothing Then
      scmd = New SqlCommand
      scmd.Connection = New SqlConnection(ConnectionString)
      scmd.CommandType = CommandType.Text
      scmd.CommandTimeout = Common.CommandTimeout
      scmd.CommandText = FAdministration_DiskonI
      scmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_DiskonI
    End If
    Try
      If SqlTransObj Is Nothing Then
        scmd.Parameters.Add("@pPersentaseDiskon", SqlDbType.Decimal)
        ' IIf maps Nothing to DBNull.Value, so the column is stored as SQL NULL. For example,
        ' Insert(15, Nothing, ...) sends 15 for @pPersentaseDiskon and NULL for @pTglMulai.
        scmd.Parameters(0).Value = IIf(pPersentaseDiskon Is Nothing, DBNull.Value, pPersentaseDiskon)
        scmd.Parameters.Add("@pTglMulai", SqlDbType.DateTime)
        scmd.Parameters(1).Value = IIf(pTglMulai Is Nothing, DBNull.Value, pTglMulai)
        scmd.Parameters.Add("@pTglAkhir", SqlDbType.DateTime)
        scmd.Parameters(2).Value = IIf(pTglAkhir Is Nothing, DBNull.Value, pTglAkhir)
        scmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        scmd.Parameters(3).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
        scmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        scmd.Parameters(4).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
        scmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        scmd.Parameters(5).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
        scmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        scmd.Parameters(6).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
        Dr = scmd.ExecuteReader(CommandBehaviour)
      Else
        ' Same seven parameters in the same order as the standalone branch; indices 0 to 6 must
        ' stay aligned with the Add calls.
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pPersentaseDiskon", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pPersentaseDiskon Is Nothing, DBNull.Value, pPersentaseDiskon)
        SqlTransObj.SqlCmd.Parameters.Add("@pTglMulai", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTglMulai Is Nothing, DBNull.Value, pTglMulai)
        SqlTransObj.SqlCmd.Parameters.Add("@pTglAkhir", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pTglAkhir Is Nothing, DBNull.Value, pTglAkhir)
        SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
        SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
        SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
        SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
        Dr = SqlTransObj.SqlCmd.ExecuteReader
      End If
      ' The INSERT statement produces no result set, so the reader's rows come from the trailing
      ' SELECT filtered on SCOPE_IDENTITY().
      ExecResult.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      ' SUCCESS is set whatever number of rows came back; only an exception produces FAILED, so
      ' callers check Rows or IsHasResult for the inserted record.
      ExecResult.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
      ExecResult.MessageException = ex.Message
      ExecResult.Result = RESULTTYPE.FAILED
    End Try
    If Dr IsNot Nothing Then Dr.Close()
    If SqlTransObj Is Nothing Then
      scmd.Connection.Dispose()
      scmd.Dispose()
    End If
    LastExecutionResult = ExecResult
    Return ExecResult
  End Function

  ''' <summary>
  ''' The batch selects the row before deleting it, so Rows ends up holding the record that was
  ''' removed, and IsHasResult tells whether anything matched.
  ''' </summary>
  Public Function DeleteByKey(ByVal pId As Int32) As ExecutionResult
    Dim ExecResult As ExecutionResult = New ExecutionResult
    Dim scmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    If SqlTransObj Is Nothing Then
      scmd = New SqlCommand
      scmd.Connection = New SqlConnection(ConnectionString)
      scmd.CommandType = CommandType.Text
      scmd.CommandTimeout = Common.CommandTimeout
      scmd.CommandText = FAdministration_DiskonD
      scmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_DiskonD
    End If
    Try
      If SqlTransObj Is Nothing Then
        scmd.Parameters.Add("@pId", SqlDbType.Int)
        scmd.Parameters(0).Value = pId
        Dr = scmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(0).Value = pId
        Dr = SqlTransObj.SqlCmd.ExecuteReader
      End If
      ExecResult.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      ExecResult.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
      ExecResult.MessageException = ex.Message
      ExecResult.Result = RESULTTYPE.FAILED
    End Try
    If Dr IsNot Nothing Then Dr.Close()
    If SqlTransObj Is Nothing Then
      scmd.Connection.Dispose()
      scmd.Dispose()
    End If
    LastExecutionResult = ExecResult
    Return ExecResult
  End Function

  ''' <summary>
  ''' The same Filter text fills both {0} slots. The SELECT therefore returns the rows matching the
  ''' condition just before the DELETE removes them, leaving the caller a copy in Rows.
  ''' </summary>
  Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
    Dim ExecResult As ExecutionResult = New ExecutionResult
    Dim scmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    If SqlTransObj Is Nothing Then
      scmd = New SqlCommand
      scmd.Connection = New SqlConnection(ConnectionString)
      scmd.CommandType = CommandType.Text
      scmd.CommandTimeout = Common.CommandTimeout
      scmd.CommandText = String.Format(FAdministration_DiskonDF, Filter)
      scmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_DiskonDF, Filter)
    End If
    Try
      If SqlTransObj Is Nothing Then
        Dr = scmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader
      End If
      ExecResult.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      ExecResult.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
      ExecResult.MessageException = ex.Message
      ExecResult.Result = RESULTTYPE.FAILED
    End Try
    If Dr IsNot Nothing Then Dr.Close()
    If SqlTransObj Is Nothing Then
      scmd.Connection.Dispose()
      scmd.Dispose()
    End If
    LastExecutionResult = ExecResult
    Return ExecResult
  End Function

  ''' <summary>
  ''' TRUNCATE TABLE returns no rows, so AssignResult leaves Rows empty and IsHasResult False even
  ''' when SUCCESS is reported.
  ''' </summary>
  Public Function Truncate() As ExecutionResult
    Dim ExecResult As ExecutionResult = New ExecutionResult
    Dim scmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    If SqlTransObj Is Nothing Then
      scmd = New SqlCommand
      scmd.Connection = New SqlConnection(ConnectionString)
      scmd.CommandType = CommandType.Text
      scmd.CommandTimeout = Common.CommandTimeout
      scmd.CommandText = FAdministration_DiskonT
      scmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_DiskonT
    End If
    Try
      If SqlTransObj Is Nothing Then
        Dr = scmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader
      End If
      ExecResult.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      ExecResult.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
      ExecResult.MessageException = ex.Message
      ExecResult.Result = RESULTTYPE.FAILED
    End Try
    If Dr IsNot Nothing Then Dr.Close()
    If SqlTransObj Is Nothing Then
      scmd.Connection.Dispose()
      scmd.Dispose()
    End If
    LastExecutionResult = ExecResult
    Return ExecResult
  End Function

  ''' <summary>
  ''' Stores pId in pkId before querying, so a later Update targets this key even when no row was
  ''' found and Result is EMPTY. Example: BeginUpdate(7) copies row 7 into UpdateRow, the caller
  ''' changes UpdateRow.PersentaseDiskon, and Update then writes all fields of UpdateRow where [Id]
  ''' = 7.
  ''' </summary>
  Public Function BeginUpdate(ByVal pId As Int32) As ExecutionResult
    pkId = pId
    Dim ExecResult As ExecutionResult = New ExecutionResult
    Dim scmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    If SqlTransObj Is Nothing Then
      scmd = New SqlCommand
      scmd.Connection = New SqlConnection(ConnectionString)
      scmd.CommandType = CommandType.Text
      scmd.CommandTimeout = Common.CommandTimeout
      scmd.CommandText = FAdministration_DiskonSK
      scmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_DiskonSK
    End If
    Try
      If SqlTransObj Is Nothing Then
        scmd.Parameters.Add("@pId", SqlDbType.Int)
        scmd.Parameters(0).Value = pId
        Dr = scmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(0).Value = pId
        Dr = SqlTransObj.SqlCmd.ExecuteReader
      End If
      ' Unlike GetDataByKey, this only clears Rows; the fetched values go to UpdateRow instead.
      Rows.Clear()
      ' A new UpdateRow on each call keeps values from an earlier key from surviving. When several
      ' rows are read, each overwrites the last, so the final one remains.
      UpdateRow = New Administration_DiskonRow
      Do While Dr.Read
        ExecResult.IsHasResult = True
        If Dr.IsDBNull(0) Then
          UpdateRow.Id = Nothing
        Else
          UpdateRow.Id = Dr(0)
        End If
        ' Uses If instead of IIf because IIf evaluates both of its arguments. CDbl(Dr(1)) would
        ' then run, and throw, on DBNull even when the Nothing branch is chosen.
        If Dr.IsDBNull(1) Then
          UpdateRow.PersentaseDiskon = Nothing
        Else
          UpdateRow.PersentaseDiskon = CDbl(Dr(1))
        End If
        ' IIf is harmless for these columns because no conversion is applied. Dr(n) simply yields
        ' DBNull.Value when the column is null, and that branch is discarded.
        UpdateRow.TglMulai = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
        UpdateRow.TglAkhir = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
        UpdateRow.CB = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
        UpdateRow.CO = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
        UpdateRow.MB = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
        UpdateRow.MO = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
      Loop
      Dr.Close()
      Dr = Nothing
      ' IsHasResult is set only inside the loop, so EMPTY here means no row has this key.
      If ExecResult.IsHasResult Then
        ExecResult.Result = RESULTTYPE.SUCCESS
      Else
        ExecResult.Result = RESULTTYPE.EMPTY
      End If
    Catch ex As Exception
      ExecResult.MessageException = ex.Message
      ExecResult.Result = RESULTTYPE.FAILED
    End Try
    If Dr IsNot Nothing Then Dr.Close()
    If SqlTransObj Is Nothing Then
      scmd.Connection.Dispose()
      scmd.Dispose()
    End If
    LastExecutionResult = ExecResult
    Return ExecResult
  End Function

  ''' <summary>
  ''' Sends UpdateRow's fields to the row whose Id is pkId. The SELECT that follows in the same
  ''' batch reloads that row, so Rows holds the values as stored after the update.
  ''' </summary>
  Public Function Update() As ExecutionResult
    ' Visual Basic compares an Integer with Nothing as a comparison with 0. This returns a default
    ' ExecutionResult without touching the database when BeginUpdate was never called or was given
    ' 0.
    If pkId = Nothing Then
      Return New ExecutionResult
    End If
    Dim ExecResult As ExecutionResult = New ExecutionResult
    Dim scmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    If SqlTransObj Is Nothing Then
      scmd = New SqlCommand
      scmd.Connection = New SqlConnection(ConnectionString)
      scmd.CommandType = CommandType.Text
      scmd.CommandTimeout = Common.CommandTimeout
      scmd.CommandText = FAdministration_DiskonU
      scmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_DiskonU
    End If
    Try
      If SqlTransObj Is Nothing Then
        GetDataByKey(pkId)
        scmd.Parameters.Add("@pkId", SqlDbType.Int)
        scmd.Parameters(0).Value = pkId
        scmd.Parameters.Add("@ppkId", SqlDbType.Int)
        scmd.Parameters(1).Value = UpdateRow.Id
        scmd.Parameters.Add("@pPersentaseDiskon", SqlDbType.Decimal)
        ' Same mapping of Nothing to DBNull as Insert, so setting a field of UpdateRow to Nothing
        ' writes NULL to that column.
        scmd.Parameters(2).Value = IIf(UpdateRow.PersentaseDiskon Is Nothing, DBNull.Value, UpdateRow.PersentaseDiskon)
        scmd.Parameters.Add("@pTglMulai", SqlDbType.DateTime)
        scmd.Parameters(3).Value = IIf(UpdateRow.TglMulai Is Nothing, DBNull.Value, UpdateRow.TglMulai)
        scmd.Parameters.Add("@pTglAkhir", SqlDbType.DateTime)
        scmd.Parameters(4).Value = IIf(UpdateRow.TglAkhir Is Nothing, DBNull.Value, UpdateRow.TglAkhir)
        scmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        scmd.Parameters(5).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
        scmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        scmd.Parameters(6).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
        scmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        scmd.Parameters(7).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
        scmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        scmd.Parameters(8).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
        Dr = scmd.ExecuteReader(CommandBehaviour)
      Else
        ' Parameter order mirrors the standalone branch; indices 0 to 8 depend on it.
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pkId", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(0).Value = pkId
        SqlTransObj.SqlCmd.Parameters.Add("@ppkId", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.Id
        SqlTransObj.SqlCmd.Parameters.Add("@pPersentaseDiskon", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.PersentaseDiskon Is Nothing, DBNull.Value, UpdateRow.PersentaseDiskon)
        SqlTransObj.SqlCmd.Parameters.Add("@pTglMulai", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.TglMulai Is Nothing, DBNull.Value, UpdateRow.TglMulai)
        SqlTransObj.SqlCmd.Parameters.Add("@pTglAkhir", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.TglAkhir Is Nothing, DBNull.Value, UpdateRow.TglAkhir)
        SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
        SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
        SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
        SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
        Dr = SqlTransObj.SqlCmd.ExecuteReader
      End If
      ' The UPDATE returns no rows, so Rows comes from the trailing SELECT. A pkId with no stored
      ' row leaves Rows empty while Result is still SUCCESS.
      ExecResult.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      ExecResult.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
      ExecResult.MessageException = ex.Message
      ExecResult.Result = RESULTTYPE.FAILED
    End Try
    If Dr IsNot Nothing Then Dr.Close()
    If SqlTransObj Is Nothing Then
      scmd.Connection.Dispose()
      scmd.Dispose()
    End If
    LastExecutionResult = ExecResult
    Return ExecResult
  End Function

  ''' <summary>
  ''' Filter fills {0} and SetValues fills {1}, both as raw SQL text. For example, "[Id] = 3" with
  ''' "[MB] = 'x'" selects row 3 and then runs UPDATE ... SET [MB] = 'x' WHERE [Id] = 3. Because the
  ''' SELECT runs first, Rows holds the values from before the change.
  ''' </summary>
  Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
    Dim ExecResult As ExecutionResult = New ExecutionResult
    Dim scmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    If SqlTransObj Is Nothing Then
      scmd = New SqlCommand
      scmd.Connection = New SqlConnection(ConnectionString)
      scmd.CommandType = CommandType.Text
      scmd.CommandTimeout = Common.CommandTimeout
      scmd.CommandText = String.Format(FAdministration_DiskonUF, Filter, SetValues)
      scmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_DiskonUF, Filter, SetValues)
    End If
    Try
      If SqlTransObj Is Nothing Then
        Dr = scmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader
      End If
      ExecResult.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      ExecResult.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
      ExecResult.MessageException = ex.Message
      ExecResult.Result = RESULTTYPE.FAILED
    End Try
    If Dr IsNot Nothing Then Dr.Close()
    If SqlTransObj Is Nothing Then
      scmd.Connection.Dispose()
      scmd.Dispose()
    End If
    LastExecutionResult = ExecResult
    Return ExecResult
  End Function

  ''' <summary>
  ''' Writes every row queued in InsertRow with SqlBulkCopy instead of one INSERT per row. It
  ''' neither reads nor changes Rows.
  ''' </summary>
  Public Function BulkInsert() As ExecutionResult
    Dim ExecResult As ExecutionResult = New ExecutionResult
    Try
      ' Columns added with a name only default to the String type, and the conversion to the
      ' destination column types happens during the bulk copy.
      Dim dt As New DataTable("Administration_Diskon")
      dt.Columns.Add("Id")
      dt.Columns.Add("PersentaseDiskon")
      dt.Columns.Add("TglMulai")
      dt.Columns.Add("TglAkhir")
      dt.Columns.Add("CB")
      dt.Columns.Add("CO")
      dt.Columns.Add("MB")
      dt.Columns.Add("MO")
      For Each Row As Administration_DiskonRow In InsertRow
        ' Rows.Add with an array fills columns by position, so each RowArray must list its values
        ' in the order Id, PersentaseDiskon, TglMulai, TglAkhir, CB, CO, MB, MO.
        dt.Rows.Add(Row.RowArray)
      Next
      If SqlTransObj Is Nothing Then
        Using scn As New SqlConnection(ConnectionString)
          scn.Open()
          Using sbc As New SqlBulkCopy(scn)
            ' No ColumnMappings are set, so SqlBulkCopy matches these eight columns to the
            ' destination table by ordinal position.
            sbc.DestinationTableName = "Administration_Diskon"
            sbc.WriteToServer(dt)
          End Using
          dt.Dispose()
          ExecResult.Result = RESULTTYPE.SUCCESS
        End Using
      Else
        ' Passing the shared connection and transaction makes the copy part of the caller's
        ' transaction. The Using block disposes only the SqlBulkCopy.
        Using sbc As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
          sbc.DestinationTableName = "Administration_Diskon"
          sbc.WriteToServer(dt)
        End Using
        dt.Dispose()
        ExecResult.Result = RESULTTYPE.SUCCESS
      End If
      ' Cleared only after a successful write. When WriteToServer throws, the queue is kept, so a
      ' retry sends the same rows again.
      InsertRow.Clear()
    Catch ex As Exception
      ExecResult.MessageException = ex.Message
      ExecResult.Result = RESULTTYPE.FAILED
    End Try
    LastExecutionResult = ExecResult
    Return ExecResult
  End Function
  ''' <summary>
  ''' True when GetDataByKey reports at least one row with this Id. It also replaces Rows and
  ''' LastExecutionResult. The Catch only rethrows, so exceptions escaping GetDataByKey, such as a
  ''' failed connection Open, reach the caller unchanged.
  ''' </summary>
  Public Function IsKeyAvailable(ByVal pId As Int32) As Boolean
    Try
      Dim ER As ExecutionResult
      ER = GetDataByKey(pId)
      If ER.IsHasResult Then
        Return True
      Else
        Return False
      End If
    Catch ex As Exception
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Reads columns by ordinal 0 to 7, so every SELECT constant must list Id, PersentaseDiskon,
  ''' TglMulai, TglAkhir, CB, CO, MB and MO in that order. Null handling matches BeginUpdate's loop.
  ''' Returns True only when at least one row was read.
  ''' </summary>
  Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
    Dim MyRow As Administration_DiskonRow
    ' Clearing first means a reader with no rows, such as the one from Truncate, leaves Rows empty
    ' instead of keeping stale results.
    Rows.Clear()
    Do While Dr.Read
      MyRow = New Administration_DiskonRow
      If Dr.IsDBNull(0) Then
        MyRow.Id = Nothing
      Else
        MyRow.Id = Dr(0)
      End If
      If Dr.IsDBNull(1) Then
        MyRow.PersentaseDiskon = Nothing
      Else
        MyRow.PersentaseDiskon = CDbl(Dr(1))
      End If
      MyRow.TglMulai = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
      MyRow.TglAkhir = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
      MyRow.CB = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
      MyRow.CO = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
      MyRow.MB = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
      MyRow.MO = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
      Rows.Add(MyRow)
    Loop
    If Rows.Count > 0 Then
      Return True
    Else
      Return False
    End If
  End Function

#End Region

#Region "Generated Constants"

    ''' <summary>
    ''' Every SELECT here lists the eight columns in one fixed order, which AssignResult and
    ''' BeginUpdate read by ordinal.
    ''' </summary>
    Private FAdministration_DiskonSA As String = "SELECT [Id], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_Diskon];"
    Private FAdministration_DiskonSAF As String = "SELECT [Id], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_Diskon] WHERE {0};"
    Private FAdministration_DiskonSAFTOPN As String = "SELECT TOP {1} [Id], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_Diskon] WHERE {0};"
    Private FAdministration_DiskonSK As String = "SELECT [Id], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_Diskon] WHERE [Id] = @pId;"
    ''' <summary>
    ''' SCOPE_IDENTITY() returns the identity value created in this batch, so the SELECT returns the
    ''' row just inserted.
    ''' </summary>
    Private FAdministration_DiskonI As String = "INSERT INTO [Administration_Diskon] ([PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO]) VALUES (@pPersentaseDiskon, @pTglMulai, @pTglAkhir, @pCB, @pCO, @pMB, @pMO); SELECT [Id], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_Diskon] WHERE [Id] = SCOPE_IDENTITY();"
    ''' <summary>
    ''' The SELECT runs before the DELETE so that the row can still be returned after it is removed.
    ''' </summary>
    Private FAdministration_DiskonD As String = "SELECT [Id], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_Diskon] WHERE [Id] = @pId; DELETE FROM [Administration_Diskon] WHERE [Id] = @pId;"
    Private FAdministration_DiskonDF As String = "SELECT [Id], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_Diskon] WHERE {0}; DELETE FROM [Administration_Diskon] WHERE {0};"
    Private FAdministration_DiskonT As String = "TRUNCATE TABLE [Administration_Diskon];"
    Private FAdministration_DiskonU As String = "UPDATE [Administration_Diskon] SET [PersentaseDiskon] = @pPersentaseDiskon, [TglMulai] = @pTglMulai, [TglAkhir] = @pTglAkhir, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [Id] = @pkId; SELECT [Id], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_Diskon] WHERE [Id] = @pkId;"
    ''' <summary>
    ''' {0} appears twice, so the SELECT and the UPDATE use the same condition, and {1} is the whole
    ''' SET list.
    ''' </summary>
    Private FAdministration_DiskonUF As String = "SELECT [Id], [PersentaseDiskon], [TglMulai], [TglAkhir], [CB], [CO], [MB], [MO] FROM [Administration_Diskon] WHERE {0}; UPDATE [Administration_Diskon] SET {1} WHERE {0};"

#End Region
End Class
