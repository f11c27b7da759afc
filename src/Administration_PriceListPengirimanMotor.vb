Imports System.Data.SqlClient

''' <summary>
''' Wraps reads and writes against the Administration_PriceListPengirimanMotor table. Each query
''' method fills Rows through AssignResult and records its outcome in LastExecutionResult.
''' BeginUpdate and Update stage values in UpdateRow, and BulkInsert stages them in InsertRow. When
''' the class is built with a SqlTrans, every command runs on that object's shared command instead
''' of on a new connection per call.
''' </summary>
Public Class Administration_PriceListPengirimanMotor

	''' <summary>
	''' The SqlTrans constructor leaves this empty; only the non-transaction path reads it, to open
	''' a fresh SqlConnection inside each method.
	''' </summary>
	Public ConnectionString As String = ""

	''' <summary>
	''' CloseConnection makes closing the reader also close the per-call connection. It is passed
	''' only on the non-transaction path, so a shared transaction connection stays open. Changing
	''' this public value affects every later non-transaction query.
	''' </summary>
	Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
	''' <summary>
	''' Overwritten near the end of each query method with the same object that method returns, so
	''' callers can read the latest outcome without keeping the return value.
	''' </summary>
	Public LastExecutionResult As ExecutionResult = New ExecutionResult
	''' <summary>
	''' Result buffer that AssignResult clears and refills. After a delete or a filtered update it
	''' holds the rows as they were before the change, because those scripts select first.
	''' </summary>
	Public Rows As List(Of Administration_PriceListPengirimanMotorRow) = New List(Of Administration_PriceListPengirimanMotorRow)
	''' <summary>
	''' BeginUpdate fills this from the database and the caller then edits it. Update sends its
	''' field values as the new column values.
	''' </summary>
	Public UpdateRow As Administration_PriceListPengirimanMotorRow = New Administration_PriceListPengirimanMotorRow
	''' <summary>
	''' Staging list for BulkInsert; it is emptied only after a copy completes without an exception.
	''' </summary>
	Public InsertRow As List(Of Administration_PriceListPengirimanMotorRow) = New List(Of Administration_PriceListPengirimanMotorRow)
	''' <summary>
	''' Pairs of column name and display name handed to Common.ReplaceColumnName by the DataTable
	''' property; PrepareNewColName rebuilds it on each use.
	''' </summary>
	Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
	''' <summary>
	''' Set only by the transaction constructor. Whether it is Nothing picks the execution path in
	''' every database method.
	''' </summary>
	Private SqlTransObj As SqlTrans
	''' <summary>
	''' Nothing for an Integer is 0, so 0 means BeginUpdate has not stored a key. Update does
	''' nothing while the value stays 0, which also means a stored key of 0 cannot be updated
	''' through Update.
	''' </summary>
	Private pkId As Integer = Nothing
