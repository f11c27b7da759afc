Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
''' <summary>
''' Wraps one table with per-call data access. Each operation either opens its own SqlConnection
''' from ConnectionString or runs on the shared command of a SqlTrans given to the constructor. Most
''' operations load any returned rows into Rows through AssignResult and record their outcome in
''' LastExecutionResult.
''' </summary>
Public Class Administration_PriceListRetail
  ''' <summary>
  ''' Used only when no SqlTrans was supplied; each call builds a fresh SqlConnection from it.
  ''' </summary>
  Public ConnectionString As String = ""
  ''' <summary>
  ''' Passed to ExecuteReader on the own-connection path only. With CloseConnection, closing the
  ''' reader also closes the connection, so the later explicit Close finds it already closed. The
  ''' transaction path ignores this field.
  ''' </summary>
  Public CommandBehaviour As Data.CommandBehavior = CommandBehavior.CloseConnection
  ''' <summary>
  ''' Overwritten at the end of each database operation, including failed ones. The one exception is
  ''' Update's early return when no key is pending, which leaves it unchanged.
  ''' </summary>
  Public LastExecutionResult As ExecutionResult = New ExecutionResult
  ''' <summary>
  ''' Cleared and refilled by AssignResult on each call that reads a result set; BeginUpdate clears
  ''' it without refilling it.
  ''' </summary>
  Public Rows As New List(Of Administration_PriceListRetailRow)
  ''' <summary>
  ''' Filled by BeginUpdate. The caller edits its fields and then calls Update, which sends every
  ''' column from it.
  ''' </summary>
  Public UpdateRow As Administration_PriceListRetailRow = New Administration_PriceListRetailRow
  ''' <summary>
  ''' Queue of rows for BulkInsert. It is emptied only after a bulk copy that did not throw, so rows
  ''' from a failed attempt stay queued for a retry.
  ''' </summary>
  Public InsertRow As List(Of Administration_PriceListRetailRow) = New List(Of Administration_PriceListRetailRow)
  ''' <summary>
  ''' Rebuilt by PrepareNewColName each time the DataTable property is read.
  ''' </summary>
  Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
  ''' <summary>
  ''' When set, every command runs on its SqlCmd, and the connection and transaction belong to that
  ''' object; this class does not open or close them.
  ''' </summary>
  Private SqlTransObj As SqlTrans
  ''' <summary>
  ''' Key remembered by BeginUpdate for Update. A value of 0 means no update is pending, and Update
  ''' then returns without touching the database.
  ''' </summary>
  Private pkId As Integer = 0

  ''' <summary>
  ''' Every SELECT here lists the same fifteen columns in the same order. AssignResult and
  ''' BeginUpdate read them by ordinal 0 to 14, so any column added or moved here must be matched
  ''' there.
  ''' </summary>
  Private FAdministration_PriceListRetailSA As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [BeratMin], [BeratMax], [TarifMinDokumen], [HargaPerKg], [CB], [CO], [MB], [MO], [HargaPer5Kg], [FlagPrice] FROM [Administration_PriceListRetail];"
  ''' <summary>
  ''' {0} receives the caller's filter text unchanged, so it must be a complete T-SQL predicate such
  ''' as [KodeProduk] = 'A'.
  ''' </summary>
  Private FAdministration_PriceListRetailSAF As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [BeratMin], [BeratMax], [TarifMinDokumen], [HargaPerKg], [CB], [CO], [MB], [MO], [HargaPer5Kg], [FlagPrice] FROM [Administration_PriceListRetail] WHERE {0};"
  ''' <summary>
  ''' {0} is the predicate and {1} the row count. With no ORDER BY, the server decides which rows
  ''' fill the limit.
  ''' </summary>
  Private FAdministration_PriceListRetailSAFTOPN As String = "SELECT TOP {1} [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [BeratMin], [BeratMax], [TarifMinDokumen], [HargaPerKg], [CB], [CO], [MB], [MO], [HargaPer5Kg], [FlagPrice] FROM [Administration_PriceListRetail] WHERE {0};"
  Private FAdministration_PriceListRetailSK As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [BeratMin], [BeratMax], [TarifMinDokumen], [HargaPerKg], [CB], [CO], [MB], [MO], [HargaPer5Kg], [FlagPrice] FROM [Administration_PriceListRetail] WHERE [Id] = @pId;"
  ''' <summary>
  ''' The INSERT omits Id, and the follow-up SELECT uses SCOPE_IDENTITY() to return the row just
  ''' created with its server-assigned Id and any column defaults.
  ''' </summary>
  Private FAdministration_PriceListRetailI As String = "INSERT INTO [Administration_PriceListRetail] ([KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [BeratMin], [BeratMax], [TarifMinDokumen], [HargaPerKg], [CB], [CO], [MB], [MO], [HargaPer5Kg], [FlagPrice]) VALUES (@pKodePickup, @pKodeDestinasi, @pKodeProduk, @pKodeLayanan, @pBeratMin, @pBeratMax, @pTarifMinDokumen, @pHargaPerKg, @pCB, @pCO, @pMB, @pMO, @pHargaPer5Kg, @pFlagPrice); SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [BeratMin], [BeratMax], [TarifMinDokumen], [HargaPerKg], [CB], [CO], [MB], [MO], [HargaPer5Kg], [FlagPrice] FROM [Administration_PriceListRetail] WHERE [Id] = SCOPE_IDENTITY();"
  ''' <summary>
  ''' The SELECT runs before the DELETE so the caller gets the removed row back in Rows.
  ''' </summary>
  Private FAdministration_PriceListRetailD As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [BeratMin], [BeratMax], [TarifMinDokumen], [HargaPerKg], [CB], [CO], [MB], [MO], [HargaPer5Kg], [FlagPrice] FROM [Administration_PriceListRetail] WHERE [Id] = @pId; DELETE FROM [Administration_PriceListRetail] WHERE [Id] = @pId;"
  ''' <summary>
  ''' {0} appears twice, so the same predicate picks both the rows returned and the rows deleted.
  ''' </summary>
  Private FAdministration_PriceListRetailDF As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [BeratMin], [BeratMax], [TarifMinDokumen], [HargaPerKg], [CB], [CO], [MB], [MO], [HargaPer5Kg], [FlagPrice] FROM [Administration_PriceListRetail] WHERE {0}; DELETE FROM [Administration_PriceListRetail] WHERE {0};"
  Private FAdministration_PriceListRetailT As String = "TRUNCATE TABLE [Administration_PriceListRetail];"
  Private FAdministration_PriceListRetailU As String = "UPDATE [Administration_PriceListRetail] SET [KodePickup] = @pKodePickup, [KodeDestinasi] = @pKodeDestinasi, [KodeProduk] = @pKodeProduk, [KodeLayanan] = @pKodeLayanan, [BeratMin] = @pBeratMin, [BeratMax] = @pBeratMax, [TarifMinDokumen] = @pTarifMinDokumen, [HargaPerKg] = @pHargaPerKg, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [HargaPer5Kg] = @pHargaPer5Kg, [FlagPrice] = @pFlagPrice WHERE [Id] = @pkId; SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [BeratMin], [BeratMax], [TarifMinDokumen], [HargaPerKg], [CB], [CO], [MB], [MO], [HargaPer5Kg], [FlagPrice] FROM [Administration_PriceListRetail] WHERE [Id] = @pkId;"
  ''' <summary>
  ''' The SELECT comes first, so Rows holds the matching rows as they were before the UPDATE. {1} is
  ''' a raw SET list such as [FlagPrice] = 1.
  ''' </summary>
  Private FAdministration_PriceListRetailUF As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [BeratMin], [BeratMax], [TarifMinDokumen], [HargaPerKg], [CB], [CO], [MB], [MO], [HargaPer5Kg], [FlagPrice] FROM [Administration_PriceListRetail] WHERE {0}; UPDATE [Administration_PriceListRetail] SET {1} WHERE {0};"

  ''' <summary>
  ''' Shortcut for the first loaded row. With Rows empty, List indexing throws
  ''' ArgumentOutOfRangeException, so check RowCount or the call's result first.
  ''' </summary>
  Public ReadOnly Property Row() As Administration_PriceListRetailRow
    Get
      Return Rows(0)
    End Get
  End Property

  Public ReadOnly Property RowCount() As Integer
    Get
      ' Counts whatever the last loading call left, including zero after Truncate or BeginUpdate.
      Return Rows.Count
    End Get
  End Property

  ''' <summary>
  ''' Builds a new DataTable from Rows on every read, so a table already obtained does not see later
  ''' changes to Rows. The value array below must follow the column order added here.
  ''' </summary>
  Public ReadOnly Property Administration_PriceListRetailDataTable As DataTable
    Get
      Dim dt As New DataTable("Administration_PriceListRetail")
      dt.Columns.Add("Id", GetType(Integer))
      dt.Columns.Add("KodePickup", GetType(String))
      dt.Columns.Add("KodeDestinasi", GetType(String))
      dt.Columns.Add("KodeProduk", GetType(String))
      dt.Columns.Add("KodeLayanan", GetType(String))
      dt.Columns.Add("BeratMin", GetType(Decimal))
      dt.Columns.Add("BeratMax", GetType(Decimal))
      dt.Columns.Add("TarifMinDokumen", GetType(Decimal))
      dt.Columns.Add("HargaPerKg", GetType(Decimal))
      dt.Columns.Add("CB", GetType(String))
      dt.Columns.Add("CO", GetType(Date))
      dt.Columns.Add("MB", GetType(String))
      dt.Columns.Add("MO", GetType(Date))
      dt.Columns.Add("HargaPer5Kg", GetType(Decimal))
      dt.Columns.Add("FlagPrice", GetType(Boolean))
      For Each rowItem As Administration_PriceListRetailRow In Rows
        ' Fifteen slots, indexes 0 to 14, one per column added above and in the same order.
        Dim objVal(14) As Object
        objVal(0) = rowItem.Id
        objVal(1) = rowItem.KodePickup
        objVal(2) = rowItem.KodeDestinasi
        objVal(3) = rowItem.KodeProduk
        objVal(4) = rowItem.KodeLayanan
        objVal(5) = rowItem.BeratMin
        objVal(6) = rowItem.BeratMax
        objVal(7) = rowItem.TarifMinDokumen
        objVal(8) = rowItem.HargaPerKg
        objVal(9) = rowItem.CB
        objVal(10) = rowItem.CO
        objVal(11) = rowItem.MB
        objVal(12) = rowItem.MO
        objVal(13) = rowItem.HargaPer5Kg
        objVal(14) = rowItem.FlagPrice
        dt.Rows.Add(objVal)
      Next
      ' Refills the name pairs before handing the table and the list to ReplaceColumnName, whose
      ' return value is what callers receive.
      PrepareNewColName()
      Return ReplaceColumnName(dt, SubColNameList)
    End Get
  End Property

  ''' <summary>
  ''' Clears first so repeated reads of the DataTable property do not pile up duplicate pairs. Each
  ''' pair couples a column name with a spaced form, e.g. HargaPerKg with Harga Per Kg.
  ''' </summary>
  Sub PrepareNewColName()
    SubColNameList.Clear()
    SubColNameList.Add(New SubsColName("Id", "Id"))
    SubColNameList.Add(New SubsColName("KodePickup", "Kode Pickup"))
    SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
    SubColNameList.Add(New SubsColName("KodeProduk", "Kode Produk"))
    SubColNameList.Add(New SubsColName("KodeLayanan", "Kode Layanan"))
    SubColNameList.Add(New SubsColName("BeratMin", "Berat Min"))
    SubColNameList.Add(New SubsColName("BeratMax", "Berat Max"))
    SubColNameList.Add(New SubsColName("TarifMinDokumen", "Tarif Min Dokumen"))
    SubColNameList.Add(New SubsColName("HargaPerKg", "Harga Per Kg"))
    SubColNameList.Add(New SubsColName("CB", "C B"))
    SubColNameList.Add(New SubsColName("CO", "C O"))
    SubColNameList.Add(New SubsColName("MB", "M B"))
    SubColNameList.Add(New SubsColName("MO", "M O"))
    SubColNameList.Add(New SubsColName("HargaPer5Kg", "Harga Per5 Kg"))
    SubColNameList.Add(New SubsColName("FlagPrice", "Flag Price"))
  End Sub

  ''' <summary>
  ''' Own-connection mode: SqlTransObj stays Nothing, so each call opens and closes its own
  ''' connection.
  ''' </summary>
  Public Sub New(ByVal pConnectionString As String)
    ConnectionString = pConnectionString
  End Sub

  ''' <summary>
  ''' Transaction mode: ConnectionString is not used, and all commands run on the supplied object's
  ''' SqlCmd, joining whatever connection and transaction it carries.
  ''' </summary>
  Public Sub New(ByRef pSqlTransaction As SqlTrans)
    SqlTransObj = pSqlTransaction
  End Sub

  ''' <summary>
  ''' Loads the whole table into Rows. The result is EMPTY when no rows came back, SUCCESS
  ''' otherwise, and FAILED with the exception message on any error raised inside the Try.
  ''' </summary>
  Public Function GetData() As ExecutionResult
    Dim Result As ExecutionResult = New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = CommandTimeout
      Cmd.CommandText = FAdministration_PriceListRetailSA
      ' Opened before the Try, so a failure to connect propagates to the caller instead of
      ' becoming a FAILED result.
      Cmd.Connection.Open()
    Else
      ' The shared command keeps its previous type, timeout and text between calls, so all three
      ' are reset here.
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListRetailSA
    End If
    Dim Dr As SqlDataReader = Nothing
    Try
      If SqlTransObj Is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        ' Clears parameters left by an earlier call on the shared command; otherwise a stale @pId
        ' or insert parameter would still be bound.
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      ' AssignResult replaces Rows and reports whether any row was read.
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      ' Decided from Rows right after AssignResult, so on this path EMPTY coincides with
      ' IsHasResult being False.
      If Rows.Count = 0 Then
        Result.Result = RESULTTYPE.EMPTY
      Else
        Result.Result = RESULTTYPE.SUCCESS
      End If
    Catch ex As Exception
      ' Closes the reader if the failure came after execution, so the shared command's connection
      ' is free for the next call.
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try
    ' Only the own-connection path disposes. The shared command and its connection stay open for
    ' further calls in the transaction.
    If SqlTransObj Is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If
    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Fetches at most one row, matched on Id through a typed Int parameter. An absent key gives
  ''' EMPTY with Rows cleared.
  ''' </summary>
  Public Function GetDataByKey(ByVal pId As Integer) As ExecutionResult
    Dim Result As ExecutionResult = New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = CommandTimeout
      Cmd.CommandText = FAdministration_PriceListRetailSK
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListRetailSK
    End If
    Dim Dr As SqlDataReader = Nothing
    Try
      If SqlTransObj Is Nothing Then
        ' A new command starts with an empty parameter collection, so index 0 is the @pId just
        ' added.
        Cmd.Parameters.Add("@pId", SqlDbType.Int)
        Cmd.Parameters(0).Value = pId
        ' CommandBehaviour applies here; with CloseConnection, closing the reader below also
        ' closes this connection.
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(0).Value = pId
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
  ''' Same flow as GetData, with the filter spliced into the WHERE clause. For example, Filter
  ''' "[BeratMin] &gt;= 1" produces "... WHERE [BeratMin] &gt;= 1;". The result is EMPTY when
  ''' nothing matches.
  ''' </summary>
  Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
    Dim Result As ExecutionResult = New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = CommandTimeout
      ' String.Format only interprets braces in the format string, so braces inside Filter reach
      ' SQL unchanged.
      Cmd.CommandText = String.Format(FAdministration_PriceListRetailSAF, Filter)
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PriceListRetailSAF, Filter)
    End If
    Dim Dr As SqlDataReader = Nothing
    Try
      If SqlTransObj Is Nothing Then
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
  ''' NumberOfRows 10 with Filter "[FlagPrice] = 1" yields "SELECT TOP 10 ... WHERE [FlagPrice] =
  ''' 1;". A value of 0 gives TOP 0 and therefore EMPTY.
  ''' </summary>
  Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
    Dim Result As ExecutionResult = New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = CommandTimeout
      ' NumberOfRows is written as decimal text into the TOP clause. A negative value makes the
      ' statement fail on the server, which comes back as FAILED.
      Cmd.CommandText = String.Format(FAdministration_PriceListRetailSAFTOPN, Filter, NumberOfRows)
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PriceListRetailSAFTOPN, Filter, NumberOfRows)
    End If
    Dim Dr As SqlDataReader = Nothing
    Try
      If SqlTransObj Is Nothing Then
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
  ''' Every argument is Object, so a caller can pass Nothing for any column; Nothing becomes
  ''' DBNull.Value and the column is stored as NULL. On success, Rows holds the new row with its
  ''' server-assigned Id.
  ''' </summary>
  Public Function Insert(ByVal pKodePickup As Object, ByVal pKodeDestinasi As Object, ByVal pKodeProduk As Object, ByVal pKodeLayanan As Object, ByVal pBeratMin As Object, ByVal pBeratMax As Object, ByVal pTarifMinDokumen As Object, ByVal pHargaPerKg As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object, ByVal pHargaPer5Kg As Object, ByVal pFlagPrice As Object) As ExecutionResult
    Dim Result As ExecutionResult = New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = CommandTimeout
      Cmd.CommandText = FAdministration_PriceListRetailI
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListRetailI
    End If
    Dim Dr As SqlDataReader = Nothing
    Try
      If SqlTransObj Is Nothing Then
        ' Parameters are added and then set by position, so each index must match the order of the
        ' Add calls. A parameter inserted in the middle shifts every later index.
        Cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
        ' IIf evaluates both branches, which does no harm here because neither branch has side
        ' effects.
        Cmd.Parameters(0).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
        Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
        Cmd.Parameters(1).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
        Cmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
        Cmd.Parameters(2).Value = IIf(pKodeProduk Is Nothing, DBNull.Value, pKodeProduk)
        Cmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
        Cmd.Parameters(3).Value = IIf(pKodeLayanan Is Nothing, DBNull.Value, pKodeLayanan)
        Cmd.Parameters.Add("@pBeratMin", SqlDbType.Decimal)
        Cmd.Parameters(4).Value = IIf(pBeratMin Is Nothing, DBNull.Value, pBeratMin)
        Cmd.Parameters.Add("@pBeratMax", SqlDbType.Decimal)
        Cmd.Parameters(5).Value = IIf(pBeratMax Is Nothing, DBNull.Value, pBeratMax)
        Cmd.Parameters.Add("@pTarifMinDokumen", SqlDbType.Decimal)
        Cmd.Parameters(6).Value = IIf(pTarifMinDokumen Is Nothing, DBNull.Value, pTarifMinDokumen)
        Cmd.Parameters.Add("@pHargaPerKg", SqlDbType.Decimal)
        Cmd.Parameters(7).Value = IIf(pHargaPerKg Is Nothing, DBNull.Value, pHargaPerKg)
        Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        Cmd.Parameters(8).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
        Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        Cmd.Parameters(9).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
        Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        Cmd.Parameters(10).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
        Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        Cmd.Parameters(11).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
        Cmd.Parameters.Add("@pHargaPer5Kg", SqlDbType.Decimal)
        Cmd.Parameters(12).Value = IIf(pHargaPer5Kg Is Nothing, DBNull.Value, pHargaPer5Kg)
        Cmd.Parameters.Add("@pFlagPrice", SqlDbType.VarChar)
        Cmd.Parameters(13).Value = IIf(pFlagPrice Is Nothing, DBNull.Value, pFlagPrice)
        ' With CloseConnection, closing the reader after AssignResult also closes this connection.
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        ' Same parameter list as the own-connection path, rebuilt after clearing the shared
        ' command.
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeProduk Is Nothing, DBNull.Value, pKodeProduk)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pKodeLayanan Is Nothing, DBNull.Value, pKodeLayanan)
        SqlTransObj.SqlCmd.Parameters.Add("@pBeratMin", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pBeratMin Is Nothing, DBNull.Value, pBeratMin)
        SqlTransObj.SqlCmd.Parameters.Add("@pBeratMax", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pBeratMax Is Nothing, DBNull.Value, pBeratMax)
        SqlTransObj.SqlCmd.Parameters.Add("@pTarifMinDokumen", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pTarifMinDokumen Is Nothing, DBNull.Value, pTarifMinDokumen)
        SqlTransObj.SqlCmd.Parameters.Add("@pHargaPerKg", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pHargaPerKg Is Nothing, DBNull.Value, pHargaPerKg)
        SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
        SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
        SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
        SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
        SqlTransObj.SqlCmd.Parameters.Add("@pHargaPer5Kg", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pHargaPer5Kg Is Nothing, DBNull.Value, pHargaPer5Kg)
        SqlTransObj.SqlCmd.Parameters.Add("@pFlagPrice", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pFlagPrice Is Nothing, DBNull.Value, pFlagPrice)
        ' No CommandBehaviour here, so closing this reader leaves the transaction's connection
        ' open.
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      ' Unlike the reads, there is no EMPTY case: a run without an exception is SUCCESS, and
      ' IsHasResult tells whether the inserted row came back.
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
  ''' Deletes by Id and returns the removed row in Rows. A missing key still gives SUCCESS, with
  ''' IsHasResult False and Rows empty.
  ''' </summary>
  Public Function DeleteByKey(ByVal pId As Integer) As ExecutionResult
    Dim Result As ExecutionResult = New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = CommandTimeout
      Cmd.CommandText = FAdministration_PriceListRetailD
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListRetailD
    End If
    Dim Dr As SqlDataReader = Nothing
    Try
      If SqlTransObj Is Nothing Then
        Cmd.Parameters.Add("@pId", SqlDbType.Int)
        Cmd.Parameters(0).Value = pId
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(0).Value = pId
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      ' AssignResult reads only the first result set, the SELECT. Closing the reader next lets the
      ' DELETE that follows in the batch finish, and an error from it is raised inside the Try.
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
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
  ''' Returns the rows matching the predicate, then deletes those rows in the same batch. SUCCESS
  ''' does not depend on how many rows matched.
  ''' </summary>
  Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
    Dim Result As ExecutionResult = New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = CommandTimeout
      ' The same Filter fills both {0} slots of the statement.
      Cmd.CommandText = String.Format(FAdministration_PriceListRetailDF, Filter)
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PriceListRetailDF, Filter)
    End If
    Dim Dr As SqlDataReader = Nothing
    Try
      If SqlTransObj Is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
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
  ''' TRUNCATE returns no rows, so AssignResult leaves Rows empty and IsHasResult False even on
  ''' success.
  ''' </summary>
  Public Function Truncate() As ExecutionResult
    Dim Result As ExecutionResult = New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = CommandTimeout
      Cmd.CommandText = FAdministration_PriceListRetailT
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListRetailT
    End If
    Dim Dr As SqlDataReader = Nothing
    Try
      If SqlTransObj Is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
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
  ''' Records the key first, even if no row is found, then reads that row into a new UpdateRow; Rows
  ''' is cleared and left empty. The result is EMPTY when the key is absent, SUCCESS when found and
  ''' FAILED on error.
  ''' </summary>
  Public Function BeginUpdate(ByVal pId As Integer) As ExecutionResult
    pkId = pId
    Dim Result As ExecutionResult = New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = CommandTimeout
      Cmd.CommandText = FAdministration_PriceListRetailSK
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListRetailSK
    End If
    Dim Dr As SqlDataReader = Nothing
    Try
      If SqlTransObj Is Nothing Then
        Cmd.Parameters.Add("@pId", SqlDbType.Int)
        Cmd.Parameters(0).Value = pId
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(0).Value = pId
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      ' A fresh UpdateRow drops edits from an earlier BeginUpdate, so stale field values cannot
      ' leak into the next Update.
      Rows.Clear()
      UpdateRow = New Administration_PriceListRetailRow
      ' Stays EMPTY unless the loop below reads at least one row.
      Result.Result = RESULTTYPE.EMPTY
      While Dr.Read
        ' Same ordinal mapping as AssignResult: a null Id becomes 0, other nulls become Nothing,
        ' and numeric columns pass through CDbl.
        If Dr.IsDBNull(0) Then
          UpdateRow.Id = 0
        Else
          UpdateRow.Id = Dr(0)
        End If
        UpdateRow.KodePickup = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
        UpdateRow.KodeDestinasi = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
        UpdateRow.KodeProduk = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
        UpdateRow.KodeLayanan = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
        If Dr.IsDBNull(5) Then
          UpdateRow.BeratMin = Nothing
        Else
          UpdateRow.BeratMin = CDbl(Dr(5))
        End If
        If Dr.IsDBNull(6) Then
          UpdateRow.BeratMax = Nothing
        Else
          UpdateRow.BeratMax = CDbl(Dr(6))
        End If
        If Dr.IsDBNull(7) Then
          UpdateRow.TarifMinDokumen = Nothing
        Else
          UpdateRow.TarifMinDokumen = CDbl(Dr(7))
        End If
        If Dr.IsDBNull(8) Then
          UpdateRow.HargaPerKg = Nothing
        Else
          UpdateRow.HargaPerKg = CDbl(Dr(8))
        End If
        UpdateRow.CB = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
        UpdateRow.CO = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
        UpdateRow.MB = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
        UpdateRow.MO = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
        If Dr.IsDBNull(13) Then
          UpdateRow.HargaPer5Kg = Nothing
        Else
          UpdateRow.HargaPer5Kg = CDbl(Dr(13))
        End If
        UpdateRow.FlagPrice = IIf(Dr.IsDBNull(14), Nothing, Dr(14))
        ' Set inside the loop, so reaching here means at least one row was read.
        Result.Result = RESULTTYPE.SUCCESS
      End While
      ' Closed inside the Try so the shared command is free for the next call in the transaction.
      Dr.Close()
      Dr = Nothing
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
  ''' Writes every column of UpdateRow back to the row keyed by pkId, so call BeginUpdate first and
  ''' then edit UpdateRow. On success, Rows holds the row as read back after the UPDATE.
  ''' </summary>
  Public Function Update() As ExecutionResult
    ' A pkId of 0 means BeginUpdate was never called, or was called with 0. A blank
    ' ExecutionResult is returned and LastExecutionResult is left unchanged.
    If pkId = 0 Then
      Return New ExecutionResult
    End If
    Dim Result As New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = CommandTimeout
      Cmd.CommandText = FAdministration_PriceListRetailU
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListRetailU
    End If
    Dim Dr As SqlDataReader = Nothing
    Try
      If SqlTransObj Is Nothing Then
        GetDataByKey(pkId)
        ' Parameters are set by position: index 0 is @pkId, and each later index must match its
        ' Add call.
        Cmd.Parameters.Add("@pkId", SqlDbType.Int)
        Cmd.Parameters(0).Value = pkId
        Cmd.Parameters.Add("@ppkId", SqlDbType.Int)
        Cmd.Parameters(1).Value = UpdateRow.Id
        Cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
        Cmd.Parameters(2).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
        Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
        Cmd.Parameters(3).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
        Cmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
        Cmd.Parameters(4).Value = IIf(UpdateRow.KodeProduk Is Nothing, DBNull.Value, UpdateRow.KodeProduk)
        Cmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
        Cmd.Parameters(5).Value = IIf(UpdateRow.KodeLayanan Is Nothing, DBNull.Value, UpdateRow.KodeLayanan)
        Cmd.Parameters.Add("@pBeratMin", SqlDbType.Decimal)
        Cmd.Parameters(6).Value = IIf(UpdateRow.BeratMin Is Nothing, DBNull.Value, UpdateRow.BeratMin)
        Cmd.Parameters.Add("@pBeratMax", SqlDbType.Decimal)
        Cmd.Parameters(7).Value = IIf(UpdateRow.BeratMax Is Nothing, DBNull.Value, UpdateRow.BeratMax)
        Cmd.Parameters.Add("@pTarifMinDokumen", SqlDbType.Decimal)
        Cmd.Parameters(8).Value = IIf(UpdateRow.TarifMinDokumen Is Nothing, DBNull.Value, UpdateRow.TarifMinDokumen)
        Cmd.Parameters.Add("@pHargaPerKg", SqlDbType.Decimal)
        Cmd.Parameters(9).Value = IIf(UpdateRow.HargaPerKg Is Nothing, DBNull.Value, UpdateRow.HargaPerKg)
        Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        Cmd.Parameters(10).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
        Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        Cmd.Parameters(11).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
        Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        Cmd.Parameters(12).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
        Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        Cmd.Parameters(13).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
        Cmd.Parameters.Add("@pHargaPer5Kg", SqlDbType.Decimal)
        Cmd.Parameters(14).Value = IIf(UpdateRow.HargaPer5Kg Is Nothing, DBNull.Value, UpdateRow.HargaPer5Kg)
        Cmd.Parameters.Add("@pFlagPrice", SqlDbType.VarChar)
        Cmd.Parameters(15).Value = IIf(CObj(UpdateRow.FlagPrice) Is Nothing, DBNull.Value, UpdateRow.FlagPrice)
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pkId", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(0).Value = pkId
        SqlTransObj.SqlCmd.Parameters.Add("@ppkId", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.Id
        SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.KodeProduk Is Nothing, DBNull.Value, UpdateRow.KodeProduk)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.KodeLayanan Is Nothing, DBNull.Value, UpdateRow.KodeLayanan)
        SqlTransObj.SqlCmd.Parameters.Add("@pBeratMin", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.BeratMin Is Nothing, DBNull.Value, UpdateRow.BeratMin)
        SqlTransObj.SqlCmd.Parameters.Add("@pBeratMax", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.BeratMax Is Nothing, DBNull.Value, UpdateRow.BeratMax)
        SqlTransObj.SqlCmd.Parameters.Add("@pTarifMinDokumen", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.TarifMinDokumen Is Nothing, DBNull.Value, UpdateRow.TarifMinDokumen)
        SqlTransObj.SqlCmd.Parameters.Add("@pHargaPerKg", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.HargaPerKg Is Nothing, DBNull.Value, UpdateRow.HargaPerKg)
        SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
        SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
        SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
        SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
        SqlTransObj.SqlCmd.Parameters.Add("@pHargaPer5Kg", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.HargaPer5Kg Is Nothing, DBNull.Value, UpdateRow.HargaPer5Kg)
        SqlTransObj.SqlCmd.Parameters.Add("@pFlagPrice", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(15).Value = IIf(CObj(UpdateRow.FlagPrice) Is Nothing, DBNull.Value, UpdateRow.FlagPrice)
        ' Same positional list as the own-connection path; the shared command was cleared first,
        ' so indexes start at 0.
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      ' The UPDATE yields no result set, so AssignResult sees the trailing SELECT. An Id that no
      ' longer exists gives IsHasResult False but still SUCCESS.
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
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
  ''' Applies a raw SET list to the rows matched by Filter. For example, Filter "[KodeProduk] = 'A'"
  ''' with SetValues "[FlagPrice] = 0" gives "SELECT ... WHERE [KodeProduk] = 'A'; UPDATE ... SET
  ''' [FlagPrice] = 0 WHERE [KodeProduk] = 'A';". Rows gets the values as they were before the
  ''' update.
  ''' </summary>
  Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
    Dim Result As ExecutionResult = New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = CommandTimeout
      Cmd.CommandText = String.Format(FAdministration_PriceListRetailUF, Filter, SetValues)
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PriceListRetailUF, Filter, SetValues)
    End If
    Dim Dr As SqlDataReader = Nothing
    Try
      If SqlTransObj Is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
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
  ''' Sends every queued InsertRow entry in one SqlBulkCopy, either on its own connection or inside
  ''' the SqlTrans transaction. Rows is not touched. With Default options, SqlBulkCopy lets the
  ''' server assign identity values instead of keeping those in the Id column.
  ''' </summary>
  Public Function BulkInsert() As ExecutionResult
    Dim Result As ExecutionResult = New ExecutionResult
    Try
      ' These columns carry no type and no mappings are set, so SqlBulkCopy matches them to the
      ' destination by ordinal position. Their order must therefore equal the destination table's
      ' column order.
      Dim dt As New DataTable("Administration_PriceListRetail")
      dt.Columns.Add("Id")
      dt.Columns.Add("KodePickup")
      dt.Columns.Add("KodeDestinasi")
      dt.Columns.Add("KodeProduk")
      dt.Columns.Add("KodeLayanan")
      dt.Columns.Add("BeratMin")
      dt.Columns.Add("BeratMax")
      dt.Columns.Add("TarifMinDokumen")
      dt.Columns.Add("HargaPerKg")
      dt.Columns.Add("CB")
      dt.Columns.Add("CO")
      dt.Columns.Add("MB")
      dt.Columns.Add("MO")
      dt.Columns.Add("HargaPer5Kg")
      dt.Columns.Add("FlagPrice")
      For Each r As Administration_PriceListRetailRow In InsertRow
        ' RowArray must supply values in the same fifteen-column order as the columns above.
        dt.Rows.Add(r.RowArray)
      Next
      If SqlTransObj Is Nothing Then
        Using cn As New SqlClient.SqlConnection(ConnectionString)
          cn.Open()
          Using bulkCopy As New SqlClient.SqlBulkCopy(cn)
            bulkCopy.DestinationTableName = "Administration_PriceListRetail"
            bulkCopy.WriteToServer(dt)
          End Using
          dt.Dispose()
          Result.Result = RESULTTYPE.SUCCESS
        End Using
      Else
        ' This constructor attaches the copy to the existing connection and transaction, so a
        ' rollback of that transaction also removes these rows.
        Using bulkCopy As New SqlClient.SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
          bulkCopy.DestinationTableName = "Administration_PriceListRetail"
          bulkCopy.WriteToServer(dt)
        End Using
        dt.Dispose()
        Result.Result = RESULTTYPE.SUCCESS
      End If
      ' Reached only when the copy did not throw, so a failed batch stays queued.
      InsertRow.Clear()
    Catch ex As Exception
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try
    LastExecutionResult = Result
    Return Result
  End Function
  
  ''' <summary>
  ''' Returns True when GetDataByKey found a row. As a side effect it replaces Rows and
  ''' LastExecutionResult.
  ''' </summary>
  Public Function IsKeyAvailable(ByVal pId As Integer) As Boolean
    Try
      Dim Result As ExecutionResult = GetDataByKey(pId)
      If Result.IsHasResult Then
        Return True
      Else
        Return False
      End If
    Catch ex As Exception
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Loads any reader that has this table's column layout. It consumes only the current result set
  ''' and leaves closing the reader to the caller, and it returns True when at least one row was
  ''' read.
  ''' </summary>
  Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
    ' Clearing first means Rows never mixes the results of two calls.
    Rows.Clear()
    Dim Res As Boolean
    ' Read advances through the current result set only; later result sets of a batch are not
    ' visited here.
    While Dr.Read
      Dim r As New Administration_PriceListRetailRow
      ' A null Id maps to 0.
      If Dr.IsDBNull(0) Then
        r.Id = 0
      Else
        r.Id = Dr(0)
      End If
      ' IIf returns Object, and Nothing replaces DBNull, so these row properties never receive
      ' DBNull.
      r.KodePickup = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
      r.KodeDestinasi = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
      r.KodeProduk = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
      r.KodeLayanan = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
      ' Numeric columns pass through CDbl before assignment; for example, a stored 2.50 arrives as
      ' the Double 2.5.
      If Dr.IsDBNull(5) Then
        r.BeratMin = Nothing
      Else
        r.BeratMin = CDbl(Dr(5))
      End If
      If Dr.IsDBNull(6) Then
        r.BeratMax = Nothing
      Else
        r.BeratMax = CDbl(Dr(6))
      End If
      If Dr.IsDBNull(7) Then
        r.TarifMinDokumen = Nothing
      Else
        r.TarifMinDokumen = CDbl(Dr(7))
      End If
      If Dr.IsDBNull(8) Then
        r.HargaPerKg = Nothing
      Else
        r.HargaPerKg = CDbl(Dr(8))
      End If
      r.CB = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
      r.CO = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
      r.MB = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
      r.MO = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
      If Dr.IsDBNull(13) Then
        r.HargaPer5Kg = Nothing
      Else
        r.HargaPer5Kg = CDbl(Dr(13))
      End If
      r.FlagPrice = IIf(Dr.IsDBNull(14), Nothing, Dr(14))
      ' Each row object is newly created, so entries in Rows are never shared with UpdateRow.
      Rows.Add(r)
    End While
    ' True for one or more rows and False for none; the calling operations store it as
    ' IsHasResult.
    If Rows.Count > 0 Then
      Res = True
    Else
      Res = False
    End If
    Return Res
  End Function

End Class
