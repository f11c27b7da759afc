Imports System.Data.SqlClient

''' <summary>
''' Reads, inserts, updates and deletes rows of the Administration_RuteLayanan table. It keeps the
''' rows from the last read in Rows and each call's outcome in LastExecutionResult. The constructor
''' chooses one of two modes for every data method: with a connection string each call opens and
''' closes its own connection, and with a SqlTrans each call reuses that object's shared command.
''' Updates take two steps: BeginUpdate loads a row into UpdateRow and remembers its key, the caller
''' edits UpdateRow, then Update or UpdateNoSelect writes it back. Bulk inserts queue rows through
''' AddToInsertRow and send them with BulkInsert.
''' </summary>
Public Class Administration_RuteLayanan
  ''' <summary>
  ''' Used only when no SqlTrans was given; each call builds a new SqlConnection from this string
  ''' and discards it afterwards.
  ''' </summary>
  Public ConnectionString As String = ""
  ''' <summary>
  ''' Passed to ExecuteReader only on the own-connection path. With the default CloseConnection,
  ''' closing the reader also closes the connection, and GetData relies on that after a successful
  ''' read because it closes the connection explicitly only in its Catch.
  ''' </summary>
  Public CommandBehaviour As CommandBehavior = System.Data.CommandBehavior.CloseConnection
  ''' <summary>
  ''' Replaced by the result of each read, insert, delete, truncate, update and bulk call, so
  ''' callers can inspect the outcome later. Update and UpdateNoSelect leave it unchanged when they
  ''' return early for a missing key, and AddToInsertRow never sets it.
  ''' </summary>
  Public LastExecutionResult As New ExecutionResult
  ''' <summary>
  ''' Filled only by AssignResult, which clears it first, so each read, insert, delete, truncate or
  ''' update replaces the previous contents instead of appending to them. BeginUpdate also empties
  ''' it.
  ''' </summary>
  Public Rows As New List(Of Administration_RuteLayananRow)
  ''' <summary>
  ''' The row being edited. BeginUpdate replaces it with a fresh instance filled from the database,
  ''' the caller changes its fields, and Update or UpdateNoSelect send all of its fields as the new
  ''' column values.
  ''' </summary>
  Public UpdateRow As New Administration_RuteLayananRow  
  ''' <summary>
  ''' Queue of rows built by AddToInsertRow and written in one batch by BulkInsert, which empties it
  ''' only after a successful copy.
  ''' </summary>
  Public InsertRow As New List(Of Administration_RuteLayananRow)
  ''' <summary>
  ''' Parameters queued through AddParam for GetDataByQuery and GetDataByParam. Those two methods
  ''' replace it with an empty list after a successful read; after a failure the queued entries
  ''' remain for the next call.
  ''' </summary>
  Public SqlCmdParamList As New List(Of SqlCmdParam)
  ''' <summary>
  ''' Pairs of raw column name and display heading, rebuilt by PrepareNewColName each time the
  ''' DataTable property is read.
  ''' </summary>
  Private SubColNameList As New List(Of SubsColName)
  ''' <summary>
  ''' Set only by the transaction constructor. When present, the data methods use its SqlCmd and
  ''' BulkInsert uses its SqlCon and SqlTrn instead of opening a connection.
  ''' </summary>
  Private SqlTransObj As SqlTrans
  ''' <summary>
  ''' The key remembered by BeginUpdate and bound as the WHERE value of the update statements. After
  ''' a successful update it moves to UpdateRow.KodeRute, so a second Update targets the row under
  ''' its new key.
  ''' </summary>
  Private pkKodeRute As String = Nothing
  
  ''' <summary>
  ''' Full-table read used by GetData. The column order here fixes the reader ordinals 0 to 15 that
  ''' AssignResult and BeginUpdate read, so the SELECT strings in this class have to keep the same
  ''' list and order.
  ''' </summary>
  Private FAdministration_RuteLayananSA As String = "SELECT [KodeRute], [KodeTipeBus], [Origin], [Destination], [HargaRekomendasi], [PotonganHarga], [Catatan], [Catatan2], [LamaPerjalanan], [UangMakan], [UangBekal], [CB], [CO], [MB], [MO], [ShortTrip] FROM [Administration_RuteLayanan];"
  Private FAdministration_RuteLayananSAP As String = "SELECT [KodeRute], [KodeTipeBus], [Origin], [Destination], [HargaRekomendasi], [PotonganHarga], [Catatan], [Catatan2], [LamaPerjalanan], [UangMakan], [UangBekal], [CB], [CO], [MB], [MO], [ShortTrip] FROM [Administration_RuteLayanan] WHERE {0};"
  ''' <summary>
  ''' {0} receives the caller's filter text verbatim through String.Format, so it must be a complete
  ''' SQL predicate. An empty filter leaves "WHERE ;", the statement fails, and the calling method
  ''' reports FAILED.
  ''' </summary>
  Private FAdministration_RuteLayananSAF As String = "SELECT [KodeRute], [KodeTipeBus], [Origin], [Destination], [HargaRekomendasi], [PotonganHarga], [Catatan], [Catatan2], [LamaPerjalanan], [UangMakan], [UangBekal], [CB], [CO], [MB], [MO], [ShortTrip] FROM [Administration_RuteLayanan] WHERE {0};"
  ''' <summary>
  ''' {1} receives the row count and {0} the predicate. For example, a filter of "[Origin] = 'P'"
  ''' with 5 rows produces "SELECT TOP 5 ... WHERE [Origin] = 'P';".
  ''' </summary>
  Private FAdministration_RuteLayananSAFTOPN As String = "SELECT TOP {1} [KodeRute], [KodeTipeBus], [Origin], [Destination], [HargaRekomendasi], [PotonganHarga], [Catatan], [Catatan2], [LamaPerjalanan], [UangMakan], [UangBekal], [CB], [CO], [MB], [MO], [ShortTrip] FROM [Administration_RuteLayanan] WHERE {0};"
  Private FAdministration_RuteLayananSK As String = "SELECT [KodeRute], [KodeTipeBus], [Origin], [Destination], [HargaRekomendasi], [PotonganHarga], [Catatan], [Catatan2], [LamaPerjalanan], [UangMakan], [UangBekal], [CB], [CO], [MB], [MO], [ShortTrip] FROM [Administration_RuteLayanan] WHERE [KodeRute] = @pKodeRute;"
  ''' <summary>
  ''' Inserts and then selects the new row by its key in the same batch, so the reader handed to
  ''' AssignResult yields the row as the database stored it.
  ''' </summary>
  Private FAdministration_RuteLayananI As String = "INSERT INTO [Administration_RuteLayanan] ([KodeRute], [KodeTipeBus], [Origin], [Destination], [HargaRekomendasi], [PotonganHarga], [Catatan], [Catatan2], [LamaPerjalanan], [UangMakan], [UangBekal], [CB], [CO], [MB], [MO], [ShortTrip]) VALUES (@pKodeRute, @pKodeTipeBus, @pOrigin, @pDestination, @pHargaRekomendasi, @pPotonganHarga, @pCatatan, @pCatatan2, @pLamaPerjalanan, @pUangMakan, @pUangBekal, @pCB, @pCO, @pMB, @pMO, @pShortTrip); SELECT [KodeRute], [KodeTipeBus], [Origin], [Destination], [HargaRekomendasi], [PotonganHarga], [Catatan], [Catatan2], [LamaPerjalanan], [UangMakan], [UangBekal], [CB], [CO], [MB], [MO], [ShortTrip] FROM [Administration_RuteLayanan] WHERE [KodeRute] = @pKodeRute;"
  ''' <summary>
  ''' Same insert without the trailing SELECT. The reader gets no rows, so AssignResult leaves Rows
  ''' empty.
  ''' </summary>
  Private FAdministration_RuteLayananI_NS As String = "INSERT INTO [Administration_RuteLayanan] ([KodeRute], [KodeTipeBus], [Origin], [Destination], [HargaRekomendasi], [PotonganHarga], [Catatan], [Catatan2], [LamaPerjalanan], [UangMakan], [UangBekal], [CB], [CO], [MB], [MO], [ShortTrip]) VALUES (@pKodeRute, @pKodeTipeBus, @pOrigin, @pDestination, @pHargaRekomendasi, @pPotonganHarga, @pCatatan, @pCatatan2, @pLamaPerjalanan, @pUangMakan, @pUangBekal, @pCB, @pCO, @pMB, @pMO, @pShortTrip);"
  ''' <summary>
  ''' Selects the matching row before deleting it, in one batch. The reader exposes the first result
  ''' set, so Rows ends up holding the row as it was just before the delete.
  ''' </summary>
  Private FAdministration_RuteLayananD As String = "SELECT [KodeRute], [KodeTipeBus], [Origin], [Destination], [HargaRekomendasi], [PotonganHarga], [Catatan], [Catatan2], [LamaPerjalanan], [UangMakan], [UangBekal], [CB], [CO], [MB], [MO], [ShortTrip] FROM [Administration_RuteLayanan] WHERE [KodeRute] = @pKodeRute; DELETE FROM [Administration_RuteLayanan] WHERE [KodeRute] = @pKodeRute;"
  ''' <summary>
  ''' The same predicate text fills both {0} places, so the SELECT returns the rows that the
  ''' following DELETE removes.
  ''' </summary>
  Private FAdministration_RuteLayananDF As String = "SELECT [KodeRute], [KodeTipeBus], [Origin], [Destination], [HargaRekomendasi], [PotonganHarga], [Catatan], [Catatan2], [LamaPerjalanan], [UangMakan], [UangBekal], [CB], [CO], [MB], [MO], [ShortTrip] FROM [Administration_RuteLayanan] WHERE {0}; DELETE FROM [Administration_RuteLayanan] WHERE {0};"
  ''' <summary>
  ''' TRUNCATE removes all rows at once and returns no result set. SQL Server refuses it on a table
  ''' referenced by a foreign key, and that error comes back as FAILED.
  ''' </summary>
  Private FAdministration_RuteLayananT As String = "TRUNCATE TABLE [Administration_RuteLayanan];"
  Private FAdministration_RuteLayananU As String = "UPDATE [Administration_RuteLayanan] SET [KodeRute] = @ppkKodeRute, [KodeTipeBus] = @pKodeTipeBus, [Origin] = @pOrigin, [Destination] = @pDestination, [HargaRekomendasi] = @pHargaRekomendasi, [PotonganHarga] = @pPotonganHarga, [Catatan] = @pCatatan, [Catatan2] = @pCatatan2, [LamaPerjalanan] = @pLamaPerjalanan, [UangMakan] = @pUangMakan, [UangBekal] = @pUangBekal, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [ShortTrip] = @pShortTrip WHERE [KodeRute] = @pkKodeRute; SELECT [KodeRute], [KodeTipeBus], [Origin], [Destination], [HargaRekomendasi], [PotonganHarga], [Catatan], [Catatan2], [LamaPerjalanan], [UangMakan], [UangBekal], [CB], [CO], [MB], [MO], [ShortTrip] FROM [Administration_RuteLayanan] WHERE [KodeRute] = @ppkKodeRute;"
  ''' <summary>
  ''' Same update without the trailing SELECT; used by UpdateNoSelect.
  ''' </summary>
  Private FAdministration_RuteLayananU_NS As String = "UPDATE [Administration_RuteLayanan] SET [KodeRute] = @ppkKodeRute, [KodeTipeBus] = @pKodeTipeBus, [Origin] = @pOrigin, [Destination] = @pDestination, [HargaRekomendasi] = @pHargaRekomendasi, [PotonganHarga] = @pPotonganHarga, [Catatan] = @pCatatan, [Catatan2] = @pCatatan2, [LamaPerjalanan] = @pLamaPerjalanan, [UangMakan] = @pUangMakan, [UangBekal] = @pUangBekal, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [ShortTrip] = @pShortTrip WHERE [KodeRute] = @pkKodeRute;"
  ''' <summary>
  ''' {0} is the predicate used by both the SELECT and the UPDATE, and {1} is the SET list. Because
  ''' the SELECT runs first, Rows receives the matching rows with their values from before the
  ''' change, e.g. filter "[Origin] = 'P'" with set list "[Catatan] = 'Q'".
  ''' </summary>
  Private FAdministration_RuteLayananUF As String = "SELECT [KodeRute], [KodeTipeBus], [Origin], [Destination], [HargaRekomendasi], [PotonganHarga], [Catatan], [Catatan2], [LamaPerjalanan], [UangMakan], [UangBekal], [CB], [CO], [MB], [MO], [ShortTrip] FROM [Administration_RuteLayanan] WHERE {0}; UPDATE [Administration_RuteLayanan] SET {1} WHERE {0};"

  ''' <summary>
  ''' Shortcut to the first row of the last read. When Rows is empty, List indexing throws
  ''' ArgumentOutOfRangeException, so check RowCount or the result before using it.
  ''' </summary>
  Public ReadOnly Property Row As Administration_RuteLayananRow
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
  ''' Builds a new typed DataTable from Rows on every read. It then hands the table and the
  ''' display-name pairs to Common.ReplaceColumnName and returns whatever that gives back. The
  ''' column order and types here mirror the SELECT list.
  ''' </summary>
  Public ReadOnly Property Administration_RuteLayananDataTable As DataTable
    Get
      Dim Dt As DataTable = New DataTable("Administration_RuteLayanan")
      Dt.Columns.Add("KodeRute", GetType(String))
      Dt.Columns.Add("KodeTipeBus", GetType(String))
      Dt.Columns.Add("Origin", GetType(String))
      Dt.Columns.Add("Destination", GetType(String))
      Dt.Columns.Add("HargaRekomendasi", GetType(Decimal))
      Dt.Columns.Add("PotonganHarga", GetType(Decimal))
      Dt.Columns.Add("Catatan", GetType(String))
      Dt.Columns.Add("Catatan2", GetType(String))
      Dt.Columns.Add("LamaPerjalanan", GetType(DateTime))
      Dt.Columns.Add("UangMakan", GetType(Decimal))
      Dt.Columns.Add("UangBekal", GetType(Decimal))
      Dt.Columns.Add("CB", GetType(String))
      Dt.Columns.Add("CO", GetType(DateTime))
      Dt.Columns.Add("MB", GetType(String))
      Dt.Columns.Add("MO", GetType(DateTime))
      Dt.Columns.Add("ShortTrip", GetType(String))

      ' Values are added by position, so this array must keep the same order as the columns added
      ' above.
      For Each R As Administration_RuteLayananRow In Rows
        Dim NewRow As Object() = {
          R.KodeRute,
          R.KodeTipeBus,
          R.Origin,
          R.Destination,
          R.HargaRekomendasi,
          R.PotonganHarga,
          R.Catatan,
          R.Catatan2,
          R.LamaPerjalanan,
          R.UangMakan,
          R.UangBekal,
          R.CB,
          R.CO,
          R.MB,
          R.MO,
          R.ShortTrip
        }
        Dt.Rows.Add(NewRow)
      Next
      
      ' Refilling the name pairs before each use means repeated reads of this property never
      ' accumulate duplicate pairs.
      PrepareNewColName()
      Return Common.ReplaceColumnName(Dt, SubColNameList)
    End Get
  End Property

  Public Sub AddParam(Name As String, DbType As SqlDbType, Value As Object)
    SqlCmdParamList.Add(New SqlCmdParam(Name, DbType, Value))
  End Sub
  
  ''' <summary>
  ''' Clearing first keeps the list at exactly sixteen pairs however often this is called. Each pair
  ''' maps a column name to a heading with spaces, e.g. "KodeTipeBus" to "Kode Tipe Bus".
  ''' </summary>
  Public Sub PrepareNewColName()
    SubColNameList.Clear()          
    SubColNameList.Add(New SubsColName("KodeRute", "Kode Rute"))
    SubColNameList.Add(New SubsColName("KodeTipeBus", "Kode Tipe Bus"))
    SubColNameList.Add(New SubsColName("Origin", "Origin"))
    SubColNameList.Add(New SubsColName("Destination", "Destination"))
    SubColNameList.Add(New SubsColName("HargaRekomendasi", "Harga Rekomendasi"))
    SubColNameList.Add(New SubsColName("PotonganHarga", "Potongan Harga"))
    SubColNameList.Add(New SubsColName("Catatan", "Catatan"))
    SubColNameList.Add(New SubsColName("Catatan2", "Catatan2"))
    SubColNameList.Add(New SubsColName("LamaPerjalanan", "Lama Perjalanan"))
    SubColNameList.Add(New SubsColName("UangMakan", "Uang Makan"))
    SubColNameList.Add(New SubsColName("UangBekal", "Uang Bekal"))
    SubColNameList.Add(New SubsColName("CB", "C B"))
    SubColNameList.Add(New SubsColName("CO", "C O"))
    SubColNameList.Add(New SubsColName("MB", "M B"))
    SubColNameList.Add(New SubsColName("MO", "M O"))
    SubColNameList.Add(New SubsColName("ShortTrip", "Short Trip"))
  End Sub
  
  ''' <summary>
  ''' Own-connection mode: each call opens, uses and closes a connection built from this string.
  ''' </summary>
  Public Sub New(pConnectionString As String)
    ConnectionString = pConnectionString
  End Sub

  ''' <summary>
  ''' Transaction mode: all calls share the SqlCmd of the passed object, so its command text and
  ''' parameters are overwritten on every call. In this mode the class never closes or disposes that
  ''' command or its connection.
  ''' </summary>
  Public Sub New(ByRef pSqlTransaction As SqlTrans)
    SqlTransObj = pSqlTransaction
  End Sub

  ''' <summary>
  ''' Reads every row of the table into Rows. The result is EMPTY when the table has no rows,
  ''' SUCCESS otherwise, and FAILED with the exception message when the read throws.
  ''' </summary>
  Public Function GetData() As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FAdministration_RuteLayananSA
      ' Opening happens before the Try, here and in the methods below, so a failure to connect
      ' reaches the caller as an exception instead of a FAILED result.
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayananSA
    End If

    Try

      If SqlTransObj is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        ' The shared command may still hold parameters from an earlier call on the same SqlTrans;
        ' clearing them avoids sending stale or duplicate parameters.
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      Result.IsHasResult = AssignResult(Dr)
      ' With the default CommandBehaviour this Close also closes the connection, so the success
      ' path needs no explicit connection Close.
      Dr.Close()
      Dr = Nothing
      If Rows.Count = 0 Then
        Result.Result = RESULTTYPE.EMPTY
      Else
        Result.Result = RESULTTYPE.SUCCESS
      End If
    Catch Ex As Exception
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
      If Dr IsNot Nothing Then Dr.Close()
      ' Only the own-connection path closes here, because a shared transaction connection has to
      ' stay open for later calls.
      If SqlTransObj Is Nothing Then Cmd.Connection.Close()
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Runs caller-supplied SQL with the parameters queued through AddParam. The query has to return
  ''' the sixteen columns in the same order as the class's SELECT strings, because AssignResult
  ''' reads them by ordinal position.
  ''' </summary>
  Public Function GetDataByQuery(ByVal Query As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing
    
    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = Query
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = Query
    End If

    Try
    
      If SqlTransObj is Nothing Then
        ' Each queued parameter is added and then given its value through the last index, so the
        ' value lands on the parameter just added.
        For Each Row As SqlCmdParam In SqlCmdParamList
          Cmd.Parameters.Add(Row.Name, Row.DbType)
          Cmd.Parameters(Cmd.Parameters.Count - 1).Value = Row.Value
        Next
      End If
      
      If SqlTransObj is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        For Each Row As SqlCmdParam In SqlCmdParamList
          SqlTransObj.SqlCmd.Parameters.Add(Row.Name, Row.DbType)
          SqlTransObj.SqlCmd.Parameters(SqlTransObj.SqlCmd.Parameters.Count - 1).Value = Row.Value
        Next
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing

      ' A new list replaces the old one only after a successful read, so queued parameters serve
      ' one query; after an exception they stay queued.
      SqlCmdParamList = New List(Of SqlCmdParam)

      If Rows.Count = 0 Then
        Result.Result = RESULTTYPE.EMPTY
      Else
        Result.Result = RESULTTYPE.SUCCESS
      End If
    Catch Ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Binds the key as a VarChar parameter and reads matching rows into Rows; EMPTY means no row has
  ''' this key. IsKeyAvailable also uses it, and so do Update and UpdateNoSelect outside a
  ''' transaction.
  ''' </summary>
  Public Function GetDataByKey( pKodeRute As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FAdministration_RuteLayananSK
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayananSK
    End If

    Try
    
      If SqlTransObj is Nothing Then
        Cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
        Cmd.Parameters(0).Value = pKodeRute
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRute
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing

      If Rows.Count = 0 Then
        Result.Result = RESULTTYPE.EMPTY
      Else
        Result.Result = RESULTTYPE.SUCCESS
      End If
    Catch Ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  Public Function GetDataByParam(Filter As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing
    
    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = String.Format(FAdministration_RuteLayananSAF, Filter)
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText  = String.Format(FAdministration_RuteLayananSAF, Filter)
    End If

    Try
    
      If SqlTransObj is Nothing Then
        For Each Row As SqlCmdParam In SqlCmdParamList
          Cmd.Parameters.Add(Row.Name, Row.DbType)
          Cmd.Parameters(Cmd.Parameters.Count - 1).Value = Row.Value
        Next
      End If
      
      If SqlTransObj is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        For Each Row As SqlCmdParam In SqlCmdParamList
          SqlTransObj.SqlCmd.Parameters.Add(Row.Name, Row.DbType)
          SqlTransObj.SqlCmd.Parameters(SqlTransObj.SqlCmd.Parameters.Count - 1).Value = Row.Value
        Next
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing

      SqlCmdParamList = New List(Of SqlCmdParam)

      If Rows.Count = 0 Then
        Result.Result = RESULTTYPE.EMPTY
      Else
        Result.Result = RESULTTYPE.SUCCESS
      End If
    Catch Ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function
  
  ''' <summary>
  ''' Splices the filter into the WHERE clause without binding any parameters. Anything queued with
  ''' AddParam stays queued, and in transaction mode the shared command's parameters are cleared.
  ''' </summary>
  Public Function GetDataFilter(Filter As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = String.Format(FAdministration_RuteLayananSAF, Filter)
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_RuteLayananSAF, Filter)
    End If

    Try

      If SqlTransObj is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing


      If Rows.Count = 0 Then
        Result.Result = RESULTTYPE.EMPTY
      Else
        Result.Result = RESULTTYPE.SUCCESS
      End If
    Catch Ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Returns at most NumberOfRows matching rows. Unless the filter text ends with an ORDER BY, SQL
  ''' Server chooses which matching rows are returned.
  ''' </summary>
  Public Function GetDataFilterTopN(Filter As String, NumberOfRows as Integer) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = String.Format(FAdministration_RuteLayananSAFTOPN, Filter, NumberOfRows)
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_RuteLayananSAFTOPN, Filter, NumberOfRows)
    End If

    Try

      If SqlTransObj is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing


      If Rows.Count = 0 Then
        Result.Result = RESULTTYPE.EMPTY
      Else
        Result.Result = RESULTTYPE.SUCCESS
      End If
    Catch Ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Inserts one row from sixteen loosely typed values, sending a Nothing argument as DBNull so the
  ''' column is stored as NULL. On success Rows holds the inserted row read back by its key, and
  ''' IsHasResult is True when that read found it. The result is SUCCESS whenever no exception
  ''' occurred; a database error such as a duplicate key comes back as FAILED with its message.
  ''' </summary>
  Public Function Insert(ByVal pKodeRute As Object, pKodeTipeBus As Object, pOrigin As Object, pDestination As Object, pHargaRekomendasi As Object, pPotonganHarga As Object, pCatatan As Object, pCatatan2 As Object, pLamaPerjalanan As Object, pUangMakan As Object, pUangBekal As Object, pCB As Object, pCO As Object, pMB As Object, pMO As Object, pShortTrip As Object) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing
    
    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FAdministration_RuteLayananI
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayananI
    End If

    Try

      If SqlTransObj is Nothing Then
        ' Parameter indexes 0 to 15 follow the order of the Add calls, so inserting or moving a
        ' parameter means renumbering every index after it.
        Cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
        ' IIf evaluates both branches and returns Object; that is enough here because both
        ' branches are plain values.
        Cmd.Parameters(0).Value = IIf(pKodeRute is Nothing, DBNull.Value, pKodeRute)

        Cmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
        Cmd.Parameters(1).Value = IIf(pKodeTipeBus is Nothing, DBNull.Value, pKodeTipeBus)

        Cmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
        Cmd.Parameters(2).Value = IIf(pOrigin is Nothing, DBNull.Value, pOrigin)

        Cmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
        Cmd.Parameters(3).Value = IIf(pDestination is Nothing, DBNull.Value, pDestination)

        Cmd.Parameters.Add("@pHargaRekomendasi", SqlDbType.Decimal)
        Cmd.Parameters(4).Value = IIf(pHargaRekomendasi is Nothing, DBNull.Value, pHargaRekomendasi)

        Cmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
        Cmd.Parameters(5).Value = IIf(pPotonganHarga is Nothing, DBNull.Value, pPotonganHarga)

        Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
        Cmd.Parameters(6).Value = IIf(pCatatan is Nothing, DBNull.Value, pCatatan)

        Cmd.Parameters.Add("@pCatatan2", SqlDbType.VarChar)
        Cmd.Parameters(7).Value = IIf(pCatatan2 is Nothing, DBNull.Value, pCatatan2)

        Cmd.Parameters.Add("@pLamaPerjalanan", SqlDbType.DateTime)
        Cmd.Parameters(8).Value = IIf(pLamaPerjalanan is Nothing, DBNull.Value, pLamaPerjalanan)

        Cmd.Parameters.Add("@pUangMakan", SqlDbType.Decimal)
        Cmd.Parameters(9).Value = IIf(pUangMakan is Nothing, DBNull.Value, pUangMakan)

        Cmd.Parameters.Add("@pUangBekal", SqlDbType.Decimal)
        Cmd.Parameters(10).Value = IIf(pUangBekal is Nothing, DBNull.Value, pUangBekal)

        Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        Cmd.Parameters(11).Value = IIf(pCB is Nothing, DBNull.Value, pCB)

        Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        Cmd.Parameters(12).Value = IIf(pCO is Nothing, DBNull.Value, pCO)

        Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        Cmd.Parameters(13).Value = IIf(pMB is Nothing, DBNull.Value, pMB)

        Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        Cmd.Parameters(14).Value = IIf(pMO is Nothing, DBNull.Value, pMO)

        Cmd.Parameters.Add("@pShortTrip", SqlDbType.VarChar)
        Cmd.Parameters(15).Value = IIf(pShortTrip is Nothing, DBNull.Value, pShortTrip)

        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeRute is Nothing, DBNull.Value, pKodeRute)

        SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeTipeBus is Nothing, DBNull.Value, pKodeTipeBus)

        SqlTransObj.SqlCmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pOrigin is Nothing, DBNull.Value, pOrigin)

        SqlTransObj.SqlCmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pDestination is Nothing, DBNull.Value, pDestination)

        SqlTransObj.SqlCmd.Parameters.Add("@pHargaRekomendasi", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pHargaRekomendasi is Nothing, DBNull.Value, pHargaRekomendasi)

        SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pPotonganHarga is Nothing, DBNull.Value, pPotonganHarga)

        SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCatatan is Nothing, DBNull.Value, pCatatan)

        SqlTransObj.SqlCmd.Parameters.Add("@pCatatan2", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pCatatan2 is Nothing, DBNull.Value, pCatatan2)

        SqlTransObj.SqlCmd.Parameters.Add("@pLamaPerjalanan", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pLamaPerjalanan is Nothing, DBNull.Value, pLamaPerjalanan)

        SqlTransObj.SqlCmd.Parameters.Add("@pUangMakan", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pUangMakan is Nothing, DBNull.Value, pUangMakan)

        SqlTransObj.SqlCmd.Parameters.Add("@pUangBekal", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pUangBekal is Nothing, DBNull.Value, pUangBekal)

        SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pCB is Nothing, DBNull.Value, pCB)

        SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pCO is Nothing, DBNull.Value, pCO)

        SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pMB is Nothing, DBNull.Value, pMB)

        SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pMO is Nothing, DBNull.Value, pMO)

        SqlTransObj.SqlCmd.Parameters.Add("@pShortTrip", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pShortTrip is Nothing, DBNull.Value, pShortTrip)

        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      ' IsHasResult reflects the read-back SELECT, not the insert itself.
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      Result.Result = RESULTTYPE.SUCCESS
    Catch Ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Same insert without reading the row back. AssignResult clears Rows and IsHasResult is False
  ''' even when the insert succeeded, so check Result instead.
  ''' </summary>
  Public Function InsertNoSelect(ByVal pKodeRute As Object, pKodeTipeBus As Object, pOrigin As Object, pDestination As Object, pHargaRekomendasi As Object, pPotonganHarga As Object, pCatatan As Object, pCatatan2 As Object, pLamaPerjalanan As Object, pUangMakan As Object, pUangBekal As Object, pCB As Object, pCO As Object, pMB As Object, pMO As Object, pShortTrip As Object) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing
    
    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FAdministration_RuteLayananI_NS
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayananI_NS
    End If

    Try

      If SqlTransObj is Nothing Then
        Cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
        Cmd.Parameters(0).Value = IIf(pKodeRute is Nothing, DBNull.Value, pKodeRute)

        Cmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
        Cmd.Parameters(1).Value = IIf(pKodeTipeBus is Nothing, DBNull.Value, pKodeTipeBus)

        Cmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
        Cmd.Parameters(2).Value = IIf(pOrigin is Nothing, DBNull.Value, pOrigin)

        Cmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
        Cmd.Parameters(3).Value = IIf(pDestination is Nothing, DBNull.Value, pDestination)

        Cmd.Parameters.Add("@pHargaRekomendasi", SqlDbType.Decimal)
        Cmd.Parameters(4).Value = IIf(pHargaRekomendasi is Nothing, DBNull.Value, pHargaRekomendasi)

        Cmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
        Cmd.Parameters(5).Value = IIf(pPotonganHarga is Nothing, DBNull.Value, pPotonganHarga)

        Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
        Cmd.Parameters(6).Value = IIf(pCatatan is Nothing, DBNull.Value, pCatatan)

        Cmd.Parameters.Add("@pCatatan2", SqlDbType.VarChar)
        Cmd.Parameters(7).Value = IIf(pCatatan2 is Nothing, DBNull.Value, pCatatan2)

        Cmd.Parameters.Add("@pLamaPerjalanan", SqlDbType.DateTime)
        Cmd.Parameters(8).Value = IIf(pLamaPerjalanan is Nothing, DBNull.Value, pLamaPerjalanan)

        Cmd.Parameters.Add("@pUangMakan", SqlDbType.Decimal)
        Cmd.Parameters(9).Value = IIf(pUangMakan is Nothing, DBNull.Value, pUangMakan)

        Cmd.Parameters.Add("@pUangBekal", SqlDbType.Decimal)
        Cmd.Parameters(10).Value = IIf(pUangBekal is Nothing, DBNull.Value, pUangBekal)

        Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        Cmd.Parameters(11).Value = IIf(pCB is Nothing, DBNull.Value, pCB)

        Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        Cmd.Parameters(12).Value = IIf(pCO is Nothing, DBNull.Value, pCO)

        Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        Cmd.Parameters(13).Value = IIf(pMB is Nothing, DBNull.Value, pMB)

        Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        Cmd.Parameters(14).Value = IIf(pMO is Nothing, DBNull.Value, pMO)

        Cmd.Parameters.Add("@pShortTrip", SqlDbType.VarChar)
        Cmd.Parameters(15).Value = IIf(pShortTrip is Nothing, DBNull.Value, pShortTrip)

        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeRute is Nothing, DBNull.Value, pKodeRute)

        SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeTipeBus is Nothing, DBNull.Value, pKodeTipeBus)

        SqlTransObj.SqlCmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pOrigin is Nothing, DBNull.Value, pOrigin)

        SqlTransObj.SqlCmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pDestination is Nothing, DBNull.Value, pDestination)

        SqlTransObj.SqlCmd.Parameters.Add("@pHargaRekomendasi", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pHargaRekomendasi is Nothing, DBNull.Value, pHargaRekomendasi)

        SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pPotonganHarga is Nothing, DBNull.Value, pPotonganHarga)

        SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCatatan is Nothing, DBNull.Value, pCatatan)

        SqlTransObj.SqlCmd.Parameters.Add("@pCatatan2", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pCatatan2 is Nothing, DBNull.Value, pCatatan2)

        SqlTransObj.SqlCmd.Parameters.Add("@pLamaPerjalanan", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pLamaPerjalanan is Nothing, DBNull.Value, pLamaPerjalanan)

        SqlTransObj.SqlCmd.Parameters.Add("@pUangMakan", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pUangMakan is Nothing, DBNull.Value, pUangMakan)

        SqlTransObj.SqlCmd.Parameters.Add("@pUangBekal", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pUangBekal is Nothing, DBNull.Value, pUangBekal)

        SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pCB is Nothing, DBNull.Value, pCB)

        SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pCO is Nothing, DBNull.Value, pCO)

        SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pMB is Nothing, DBNull.Value, pMB)

        SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pMO is Nothing, DBNull.Value, pMO)

        SqlTransObj.SqlCmd.Parameters.Add("@pShortTrip", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pShortTrip is Nothing, DBNull.Value, pShortTrip)

        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      Result.Result = RESULTTYPE.SUCCESS
    Catch Ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Deletes the row with this key and returns it in Rows as it was before deletion. The result is
  ''' SUCCESS even when no row matched, so IsHasResult tells whether anything was deleted.
  ''' </summary>
  Public Function DeleteByKey(pKodeRute As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FAdministration_RuteLayananD
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayananD
    End If

    Try

      If SqlTransObj is Nothing Then
        Cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
        Cmd.Parameters(0).Value = pKodeRute
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRute
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      ' The reader exposes only the SELECT's rows; closing it below processes the rest of the
      ' batch, which holds the DELETE.
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      Result.Result = RESULTTYPE.SUCCESS
    Catch Ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function
  
  ''' <summary>
  ''' Deletes every row matching the predicate and returns those rows in Rows. An always-true filter
  ''' such as "1 = 1" removes the whole table.
  ''' </summary>
  Public Function DeleteFilter(Filter As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = String.Format(FAdministration_RuteLayananDF, Filter)
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_RuteLayananDF, Filter)
    End If

    Try

      If SqlTransObj is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      Result.Result = RESULTTYPE.SUCCESS
    Catch Ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function
	
  ''' <summary>
  ''' Empties the table. Rows is cleared as well because the reader returns nothing, and IsHasResult
  ''' is False.
  ''' </summary>
  Public Function Truncate() As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FAdministration_RuteLayananT
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayananT
    End If

    Try

      If SqlTransObj is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      Result.Result = RESULTTYPE.SUCCESS
    Catch Ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Stores the key first, so it is remembered even when the read finds nothing or fails. It then
  ''' loads the row into UpdateRow rather than Rows, which is emptied. The result starts as EMPTY
  ''' and turns SUCCESS once a row is read; IsHasResult is not set here.
  ''' </summary>
  Public Function BeginUpdate(pKodeRute As String) As ExecutionResult
    pkKodeRute = pKodeRute

    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FAdministration_RuteLayananSK
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayananSK
    End If

    Try

      If SqlTransObj is Nothing Then
        Cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
        Cmd.Parameters(0).Value = pKodeRute
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRute
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      Rows.Clear()
      UpdateRow = New Administration_RuteLayananRow
      Result.Result = RESULTTYPE.EMPTY
      ' Each row read overwrites UpdateRow, so if several rows matched, only the last would
      ' remain.
      While Dr.Read
        ' KodeRute, KodeTipeBus, Origin, Destination, CB and CO are copied without a DBNull check,
        ' so the code expects those columns to be filled; the nullable columns go through
        ' IsDBNull.
        UpdateRow.KodeRute = Dr(0)
        UpdateRow.KodeTipeBus = Dr(1)
        UpdateRow.Origin = Dr(2)
        UpdateRow.Destination = Dr(3)
        If Dr.IsDBNull(4) then 
          UpdateRow.HargaRekomendasi = Nothing
        Else
          ' CDbl turns the database decimal into a Double before it is stored in the property.
          UpdateRow.HargaRekomendasi = CDbl(Dr(4))
        End If
        
        If Dr.IsDBNull(5) then 
          UpdateRow.PotonganHarga = Nothing
        Else
          UpdateRow.PotonganHarga = CDbl(Dr(5))
        End If
        ' IIf maps DBNull to Nothing. Both branches are evaluated, but reading Dr(6) on a NULL
        ' column returns DBNull instead of throwing, so evaluating both is harmless.
        UpdateRow.Catatan = IIf( Dr.IsDBNull(6), Nothing, Dr(6))
        UpdateRow.Catatan2 = IIf( Dr.IsDBNull(7), Nothing, Dr(7))
        UpdateRow.LamaPerjalanan = IIf( Dr.IsDBNull(8), Nothing, Dr(8))
        
        If Dr.IsDBNull(9) then 
          UpdateRow.UangMakan = Nothing
        Else
          UpdateRow.UangMakan = CDbl(Dr(9))
        End If
        
        If Dr.IsDBNull(10) then 
          UpdateRow.UangBekal = Nothing
        Else
          UpdateRow.UangBekal = CDbl(Dr(10))
        End If
        UpdateRow.CB = Dr(11)
        UpdateRow.CO = Dr(12)
        UpdateRow.MB = IIf( Dr.IsDBNull(13), Nothing, Dr(13))
        UpdateRow.MO = IIf( Dr.IsDBNull(14), Nothing, Dr(14))
        UpdateRow.ShortTrip = IIf( Dr.IsDBNull(15), Nothing, Dr(15))
        Result.Result = RESULTTYPE.SUCCESS
      End While

      Dr.Close()
      Dr = Nothing
    Catch Ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Writes UpdateRow back to the row found by the key stored in BeginUpdate, then reads it back by
  ''' its possibly new key into Rows. Without a stored key it immediately returns a fresh
  ''' ExecutionResult, runs no SQL and leaves LastExecutionResult unchanged. Required call order:
  ''' BeginUpdate, edit UpdateRow, then Update.
  ''' </summary>
  Public Function Update() As ExecutionResult
    If pkKodeRute = Nothing Then
      Return New ExecutionResult
    End If

    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FAdministration_RuteLayananU
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayananU
    End If

    Try

      If SqlTransObj is Nothing Then
        ' Refreshes Rows and LastExecutionResult with the row as currently stored, using its own
        ' connection. UpdateRow is not touched, and AssignResult replaces Rows again after the
        ' update. This happens only in own-connection mode.
        GetDataByKey(pkKodeRute)

        ' Index 0 is the stored key for the WHERE clause and index 1 is the new key value; the
        ' remaining indexes follow the column order.
        Cmd.Parameters.Add("@pkKodeRute", SqlDbType.VarChar)
        Cmd.Parameters(0).Value = pkKodeRute
        
        Cmd.Parameters.Add("@ppkKodeRute", SqlDbType.VarChar)
        Cmd.Parameters(1).Value = UpdateRow.KodeRute

        Cmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
        Cmd.Parameters(2).Value = UpdateRow.KodeTipeBus

        Cmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
        Cmd.Parameters(3).Value = UpdateRow.Origin

        Cmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
        Cmd.Parameters(4).Value = UpdateRow.Destination

        Cmd.Parameters.Add("@pHargaRekomendasi", SqlDbType.Decimal)
        ' Only the nullable fields are mapped from Nothing to DBNull; KodeRute, KodeTipeBus,
        ' Origin, Destination, CB and CO are sent as they are.
        Cmd.Parameters(5).Value = IIf(UpdateRow.HargaRekomendasi Is Nothing, DBNull.Value,UpdateRow.HargaRekomendasi)

        Cmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
        Cmd.Parameters(6).Value = IIf(UpdateRow.PotonganHarga Is Nothing, DBNull.Value,UpdateRow.PotonganHarga)

        Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
        Cmd.Parameters(7).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value,UpdateRow.Catatan)

        Cmd.Parameters.Add("@pCatatan2", SqlDbType.VarChar)
        Cmd.Parameters(8).Value = IIf(UpdateRow.Catatan2 Is Nothing, DBNull.Value,UpdateRow.Catatan2)

        Cmd.Parameters.Add("@pLamaPerjalanan", SqlDbType.DateTime)
        Cmd.Parameters(9).Value = IIf(UpdateRow.LamaPerjalanan Is Nothing, DBNull.Value,UpdateRow.LamaPerjalanan)

        Cmd.Parameters.Add("@pUangMakan", SqlDbType.Decimal)
        Cmd.Parameters(10).Value = IIf(UpdateRow.UangMakan Is Nothing, DBNull.Value,UpdateRow.UangMakan)

        Cmd.Parameters.Add("@pUangBekal", SqlDbType.Decimal)
        Cmd.Parameters(11).Value = IIf(UpdateRow.UangBekal Is Nothing, DBNull.Value,UpdateRow.UangBekal)

        Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        Cmd.Parameters(12).Value = UpdateRow.CB

        Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        Cmd.Parameters(13).Value = UpdateRow.CO

        Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        Cmd.Parameters(14).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value,UpdateRow.MB)

        Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        Cmd.Parameters(15).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value,UpdateRow.MO)

        Cmd.Parameters.Add("@pShortTrip", SqlDbType.VarChar)
        Cmd.Parameters(16).Value = IIf(UpdateRow.ShortTrip Is Nothing, DBNull.Value,UpdateRow.ShortTrip)


        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pkKodeRute", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeRute
        SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeRute", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeRute

        SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.KodeTipeBus

        SqlTransObj.SqlCmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.Origin

        SqlTransObj.SqlCmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.Destination

        SqlTransObj.SqlCmd.Parameters.Add("@pHargaRekomendasi", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.HargaRekomendasi Is Nothing, DBNull.Value,UpdateRow.HargaRekomendasi)

        SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.PotonganHarga Is Nothing, DBNull.Value,UpdateRow.PotonganHarga)

        SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value,UpdateRow.Catatan)

        SqlTransObj.SqlCmd.Parameters.Add("@pCatatan2", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.Catatan2 Is Nothing, DBNull.Value,UpdateRow.Catatan2)

        SqlTransObj.SqlCmd.Parameters.Add("@pLamaPerjalanan", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.LamaPerjalanan Is Nothing, DBNull.Value,UpdateRow.LamaPerjalanan)

        SqlTransObj.SqlCmd.Parameters.Add("@pUangMakan", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.UangMakan Is Nothing, DBNull.Value,UpdateRow.UangMakan)

        SqlTransObj.SqlCmd.Parameters.Add("@pUangBekal", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.UangBekal Is Nothing, DBNull.Value,UpdateRow.UangBekal)

        SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(12).Value = UpdateRow.CB

        SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(13).Value = UpdateRow.CO

        SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value,UpdateRow.MB)

        SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(15).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value,UpdateRow.MO)

        SqlTransObj.SqlCmd.Parameters.Add("@pShortTrip", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.ShortTrip Is Nothing, DBNull.Value,UpdateRow.ShortTrip)

        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      ' Rows now holds the row read back by its new key. IsHasResult is False when no row carries
      ' that key after the statement, for example when the stored key matched nothing and the key
      ' was unchanged, yet Result still says SUCCESS.
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      ' Moving the stored key to the new value keeps later Update calls pointed at the same row
      ' after a key change. For example, BeginUpdate("A"), then UpdateRow.KodeRute = "B", then
      ' Update leaves the stored key as "B".
      pkKodeRute = UpdateRow.KodeRute
      Result.Result = RESULTTYPE.SUCCESS
    Catch Ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Same write as Update without reading the row back, so on success Rows ends up empty and
  ''' IsHasResult is False. The stored key still moves to UpdateRow.KodeRute afterwards.
  ''' </summary>
  Public Function UpdateNoSelect() As ExecutionResult
    If pkKodeRute = Nothing Then
      Return New ExecutionResult
    End If

    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FAdministration_RuteLayananU_NS
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayananU_NS
    End If

    Try

      If SqlTransObj is Nothing Then
        GetDataByKey(pkKodeRute)

        Cmd.Parameters.Add("@pkKodeRute", SqlDbType.VarChar)
        Cmd.Parameters(0).Value = pkKodeRute
        
        Cmd.Parameters.Add("@ppkKodeRute", SqlDbType.VarChar)
        Cmd.Parameters(1).Value = UpdateRow.KodeRute

        Cmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
        Cmd.Parameters(2).Value = UpdateRow.KodeTipeBus

        Cmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
        Cmd.Parameters(3).Value = UpdateRow.Origin

        Cmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
        Cmd.Parameters(4).Value = UpdateRow.Destination

        Cmd.Parameters.Add("@pHargaRekomendasi", SqlDbType.Decimal)
        Cmd.Parameters(5).Value = IIf(UpdateRow.HargaRekomendasi Is Nothing, DBNull.Value,UpdateRow.HargaRekomendasi)

        Cmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
        Cmd.Parameters(6).Value = IIf(UpdateRow.PotonganHarga Is Nothing, DBNull.Value,UpdateRow.PotonganHarga)

        Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
        Cmd.Parameters(7).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value,UpdateRow.Catatan)

        Cmd.Parameters.Add("@pCatatan2", SqlDbType.VarChar)
        Cmd.Parameters(8).Value = IIf(UpdateRow.Catatan2 Is Nothing, DBNull.Value,UpdateRow.Catatan2)

        Cmd.Parameters.Add("@pLamaPerjalanan", SqlDbType.DateTime)
        Cmd.Parameters(9).Value = IIf(UpdateRow.LamaPerjalanan Is Nothing, DBNull.Value,UpdateRow.LamaPerjalanan)

        Cmd.Parameters.Add("@pUangMakan", SqlDbType.Decimal)
        Cmd.Parameters(10).Value = IIf(UpdateRow.UangMakan Is Nothing, DBNull.Value,UpdateRow.UangMakan)

        Cmd.Parameters.Add("@pUangBekal", SqlDbType.Decimal)
        Cmd.Parameters(11).Value = IIf(UpdateRow.UangBekal Is Nothing, DBNull.Value,UpdateRow.UangBekal)

        Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        Cmd.Parameters(12).Value = UpdateRow.CB

        Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        Cmd.Parameters(13).Value = UpdateRow.CO

        Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        Cmd.Parameters(14).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value,UpdateRow.MB)

        Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        Cmd.Parameters(15).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value,UpdateRow.MO)

        Cmd.Parameters.Add("@pShortTrip", SqlDbType.VarChar)
        Cmd.Parameters(16).Value = IIf(UpdateRow.ShortTrip Is Nothing, DBNull.Value,UpdateRow.ShortTrip)


        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pkKodeRute", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeRute
        SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeRute", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeRute

        SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.KodeTipeBus

        SqlTransObj.SqlCmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.Origin

        SqlTransObj.SqlCmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.Destination

        SqlTransObj.SqlCmd.Parameters.Add("@pHargaRekomendasi", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.HargaRekomendasi Is Nothing, DBNull.Value,UpdateRow.HargaRekomendasi)

        SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.PotonganHarga Is Nothing, DBNull.Value,UpdateRow.PotonganHarga)

        SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value,UpdateRow.Catatan)

        SqlTransObj.SqlCmd.Parameters.Add("@pCatatan2", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.Catatan2 Is Nothing, DBNull.Value,UpdateRow.Catatan2)

        SqlTransObj.SqlCmd.Parameters.Add("@pLamaPerjalanan", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.LamaPerjalanan Is Nothing, DBNull.Value,UpdateRow.LamaPerjalanan)

        SqlTransObj.SqlCmd.Parameters.Add("@pUangMakan", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.UangMakan Is Nothing, DBNull.Value,UpdateRow.UangMakan)

        SqlTransObj.SqlCmd.Parameters.Add("@pUangBekal", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.UangBekal Is Nothing, DBNull.Value,UpdateRow.UangBekal)

        SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(12).Value = UpdateRow.CB

        SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(13).Value = UpdateRow.CO

        SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value,UpdateRow.MB)

        SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(15).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value,UpdateRow.MO)

        SqlTransObj.SqlCmd.Parameters.Add("@pShortTrip", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.ShortTrip Is Nothing, DBNull.Value,UpdateRow.ShortTrip)

        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      pkKodeRute = UpdateRow.KodeRute
      Result.Result = RESULTTYPE.SUCCESS
    Catch Ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Splices both the predicate and the SET list into the text, with nothing bound. The same
  ''' predicate selects and then updates, so Rows holds the old values of the affected rows, and the
  ''' result is SUCCESS even when nothing matched.
  ''' </summary>
  Public Function UpdateFilter(Filter As String, SetValues As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlClient.SqlCommand = Nothing
    Dim Dr As SqlClient.SqlDataReader = Nothing

    If SqlTransObj is Nothing Then
      Cmd = New SqlClient.SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = String.Format(FAdministration_RuteLayananUF, Filter, SetValues)
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText  = String.Format(FAdministration_RuteLayananUF, Filter, SetValues)
    End If
    
    Try

      If SqlTransObj is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If

      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      Result.Result = RESULTTYPE.SUCCESS
    Catch Ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = Ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Converts a sixteen-element array, in column order, into a row and appends it to InsertRow; a
  ''' vbNullChar element marks NULL for the nullable fields. Any exception makes it return Nothing
  ''' without adding anything, including the length check and failed conversions such as CDec on
  ''' text.
  ''' </summary>
  Public Function AddToInsertRow(Items() As Object) As Administration_RuteLayananRow
    Try
      If Items.Length <> 16 Then
        Throw New Exception("Length not matched")
      End If

      Dim newRow As New Administration_RuteLayananRow
      newRow.KodeRute = Items(0)
      newRow.KodeTipeBus = Items(1)
      newRow.Origin = Items(2)
      newRow.Destination = Items(3)
      
      ' String.Equals(Object) is true only for a string with the same content, so a numeric
      ' Items(4) such as 1500 skips this branch and CDec gives 1500D.
      If vbNullChar.Equals(Items(4)) Then
        newRow.HargaRekomendasi = Nothing
      Else
        newRow.HargaRekomendasi = CDec(Items(4))
      End If

      If vbNullChar.Equals(Items(5)) Then
        newRow.PotonganHarga = Nothing
      Else
        newRow.PotonganHarga = CDec(Items(5))
      End If
      ' Uses a late-bound = comparison on Object instead of Equals; for string elements the effect
      ' is the same null-marker test.
      newRow.Catatan = IIf(Items(6) = vbNullChar, Nothing, Items(6))
      newRow.Catatan2 = IIf(Items(7) = vbNullChar, Nothing, Items(7))
      
      If vbNullChar.Equals(Items(8)) Then
        newRow.LamaPerjalanan = Nothing
      Else
        newRow.LamaPerjalanan = CDate(Items(8))
      End If

      If vbNullChar.Equals(Items(9)) Then
        newRow.UangMakan = Nothing
      Else
        newRow.UangMakan = CDec(Items(9))
      End If

      If vbNullChar.Equals(Items(10)) Then
        newRow.UangBekal = Nothing
      Else
        newRow.UangBekal = CDec(Items(10))
      End If
      ' CB and CO have no null marker. CO always goes through CDate, so vbNullChar or unparsable
      ' text there throws and the whole call returns Nothing.
      newRow.CB = Items(11)
      newRow.CO = CDate(Items(12))
      newRow.MB = IIf(Items(13) = vbNullChar, Nothing, Items(13))
      
      If vbNullChar.Equals(Items(14)) Then
        newRow.MO = Nothing
      Else
        newRow.MO = CDate(Items(14))
      End If
      newRow.ShortTrip = IIf(Items(15) = vbNullChar, Nothing, Items(15))

      Me.InsertRow.Add(newRow)
      Return newRow
    Catch ex As Exception
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Copies all queued InsertRow entries to the table in one SqlBulkCopy operation, inside the
  ''' SqlTrans transaction when one was given. The DataTable columns are untyped and no column
  ''' mappings are set, so values match table columns by position; this column order and RowArray
  ''' must follow the table's column order. With default options the copy fires no insert triggers.
  ''' InsertRow is cleared only after a successful write, so a failed batch can be retried.
  ''' </summary>
  Public Function BulkInsert() As ExecutionResult
    Dim Result As New ExecutionResult
    Try
      Dim Dt As New DataTable("Administration_RuteLayanan")

      Dt.Columns.Add("KodeRute")
      Dt.Columns.Add("KodeTipeBus")
      Dt.Columns.Add("Origin")
      Dt.Columns.Add("Destination")
      Dt.Columns.Add("HargaRekomendasi")
      Dt.Columns.Add("PotonganHarga")
      Dt.Columns.Add("Catatan")
      Dt.Columns.Add("Catatan2")
      Dt.Columns.Add("LamaPerjalanan")
      Dt.Columns.Add("UangMakan")
      Dt.Columns.Add("UangBekal")
      Dt.Columns.Add("CB")
      Dt.Columns.Add("CO")
      Dt.Columns.Add("MB")
      Dt.Columns.Add("MO")
      Dt.Columns.Add("ShortTrip")

      For Each row As Administration_RuteLayananRow In Me.InsertRow
        ' RowArray supplies each row's values, which the DataTable takes in the order of the
        ' columns above.
        Dt.Rows.Add(row.RowArray)
      Next

      If SqlTransObj Is Nothing Then
        Using SqlCon As New SqlConnection(ConnectionString)
          SqlCon.Open()

          Using sqlBulk As New SqlBulkCopy(SqlCon)
            sqlBulk.DestinationTableName = "Administration_RuteLayanan"
            sqlBulk.WriteToServer(Dt)
          End Using

          Dt.Dispose()

          Result.Result = RESULTTYPE.SUCCESS
        End Using
      Else
        ' Passing the shared connection and transaction makes the copy part of that transaction,
        ' so it is committed or rolled back along with the caller's other work.
        Using sqlBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
          sqlBulk.DestinationTableName = "Administration_RuteLayanan"
          sqlBulk.WriteToServer(Dt)
        End Using

        Dt.Dispose()

        Result.Result = RESULTTYPE.SUCCESS
      End If
      InsertRow.Clear()
    Catch ex As Exception
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    LastExecutionResult = Result

    Return Result
  End Function

  ''' <summary>
  ''' Returns True when a row with this key exists. It goes through GetDataByKey, so Rows and
  ''' LastExecutionResult are replaced as a side effect. A connection failure escaping that call is
  ''' rethrown unchanged.
  ''' </summary>
  Public Function IsKeyAvailable(ByVal pKodeRute As String) As Boolean    
    Try
      If GetDataByKey(pKodeRute).IsHasResult Then
        Return True
      Else
        Return False
      End If
    Catch ex As Exception
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Clears Rows and fills it from every row of the reader, reading columns by ordinal in the order
  ''' of the SELECT strings; returns True when at least one row was read. Decimal columns pass
  ''' through CDbl and nullable columns map DBNull to Nothing, while KodeRute, KodeTipeBus, Origin,
  ''' Destination, CB and CO are copied unchecked. The reader is left open for the caller to close.
  ''' </summary>
  Public Function AssignResult(ByVal Dr As SqlClient.SqlDataReader) As Boolean
    Rows.Clear()
    While Dr.Read
      Dim Row As New Administration_RuteLayananRow
      Row.KodeRute = Dr(0)
      Row.KodeTipeBus = Dr(1)
      Row.Origin = Dr(2)
      Row.Destination = Dr(3)
      If Dr.IsDBNull(4) then 
        Row.HargaRekomendasi = Nothing 
      Else 
        Row.HargaRekomendasi = CDbl(Dr(4)) 
      End If
      
      If Dr.IsDBNull(5) then 
        Row.PotonganHarga = Nothing 
      Else 
        Row.PotonganHarga = CDbl(Dr(5)) 
      End If
      Row.Catatan = IIf( Dr.IsDBNull(6), Nothing, Dr(6))
      Row.Catatan2 = IIf( Dr.IsDBNull(7), Nothing, Dr(7))
      Row.LamaPerjalanan = IIf( Dr.IsDBNull(8), Nothing, Dr(8))
      
      If Dr.IsDBNull(9) then 
        Row.UangMakan = Nothing 
      Else 
        Row.UangMakan = CDbl(Dr(9)) 
      End If
      
      If Dr.IsDBNull(10) then 
        Row.UangBekal = Nothing 
      Else 
        Row.UangBekal = CDbl(Dr(10)) 
      End If
      Row.CB = Dr(11)
      Row.CO = Dr(12)
      Row.MB = IIf( Dr.IsDBNull(13), Nothing, Dr(13))
      Row.MO = IIf( Dr.IsDBNull(14), Nothing, Dr(14))
      Row.ShortTrip = IIf( Dr.IsDBNull(15), Nothing, Dr(15))
      Rows.Add(Row)
    End While

    If Rows.Count > 0 Then
      Return True
    Else
      Return False
    End If
  End Function
  
  ''' <summary>
  ''' One queued parameter: the placeholder name, its SQL type and the value that GetDataByQuery or
  ''' GetDataByParam binds.
  ''' </summary>
  Public Class SqlCmdParam
    Public Name As String = ""
    Public DbType As SqlDbType
    Public Value As Object
    Public Sub New(Name As String, DbType As SqlDbType, Value As Object)
      Me.Name = Name
      Me.DbType = DbType
      Me.Value = Value
    End Sub
  End Class
End Class