#Region "SQL Script"
	Private FAdministration_PriceListPengirimanMotorSA As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [HargaPengiriman], [CB], [CO], [MB], [MO] FROM [Administration_PriceListPengirimanMotor];"
	Private FAdministration_PriceListPengirimanMotorSAF As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [HargaPengiriman], [CB], [CO], [MB], [MO] FROM [Administration_PriceListPengirimanMotor] WHERE {0};"
	''' <summary>
	''' {0} takes the caller's WHERE text and {1} the row count. For example, Filter "[KodePickup] =
	''' 'A'" with NumberOfRows 5 yields SELECT TOP 5 ... WHERE [KodePickup] = 'A'. With no ORDER BY,
	''' the server chooses which matching rows come back.
	''' </summary>
	Private FAdministration_PriceListPengirimanMotorSAFTOPN As String = "SELECT TOP {1} [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [HargaPengiriman], [CB], [CO], [MB], [MO] FROM [Administration_PriceListPengirimanMotor] WHERE {0};"
	Private FAdministration_PriceListPengirimanMotorSK As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [HargaPengiriman], [CB], [CO], [MB], [MO] FROM [Administration_PriceListPengirimanMotor] WHERE [Id] = @pId;"
	''' <summary>
	''' The trailing SELECT uses SCOPE_IDENTITY to read back the row just inserted in the same
	''' batch, so Rows ends up holding the generated Id.
	''' </summary>
	Private FAdministration_PriceListPengirimanMotorI As String = "INSERT INTO [Administration_PriceListPengirimanMotor] ([KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [HargaPengiriman], [CB], [CO], [MB], [MO]) VALUES (@pKodePickup, @pKodeDestinasi, @pKodeProduk, @pKodeLayanan, @pHargaPengiriman, @pCB, @pCO, @pMB, @pMO); SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [HargaPengiriman], [CB], [CO], [MB], [MO] FROM [Administration_PriceListPengirimanMotor] WHERE [Id] = SCOPE_IDENTITY();"
	''' <summary>
	''' The SELECT runs before the DELETE in the same batch, so the reader returns the row as it was
	''' and Rows keeps a copy after it is gone.
	''' </summary>
	Private FAdministration_PriceListPengirimanMotorD As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [HargaPengiriman], [CB], [CO], [MB], [MO] FROM [Administration_PriceListPengirimanMotor] WHERE [Id] = @pId; DELETE FROM [Administration_PriceListPengirimanMotor] WHERE [Id] = @pId;"
	''' <summary>
	''' {0} appears twice so that the SELECT and the DELETE share one condition; the rows reported
	''' are the rows matched for removal.
	''' </summary>
	Private FAdministration_PriceListPengirimanMotorDF As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [HargaPengiriman], [CB], [CO], [MB], [MO] FROM [Administration_PriceListPengirimanMotor] WHERE {0}; DELETE FROM [Administration_PriceListPengirimanMotor] WHERE {0};"
	Private FAdministration_PriceListPengirimanMotorT As String = "TRUNCATE TABLE [Administration_PriceListPengirimanMotor];"
	''' <summary>
	''' Here the UPDATE comes first and the SELECT second, so the reader returns the row after the
	''' change, unlike the filtered variant below.
	''' </summary>
	Private FAdministration_PriceListPengirimanMotorU As String = "UPDATE [Administration_PriceListPengirimanMotor] SET [KodePickup] = @pKodePickup, [KodeDestinasi] = @pKodeDestinasi, [KodeProduk] = @pKodeProduk, [KodeLayanan] = @pKodeLayanan, [HargaPengiriman] = @pHargaPengiriman, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [Id] = @pkId; SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [HargaPengiriman], [CB], [CO], [MB], [MO] FROM [Administration_PriceListPengirimanMotor] WHERE [Id] = @pkId;"
	''' <summary>
	''' The SELECT precedes the UPDATE, so Rows receives the values before SetValues is applied. {1}
	''' is raw SET text such as [HargaPengiriman] = 5000.
	''' </summary>
	Private FAdministration_PriceListPengirimanMotorUF As String = "SELECT [Id], [KodePickup], [KodeDestinasi], [KodeProduk], [KodeLayanan], [HargaPengiriman], [CB], [CO], [MB], [MO] FROM [Administration_PriceListPengirimanMotor] WHERE {0}; UPDATE [Administration_PriceListPengirimanMotor] SET {1} WHERE {0};"

#End Region
	Public ReadOnly Property Row() As Administration_PriceListPengirimanMotorRow
		Get
			' Throws ArgumentOutOfRangeException when Rows is empty, so check RowCount or an EMPTY
			' result before reading it.
			Return Rows(0)
		End Get
	End Property

	Public ReadOnly Property RowCount() As Integer
		Get
			Return Rows.Count
		End Get
	End Property
	''' <summary>
	''' Builds a new DataTable on every access, so edits made to the returned table do not flow back
	''' into Rows.
	''' </summary>
	Public ReadOnly Property Administration_PriceListPengirimanMotorDataTable() As DataTable
		Get
			Dim dt As DataTable
			dt = New DataTable("Administration_PriceListPengirimanMotor")
			' Typed columns are added in the same order as the r array indexes below.
			dt.Columns.Add("Id", GetType(Integer))
			dt.Columns.Add("KodePickup", GetType(String))
			dt.Columns.Add("KodeDestinasi", GetType(String))
			dt.Columns.Add("KodeProduk", GetType(String))
			dt.Columns.Add("KodeLayanan", GetType(String))
			dt.Columns.Add("HargaPengiriman", GetType(Decimal))
			dt.Columns.Add("CB", GetType(String))
			dt.Columns.Add("CO", GetType(DateTime))
			dt.Columns.Add("MB", GetType(String))
			dt.Columns.Add("MO", GetType(DateTime))
			Dim oRow As Administration_PriceListPengirimanMotorRow
			For Each oRow In Rows
				' r(9) declares an upper bound of 9, which gives ten slots, one per column in the
				' order added above. Reordering either side shifts values into the wrong columns.
				Dim r(9) As Object
				r(0) = oRow.Id
				r(1) = oRow.KodePickup
				r(2) = oRow.KodeDestinasi
				r(3) = oRow.KodeProduk
				r(4) = oRow.KodeLayanan
				r(5) = oRow.HargaPengiriman
				r(6) = oRow.CB
				r(7) = oRow.CO
				r(8) = oRow.MB
				r(9) = oRow.MO

				dt.Rows.Add(r)
			Next
			' The pair list is rebuilt just before renaming, so the display names always line up
			' with the ten columns created here.
			PrepareNewColName()
			' The table and the name pairs are handed to Common.ReplaceColumnName; for example,
			' KodePickup is paired with "Kode Pickup".
			Return Common.ReplaceColumnName(dt, SubColNameList)
		End Get
	End Property

	Public Sub PrepareNewColName()
		' Clearing first keeps repeated calls from appending a second set of identical pairs.
		SubColNameList.Clear()
		SubColNameList.Add(New SubsColName("Id", "Id"))
		SubColNameList.Add(New SubsColName("KodePickup", "Kode Pickup"))
		SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
		SubColNameList.Add(New SubsColName("KodeProduk", "Kode Produk"))
		SubColNameList.Add(New SubsColName("KodeLayanan", "Kode Layanan"))
		SubColNameList.Add(New SubsColName("HargaPengiriman", "Harga Pengiriman"))
		SubColNameList.Add(New SubsColName("CB", "C B"))
		SubColNameList.Add(New SubsColName("CO", "C O"))
		SubColNameList.Add(New SubsColName("MB", "M B"))
		SubColNameList.Add(New SubsColName("MO", "M O"))
	End Sub
	Public Sub New(ByVal pConnectionString As String)
		' In connection-string mode, each database method opens and closes its own connection.
		ConnectionString = pConnectionString
	End Sub
	''' <summary>
	''' For Sql Transaction Use
	''' </summary>
	''' <param name="pSqlTransaction"></param>
	''' <remarks></remarks>
	Public Sub New(ByRef pSqlTransaction As SqlTrans)
		' Only the reference is stored. The caller owns the connection and the transaction, and no
		' method here closes, commits or rolls them back.
		SqlTransObj = pSqlTransaction
	End Sub
	''' <summary>
	''' Get All Data
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetData() As ExecutionResult
		Dim oReturn As ExecutionResult = New ExecutionResult
		Dim oSqlCommand As SqlCommand = Nothing
		Dim oSqlDataReader As SqlDataReader = Nothing
		' There are two execution paths. One uses a private command on a new connection; the other
		' uses SqlTransObj.SqlCmd, which this code never opens or binds, so it must already carry
		' an open connection and transaction.
		If SqlTransObj Is Nothing Then
			oSqlCommand = New SqlCommand
			oSqlCommand.Connection = New SqlConnection(ConnectionString)
			oSqlCommand.CommandType = CommandType.Text
			oSqlCommand.CommandTimeout = Common.CommandTimeout
			oSqlCommand.CommandText = FAdministration_PriceListPengirimanMotorSA
			' Open sits outside the Try, so a connection failure is thrown to the caller instead
			' of coming back as FAILED.
			oSqlCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListPengirimanMotorSA
		End If


		Try
			If SqlTransObj Is Nothing Then
				' With CloseConnection, closing the reader below also closes this connection.
				oSqlDataReader = oSqlCommand.ExecuteReader(CommandBehaviour)
			Else
				' The shared command keeps parameters from the previous call, so they are cleared
				' even though this query takes none.
				SqlTransObj.SqlCmd.Parameters.Clear()
				oSqlDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' AssignResult replaces Rows with whatever the reader returns and reports whether at
			' least one row came back.
			oReturn.IsHasResult = AssignResult(oSqlDataReader)
			oSqlDataReader.Close()
			oSqlDataReader = Nothing
			' EMPTY versus SUCCESS depends only on the row count; a query error goes to the Catch
			' and becomes FAILED.
			If Rows.Count = 0 Then
				oReturn.Result = RESULTTYPE.EMPTY
			Else
				oReturn.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			' The reader is closed on failure because a connection allows only one open reader at
			' a time without MARS, and a reader left open would block the next command on a shared
			' transaction connection.
			If oSqlDataReader IsNot Nothing Then oSqlDataReader.Close()
			oReturn.MessageException = ex.Message
			oReturn.Result = RESULTTYPE.FAILED
		End Try


		' In a single-line If, the colon joins both statements into the Then part, so the command
		' is closed and disposed only on the non-transaction path. The shared command is left for
		' the caller.
		If SqlTransObj Is Nothing Then oSqlCommand.Connection.Close() : oSqlCommand.Dispose()
		LastExecutionResult = oReturn
		Return oReturn
	End Function
	''' <summary>
	''' Get Data By Key
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetDataByKey(
			ByVal pId As Integer) As ExecutionResult
		Dim oReturn As ExecutionResult = New ExecutionResult
		Dim oSqlCommand As SqlCommand = Nothing
		Dim oSqlDataReader As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			oSqlCommand = New SqlCommand
			oSqlCommand.Connection = New SqlConnection(ConnectionString)
			oSqlCommand.CommandType = CommandType.Text
			oSqlCommand.CommandTimeout = Common.CommandTimeout
			oSqlCommand.CommandText = FAdministration_PriceListPengirimanMotorSK
			oSqlCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListPengirimanMotorSK
		End If

		Try
			If SqlTransObj Is Nothing Then
				' The parameter is added by name and then set by index 0, which works because it
				' is the only parameter.
				oSqlCommand.Parameters.Add("@pId", SqlDbType.Int)
				oSqlCommand.Parameters(0).Value = pId
				oSqlDataReader = oSqlCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(0).Value = pId
				oSqlDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If
			oReturn.IsHasResult = AssignResult(oSqlDataReader)
			oSqlDataReader.Close()
			oSqlDataReader = Nothing
			' A key with no matching row gives EMPTY, not FAILED, and leaves Rows empty.
			If Rows.Count = 0 Then
				oReturn.Result = RESULTTYPE.EMPTY
			Else
				oReturn.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If oSqlDataReader IsNot Nothing Then oSqlDataReader.Close()
			oReturn.MessageException = ex.Message
			oReturn.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then oSqlCommand.Connection.Close() : oSqlCommand.Dispose()
		LastExecutionResult = oReturn
		Return oReturn
	End Function
	''' <summary>
	''' Get Data By Filter
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
		Dim oReturn As ExecutionResult = New ExecutionResult
		Dim oSqlCommand As SqlCommand = Nothing
		Dim oSqlDataReader As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			oSqlCommand = New SqlCommand
			oSqlCommand.Connection = New SqlConnection(ConnectionString)
			oSqlCommand.CommandType = CommandType.Text
			oSqlCommand.CommandTimeout = Common.CommandTimeout
			' Filter becomes the WHERE clause text as given; for example, "[KodeProduk] = 'P1'"
			' gives ... WHERE [KodeProduk] = 'P1'. An empty Filter leaves WHERE with no condition,
			' so execution raises a syntax error and the result is FAILED.
			oSqlCommand.CommandText = String.Format(FAdministration_PriceListPengirimanMotorSAF, Filter)
			oSqlCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PriceListPengirimanMotorSAF, Filter)
		End If

		Try
			If SqlTransObj Is Nothing Then
				oSqlDataReader = oSqlCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				oSqlDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If
			oReturn.IsHasResult = AssignResult(oSqlDataReader)
			oSqlDataReader.Close()
			oSqlDataReader = Nothing
			If Rows.Count = 0 Then
				oReturn.Result = RESULTTYPE.EMPTY
			Else
				oReturn.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If oSqlDataReader IsNot Nothing Then oSqlDataReader.Close()
			oReturn.MessageException = ex.Message
			oReturn.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then oSqlCommand.Connection.Close() : oSqlCommand.Dispose()
		LastExecutionResult = oReturn
		Return oReturn
	End Function
	''' <summary>
	''' Get Data By Filter
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
		Dim oReturn As ExecutionResult = New ExecutionResult
		Dim oSqlCommand As SqlCommand = Nothing
		Dim oSqlDataReader As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			oSqlCommand = New SqlCommand
			oSqlCommand.Connection = New SqlConnection(ConnectionString)
			oSqlCommand.CommandType = CommandType.Text
			oSqlCommand.CommandTimeout = Common.CommandTimeout
			' The format arguments are Filter then NumberOfRows, matching {0} and {1} in the
			' script. A count of 0 is valid SQL, returns no rows and gives EMPTY.
			oSqlCommand.CommandText = String.Format(FAdministration_PriceListPengirimanMotorSAFTOPN, Filter, NumberOfRows)
			oSqlCommand.Connection.Open()

		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PriceListPengirimanMotorSAFTOPN, Filter, NumberOfRows)
		End If

		Try
			If SqlTransObj Is Nothing Then
				oSqlDataReader = oSqlCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				oSqlDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If
			oReturn.IsHasResult = AssignResult(oSqlDataReader)
			oSqlDataReader.Close()
			oSqlDataReader = Nothing
			If Rows.Count = 0 Then
				oReturn.Result = RESULTTYPE.EMPTY
			Else
				oReturn.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If oSqlDataReader IsNot Nothing Then oSqlDataReader.Close()
			oReturn.MessageException = ex.Message
			oReturn.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then oSqlCommand.Connection.Close() : oSqlCommand.Dispose()
		LastExecutionResult = oReturn
		Return oReturn
	End Function
	''' <summary>
	''' Insert To [Administration_PriceListPengirimanMotor]
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function Insert(
		ByVal pKodePickup As Object, 
		ByVal pKodeDestinasi As Object, 
		ByVal pKodeProduk As Object, 
		ByVal pKodeLayanan As Object, 
		ByVal pHargaPengiriman As Object, 
		ByVal pCB As Object, 
		ByVal pCO As Object, 
		ByVal pMB As Object, 
		ByVal pMO As Object) As ExecutionResult

		Dim oReturn As ExecutionResult = New ExecutionResult
		Dim oSqlCommand As SqlCommand = Nothing
		Dim oSqlDataReader As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			oSqlCommand = New SqlCommand
			oSqlCommand.Connection = New SqlConnection(ConnectionString)
			oSqlCommand.CommandType = CommandType.Text
			oSqlCommand.CommandTimeout = Common.CommandTimeout
			oSqlCommand.CommandText = FAdministration_PriceListPengirimanMotorI
			oSqlCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListPengirimanMotorI
		End If

		Try
			If SqlTransObj Is Nothing Then
				' Parameters are added in the order that the index assignments assume, 0 to 8.
				' Inserting a new one in the middle would shift every later index.
				oSqlCommand.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
				' IIf turns Nothing into DBNull.Value so the column is stored as NULL. IIf
				' evaluates both arms, which is harmless here because neither arm has side
				' effects.
				oSqlCommand.Parameters(0).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
				oSqlCommand.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
				oSqlCommand.Parameters(1).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
				oSqlCommand.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
				oSqlCommand.Parameters(2).Value = IIf(pKodeProduk Is Nothing, DBNull.Value, pKodeProduk)
				oSqlCommand.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
				oSqlCommand.Parameters(3).Value = IIf(pKodeLayanan Is Nothing, DBNull.Value, pKodeLayanan)
				oSqlCommand.Parameters.Add("@pHargaPengiriman", SqlDbType.Decimal)
				oSqlCommand.Parameters(4).Value = IIf(pHargaPengiriman Is Nothing, DBNull.Value, pHargaPengiriman)
				oSqlCommand.Parameters.Add("@pCB", SqlDbType.VarChar)
				oSqlCommand.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				oSqlCommand.Parameters.Add("@pCO", SqlDbType.DateTime)
				oSqlCommand.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				oSqlCommand.Parameters.Add("@pMB", SqlDbType.VarChar)
				oSqlCommand.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				oSqlCommand.Parameters.Add("@pMO", SqlDbType.DateTime)
				oSqlCommand.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				oSqlDataReader = oSqlCommand.ExecuteReader(CommandBehaviour)
			Else
				' Clearing before re-adding keeps parameter names left from an earlier call on the
				' shared command from colliding with these.
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeProduk Is Nothing, DBNull.Value, pKodeProduk)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pKodeLayanan Is Nothing, DBNull.Value, pKodeLayanan)
				SqlTransObj.SqlCmd.Parameters.Add("@pHargaPengiriman", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pHargaPengiriman Is Nothing, DBNull.Value, pHargaPengiriman)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				oSqlDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' The batch's trailing SELECT returns the inserted row, so a normal insert sets
			' IsHasResult to True and Row then exposes the new Id.
			oReturn.IsHasResult = AssignResult(oSqlDataReader)
			oSqlDataReader.Close()
			oSqlDataReader = Nothing
			' SUCCESS is set whenever no exception occurred, regardless of IsHasResult.
			oReturn.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If oSqlDataReader IsNot Nothing Then oSqlDataReader.Close()
			oReturn.MessageException = ex.Message
			oReturn.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then oSqlCommand.Connection.Close() : oSqlCommand.Dispose()
		LastExecutionResult = oReturn
		Return oReturn
	End Function
	''' <summary>
	''' Delete Data By Key
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function DeleteByKey(
			ByVal pId As Integer) As ExecutionResult
		Dim oReturn As ExecutionResult = New ExecutionResult
		Dim oSqlCommand As SqlCommand = Nothing
		Dim oSqlDataReader As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			oSqlCommand = New SqlCommand
			oSqlCommand.Connection = New SqlConnection(ConnectionString)
			oSqlCommand.CommandType = CommandType.Text
			oSqlCommand.CommandTimeout = Common.CommandTimeout
			oSqlCommand.CommandText = FAdministration_PriceListPengirimanMotorD
			oSqlCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListPengirimanMotorD
		End If

		Try
			If SqlTransObj Is Nothing Then
				oSqlCommand.Parameters.Add("@pId", SqlDbType.Int)
				oSqlCommand.Parameters(0).Value = pId
				oSqlDataReader = oSqlCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(0).Value = pId
				oSqlDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' Rows receives the row read before the delete. IsHasResult False means no row had
			' that Id, yet the result is still SUCCESS.
			oReturn.IsHasResult = AssignResult(oSqlDataReader)
			oSqlDataReader.Close()
			oSqlDataReader = Nothing
			oReturn.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If oSqlDataReader IsNot Nothing Then oSqlDataReader.Close()
			oReturn.MessageException = ex.Message
			oReturn.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then oSqlCommand.Connection.Close() : oSqlCommand.Dispose()
		LastExecutionResult = oReturn
		Return oReturn
	End Function
	''' <summary>
	''' Delete Data Filter
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
		Dim oReturn As ExecutionResult = New ExecutionResult
		Dim oSqlCommand As SqlCommand = Nothing
		Dim oSqlDataReader As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			oSqlCommand = New SqlCommand
			oSqlCommand.Connection = New SqlConnection(ConnectionString)
			oSqlCommand.CommandType = CommandType.Text
			oSqlCommand.CommandTimeout = Common.CommandTimeout
			' The same Filter fills both {0} slots, for example "[KodeLayanan] = 'L1'" in both the
			' SELECT and the DELETE.
			oSqlCommand.CommandText = String.Format(FAdministration_PriceListPengirimanMotorDF, Filter)
			oSqlCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PriceListPengirimanMotorDF, Filter)
		End If

		Try
			If SqlTransObj Is Nothing Then
				oSqlDataReader = oSqlCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				oSqlDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' Afterwards Rows lists every row the condition matched, so its count equals the
			' number of rows removed.
			oReturn.IsHasResult = AssignResult(oSqlDataReader)
			oSqlDataReader.Close()
			oSqlDataReader = Nothing
			oReturn.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If oSqlDataReader IsNot Nothing Then oSqlDataReader.Close()
			oReturn.MessageException = ex.Message
			oReturn.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then oSqlCommand.Connection.Close() : oSqlCommand.Dispose()
		LastExecutionResult = oReturn
		Return oReturn
	End Function
	''' <summary>
	''' Truncate Table [Administration_PriceListPengirimanMotor]
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function Truncate() As ExecutionResult
		Dim oReturn As ExecutionResult = New ExecutionResult
		Dim oSqlCommand As SqlCommand = Nothing
		Dim oSqlDataReader As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			oSqlCommand = New SqlCommand
			oSqlCommand.Connection = New SqlConnection(ConnectionString)
			oSqlCommand.CommandType = CommandType.Text
			oSqlCommand.CommandTimeout = Common.CommandTimeout
			' TRUNCATE returns no result set, yet it still runs through ExecuteReader like the
			' other scripts.
			oSqlCommand.CommandText = FAdministration_PriceListPengirimanMotorT
			oSqlCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListPengirimanMotorT
		End If

		Try
			If SqlTransObj Is Nothing Then
				oSqlDataReader = oSqlCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				oSqlDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' With nothing to read, AssignResult only empties Rows, so IsHasResult is False even
			' though the table was cleared.
			oReturn.IsHasResult = AssignResult(oSqlDataReader)
			oSqlDataReader.Close()
			oSqlDataReader = Nothing
			oReturn.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If oSqlDataReader IsNot Nothing Then oSqlDataReader.Close()
			oReturn.MessageException = ex.Message
			oReturn.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then oSqlCommand.Connection.Close() : oSqlCommand.Dispose()
		LastExecutionResult = oReturn
		Return oReturn
	End Function
	''' <summary>
	''' Query Data For Update Purpose
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function BeginUpdate(
			ByVal pId As Integer) As ExecutionResult
 		' The key is stored before the query, so a later Update targets it even if this lookup
 		' finds no row.
 		pkId = pId
		Dim oReturn As ExecutionResult = New ExecutionResult
		Dim oSqlCommand As SqlCommand = Nothing
		Dim oSqlDataReader As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			oSqlCommand = New SqlCommand
			oSqlCommand.Connection = New SqlConnection(ConnectionString)
			oSqlCommand.CommandType = CommandType.Text
			oSqlCommand.CommandTimeout = Common.CommandTimeout
			oSqlCommand.CommandText = FAdministration_PriceListPengirimanMotorSK
			oSqlCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListPengirimanMotorSK
		End If

		Try
			If SqlTransObj Is Nothing Then
				oSqlCommand.Parameters.Add("@pId", SqlDbType.Int)
				oSqlCommand.Parameters(0).Value = pId
				oSqlDataReader = oSqlCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(0).Value = pId
				oSqlDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If

			' Rows is emptied but not refilled here; the row goes into UpdateRow instead, so Row
			' has nothing to return until another query runs.
			Rows.Clear()
			' A fresh object means that when no row matches, UpdateRow carries default values
			' rather than a previous record.
			UpdateRow = New Administration_PriceListPengirimanMotorRow
			' Starts at EMPTY and switches to SUCCESS only inside the loop, so a missing key
			' reports EMPTY.
			oReturn.Result = RESULTTYPE.EMPTY
			' Each row read overwrites the same fields, so only the last row read remains in
			' UpdateRow.
			While oSqlDataReader.Read
				If oSqlDataReader.IsDBNull(0) Then
					UpdateRow.Id = 0
				Else
					UpdateRow.Id = oSqlDataReader(0)
				End If
				UpdateRow.KodePickup = IIf(oSqlDataReader.IsDBNull(1), Nothing, oSqlDataReader(1))
				UpdateRow.KodeDestinasi = IIf(oSqlDataReader.IsDBNull(2), Nothing, oSqlDataReader(2))
				UpdateRow.KodeProduk = IIf(oSqlDataReader.IsDBNull(3), Nothing, oSqlDataReader(3))
				UpdateRow.KodeLayanan = IIf(oSqlDataReader.IsDBNull(4), Nothing, oSqlDataReader(4))
				If oSqlDataReader.IsDBNull(5) Then
					UpdateRow.HargaPengiriman = Nothing
				Else
					' CDbl converts the column value to Double before it is assigned to the row
					' field; NULL is handled separately above.
					UpdateRow.HargaPengiriman = CDbl(oSqlDataReader(5))
				End If
				UpdateRow.CB = IIf(oSqlDataReader.IsDBNull(6), Nothing, oSqlDataReader(6))
				UpdateRow.CO = IIf(oSqlDataReader.IsDBNull(7), Nothing, oSqlDataReader(7))
				UpdateRow.MB = IIf(oSqlDataReader.IsDBNull(8), Nothing, oSqlDataReader(8))
				UpdateRow.MO = IIf(oSqlDataReader.IsDBNull(9), Nothing, oSqlDataReader(9))
				oReturn.Result = RESULTTYPE.SUCCESS
			End While
			oSqlDataReader.Close()
			oSqlDataReader = Nothing
		Catch ex As Exception
			If oSqlDataReader IsNot Nothing Then oSqlDataReader.Close()
			oReturn.MessageException = ex.Message
			oReturn.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then oSqlCommand.Connection.Close() : oSqlCommand.Dispose()
		LastExecutionResult = oReturn
		Return oReturn
	End Function

	''' <summary>
	''' Update Data [Administration_PriceListPengirimanMotor]
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function Update() As ExecutionResult
		' Comparing an Integer to Nothing compares it to 0. Update therefore skips the database
		' and returns a new ExecutionResult, without touching LastExecutionResult, when
		' BeginUpdate was never called or was given 0.
		If pkId = Nothing Then
			Return (New ExecutionResult)
		Else
			Dim oReturn As ExecutionResult = New ExecutionResult
			Dim oSqlCommand As SqlCommand = Nothing
			Dim oSqlDataReader As SqlDataReader = Nothing
			If SqlTransObj Is Nothing Then
				oSqlCommand = New SqlCommand
				oSqlCommand.Connection = New SqlConnection(ConnectionString)
				oSqlCommand.CommandType = CommandType.Text
				oSqlCommand.CommandTimeout = Common.CommandTimeout
				oSqlCommand.CommandText = FAdministration_PriceListPengirimanMotorU
				oSqlCommand.Connection.Open()
			Else
				SqlTransObj.SqlCmd.CommandType = CommandType.Text
				SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
				SqlTransObj.SqlCmd.CommandText = FAdministration_PriceListPengirimanMotorU
			End If

			Try
				If SqlTransObj Is Nothing Then
					GetDataByKey(pkId)
					' @pkId carries the key saved by BeginUpdate; the UPDATE and the SELECT that
					' follows both filter on it.
					oSqlCommand.Parameters.Add("@pkId", SqlDbType.Int)
					oSqlCommand.Parameters(0).Value = pkId
					oSqlCommand.Parameters.Add("@ppkId", SqlDbType.Int)
					oSqlCommand.Parameters(1).Value =  UpdateRow.Id
					oSqlCommand.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
					' Every column is written from UpdateRow, so a text field left as Nothing
					' becomes NULL in the table rather than keeping its old value.
					oSqlCommand.Parameters(2).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
					oSqlCommand.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
					oSqlCommand.Parameters(3).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
					oSqlCommand.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
					oSqlCommand.Parameters(4).Value = IIf(UpdateRow.KodeProduk Is Nothing, DBNull.Value, UpdateRow.KodeProduk)
					oSqlCommand.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
					oSqlCommand.Parameters(5).Value = IIf(UpdateRow.KodeLayanan Is Nothing, DBNull.Value, UpdateRow.KodeLayanan)
					oSqlCommand.Parameters.Add("@pHargaPengiriman", SqlDbType.Decimal)
					oSqlCommand.Parameters(6).Value = IIf(UpdateRow.HargaPengiriman Is Nothing, DBNull.Value, UpdateRow.HargaPengiriman)
					oSqlCommand.Parameters.Add("@pCB", SqlDbType.VarChar)
					oSqlCommand.Parameters(7).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
					oSqlCommand.Parameters.Add("@pCO", SqlDbType.DateTime)
					oSqlCommand.Parameters(8).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
					oSqlCommand.Parameters.Add("@pMB", SqlDbType.VarChar)
					oSqlCommand.Parameters(9).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
					oSqlCommand.Parameters.Add("@pMO", SqlDbType.DateTime)
					oSqlCommand.Parameters(10).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
					oSqlDataReader = oSqlCommand.ExecuteReader(CommandBehaviour)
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
					SqlTransObj.SqlCmd.Parameters.Add("@pHargaPengiriman", SqlDbType.Decimal)
					SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.HargaPengiriman Is Nothing, DBNull.Value, UpdateRow.HargaPengiriman)
					SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
					SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
					SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
					SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
					SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
					SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
					SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
					SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
					oSqlDataReader = SqlTransObj.SqlCmd.ExecuteReader
				End If
				' The SELECT after the UPDATE returns the stored row, so Rows reflects the saved
				' values. IsHasResult is False if no row has that key.
				oReturn.IsHasResult = AssignResult(oSqlDataReader)
				oSqlDataReader.Close()
				oSqlDataReader = Nothing
				oReturn.Result = RESULTTYPE.SUCCESS
			Catch ex As Exception
				If oSqlDataReader IsNot Nothing Then oSqlDataReader.Close()
				oReturn.MessageException = ex.Message
				oReturn.Result = RESULTTYPE.FAILED
			End Try

			If SqlTransObj Is Nothing Then oSqlCommand.Connection.Close() : oSqlCommand.Dispose()
			LastExecutionResult = oReturn
			Return oReturn	
		End If
	End Function
	''' <summary>
	''' Update Data With Custom Filter And Update String
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function UpdateFilter(
			ByVal Filter As String,
			ByVal SetValues As String) As ExecutionResult
		Dim oReturn As ExecutionResult = New ExecutionResult
		Dim oSqlCommand As SqlCommand = Nothing
		Dim oSqlDataReader As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			oSqlCommand = New SqlCommand
			oSqlCommand.Connection = New SqlConnection(ConnectionString)
			oSqlCommand.CommandType = CommandType.Text
			oSqlCommand.CommandTimeout = Common.CommandTimeout
			' Filter fills both WHERE clauses and SetValues fills the SET list. For example,
			' Filter "[KodeProduk] = 'P1'" with SetValues "[HargaPengiriman] = 5000" gives ...
			' WHERE [KodeProduk] = 'P1'; UPDATE ... SET [HargaPengiriman] = 5000 WHERE
			' [KodeProduk] = 'P1'.
			oSqlCommand.CommandText = String.Format(FAdministration_PriceListPengirimanMotorUF, Filter, SetValues)
			oSqlCommand.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PriceListPengirimanMotorUF, Filter, SetValues)
		End If

		Try
			If SqlTransObj Is Nothing Then
				oSqlDataReader = oSqlCommand.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				oSqlDataReader = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' Rows holds the matched rows with their values from before the update, because the
			' SELECT runs first in the batch.
			oReturn.IsHasResult = AssignResult(oSqlDataReader)
			oSqlDataReader.Close()
			oSqlDataReader = Nothing
			oReturn.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If oSqlDataReader IsNot Nothing Then oSqlDataReader.Close()
			oReturn.MessageException = ex.Message
			oReturn.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then oSqlCommand.Connection.Close() : oSqlCommand.Dispose()
		LastExecutionResult = oReturn
		Return oReturn
	End Function
  
 	''' <summary>
	''' Bulk Insert To Database
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function BulkInsert() As ExecutionResult
		Dim oReturn As ExecutionResult = New ExecutionResult
		Try
			Dim dt As DataTable
			dt = New DataTable("Administration_PriceListPengirimanMotor")
			' Columns added without a type are String columns, and SqlBulkCopy converts the values
			' to the destination column types when it writes.
			dt.Columns.Add("Id")
			dt.Columns.Add("KodePickup")
			dt.Columns.Add("KodeDestinasi")
			dt.Columns.Add("KodeProduk")
			dt.Columns.Add("KodeLayanan")
			dt.Columns.Add("HargaPengiriman")
			dt.Columns.Add("CB")
			dt.Columns.Add("CO")
			dt.Columns.Add("MB")
			dt.Columns.Add("MO")
			Dim oRow As Administration_PriceListPengirimanMotorRow
			For Each oRow In InsertRow
				' With no column mappings set, SqlBulkCopy matches source and destination columns
				' by position, so RowArray must supply its values in this column order.
				dt.Rows.Add(oRow.RowArray)
			Next
			If SqlTransObj Is Nothing Then
				Using oSqlConnection As New SqlConnection(ConnectionString)
					oSqlConnection.Open()
					' The per-call connection is opened inside Using blocks, so it is closed and
					' disposed even when WriteToServer throws.
					Using oSqlBulkCopy As New SqlBulkCopy(oSqlConnection)
						' Without SqlBulkCopyOptions.KeepIdentity, an identity column in the
						' destination gets server-assigned values, and any Id values in the rows
						' are not used for it.
						oSqlBulkCopy.DestinationTableName = "Administration_PriceListPengirimanMotor"
						oSqlBulkCopy.WriteToServer(dt)
					End Using
					dt.Dispose()
					oReturn.Result = RESULTTYPE.SUCCESS
				End Using
			Else
				' In transaction mode the copy is enlisted in SqlTrn on SqlCon, so it commits or
				' rolls back with the caller's other work.
				Using oSqlBulkCopy As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
					oSqlBulkCopy.DestinationTableName = "Administration_PriceListPengirimanMotor"
					oSqlBulkCopy.WriteToServer(dt)
				End Using
				dt.Dispose()
				oReturn.Result = RESULTTYPE.SUCCESS
			End If
			' This line is reached only when the copy finished, so after a failure InsertRow still
			' holds the rows for another attempt.
			InsertRow.Clear()
		Catch ex As Exception
			oReturn.MessageException = ex.Message
			oReturn.Result = RESULTTYPE.FAILED
		End Try

		LastExecutionResult = oReturn
		Return oReturn
	End Function

	''' <summary>
	''' Check Row Availabilty
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function IsKeyAvailable(
			ByVal pId As Integer) As Boolean
		Try
			' The lookup replaces Rows as a side effect, so a caller holding results from an
			' earlier query loses them.
			Dim oResult As ExecutionResult = GetDataByKey(pId)
			' Returns True only when GetDataByKey set IsHasResult to True, which means at least
			' one row with that Id was read.
			If oResult.IsHasResult = True Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			' Throw without an argument rethrows with the original stack trace, for example a
			' connection failure from the Open call in GetDataByKey.
			Throw
		End Try
	End Function
	''' <summary>
	''' Assign SQLDataReader to one element of List(Of Administration_PriceListPengirimanMotorRow)
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
		' Clearing first makes Rows reflect only this reader, and an empty reader leaves it empty.
		Rows.Clear()
		' Only the first result set is read. In each script here, the SELECT is the only statement
		' that returns rows, so it is the set consumed even when an UPDATE runs before it.
		While Dr.Read
			Dim row As Administration_PriceListPengirimanMotorRow = New Administration_PriceListPengirimanMotorRow
			' A NULL Id becomes 0 rather than Nothing.
			If Dr.IsDBNull(0) Then
				row.Id = 0
			Else
				row.Id = Dr(0)
			End If
			' IIf evaluates both branches, so Dr(1) is read even for NULL. It yields DBNull.Value
			' without error, and that value is discarded.
			row.KodePickup = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
			row.KodeDestinasi = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
			row.KodeProduk = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
			row.KodeLayanan = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
			If Dr.IsDBNull(5) Then
				row.HargaPengiriman = Nothing
			Else
				' The decimal column value is converted with CDbl before it is stored in the row.
				row.HargaPengiriman = CDbl(Dr(5))
			End If
			row.CB = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
			row.CO = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
			row.MB = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
			row.MO = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
			Rows.Add(row)
		End While
		' The Boolean feeds IsHasResult in the callers and is True as soon as one row was read.
		If Rows.Count > 0 Then
			Return True
		Else
			Return False
		End If
	End Function
End Class
