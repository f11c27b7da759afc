Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient


''' <summary>
''' Wraps the ViewPerjalanan table with SQL Server reads and writes, keeps the rows it last read in
''' Rows, and records the outcome of each call in LastExecutionResult. Each method that runs SQL
''' either opens its own SqlConnection from ConnectionString and closes it before returning, or,
''' when built with a SqlTrans, reuses that object's SqlCmd (BulkInsert uses its SqlCon and SqlTrn)
''' and opens and closes nothing. Most methods that get a reader hand it to AssignResult, which
''' clears Rows and refills it from the 30 columns by ordinal position; BeginUpdate copies into
''' UpdateRow instead. Update sends the values held in UpdateRow, BulkInsert sends the rows queued
''' in InsertRow, and ViewPerjalananDataTable turns Rows into a DataTable with spaced column
''' headings.
''' </summary>
Public Class ViewPerjalanan
	#Region "Table View"
	''' <summary>
	''' Used only by the constructor that takes a string, and only on the paths where SqlTransObj is
	''' Nothing; an instance built around a SqlTrans leaves it empty and never reads it.
	''' </summary>
	Public ConnectionString As String = ""
	''' <summary>
	''' Passed to ExecuteReader only on the own-connection path. With CloseConnection, closing the
	''' reader also closes the connection, so the later explicit Connection.Close finds it already
	''' closed. A caller may change this public field, but the transaction path ignores it.
	''' </summary>
	Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
	''' <summary>
	''' Replaced at the end of every method that runs SQL, whether it succeeded or failed, so it
	''' always describes the most recent call. It is not the same object the caller got back from an
	''' earlier call.
	''' </summary>
	Public LastExecutionResult As ExecutionResult = New ExecutionResult
	''' <summary>
	''' Shared output of every reader-based method. AssignResult clears it before reading, so each
	''' call replaces the previous contents rather than adding to them, even for delete, truncate
	''' and update calls.
	''' </summary>
	Public Rows As List(Of ViewPerjalananRow) = New List(Of ViewPerjalananRow)
	''' <summary>
	''' Single row whose fields Update sends as the 30 parameter values. BeginUpdate fills it from a
	''' query, and a caller can also set its fields directly before calling Update.
	''' </summary>
	Public UpdateRow As ViewPerjalananRow = New ViewPerjalananRow
	''' <summary>
	''' Queue of rows that BulkInsert writes in one SqlBulkCopy pass. Callers add to it, and
	''' BulkInsert empties it only after a successful write.
	''' </summary>
	Public InsertRow As List(Of ViewPerjalananRow) = New List(Of ViewPerjalananRow)
	''' <summary>
	''' Filled by PrepareNewColName with pairs of raw column names and spaced headings, then handed
	''' to Common.ReplaceColumnName when the DataTable property is read.
	''' </summary>
	Private SubColNameList As List(Of RensaTix.SubsColName) = New List(Of RensaTix.SubsColName)
	''' <summary>
	''' Set only by the SqlTrans constructor. Every method tests it for Nothing to choose between
	''' opening its own connection and reusing the shared command.
	''' </summary>
	Private SqlTransObj As SqlTrans
	''' <summary>
	''' The column order here is the contract that AssignResult and BeginUpdate rely on, because
	''' they read by ordinal 0 to 29. Adding, removing or reordering a column means changing those
	''' readers and the DataTable builder to match.
	''' </summary>
	Private FViewPerjalananSA As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay] FROM [ViewPerjalanan];"
	''' <summary>
	''' {0} is replaced with the caller's filter text exactly as given, so the filter must be a
	''' complete SQL condition with column names and quoted literals.
	''' </summary>
	Private FViewPerjalananSAF As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay] FROM [ViewPerjalanan] WHERE {0};"
	''' <summary>
	''' {1} takes the row count and {0} the filter, the reverse of the order in which String.Format
	''' receives them in GetDataFilterTopN.
	''' </summary>
	Private FViewPerjalananSAFTOPN As String = "SELECT TOP {1} [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay] FROM [ViewPerjalanan] WHERE {0};"
	''' <summary>
	''' Same column list as FViewPerjalananSA with a WHERE clause and no placeholder. GetDataByKey
	''' and BeginUpdate run it exactly as written, and Update and IsKeyAvailable reach it through
	''' GetDataByKey.
	''' </summary>
	Private FViewPerjalananSK As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay] FROM [ViewPerjalanan] WHERE ;"
	Private FViewPerjalananI As String = "INSERT INTO [ViewPerjalanan] ([KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay]) VALUES (@pKodePerjalanan, @pKodeRute, @pKodeBus, @pKodeDriver, @pKodeDriver2, @pKodeKenek, @pWaktuKeberangkatan, @pWaktuSampai, @pCatatan, @pCB, @pCO, @pMB, @pMO, @pNamaSupir, @pNamaKenek, @pServiceRoute, @pHarga, @pDiskon, @pNoPlatKendaraan, @pStatus, @pKodeRestoran, @pWaktuTibaRestoran, @pKodeJadwalRute, @pOrigin, @pOriginRegion, @pDestination, @pDestinationRegion, @pKodeDestinasi, @pWaktuSampaiRestoranCirebon, @pNextDay); SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay] FROM [ViewPerjalanan] WHERE ;"
	''' <summary>
	''' Select-then-delete batch that DeleteByKey runs exactly as written. Because the SELECT runs
	''' first, the reader sees the row data before the DELETE statement executes.
	''' </summary>
	Private FViewPerjalananD As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay] FROM [ViewPerjalanan] WHERE ; DELETE FROM [ViewPerjalanan] WHERE ;"
	''' <summary>
	''' {0} appears twice, so one filter drives both statements. For example, a filter of "[KodeBus]
	''' = 'B01'" gives "SELECT ... WHERE [KodeBus] = 'B01'; DELETE FROM [ViewPerjalanan] WHERE
	''' [KodeBus] = 'B01';".
	''' </summary>
	Private FViewPerjalananDF As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay] FROM [ViewPerjalanan] WHERE {0}; DELETE FROM [ViewPerjalanan] WHERE {0};"
	''' <summary>
	''' Returns no result set, so a reader over it yields no rows.
	''' </summary>
	Private FViewPerjalananT As String = "TRUNCATE TABLE [ViewPerjalanan];"
	Private FViewPerjalananU As String = "UPDATE [ViewPerjalanan] SET [KodePerjalanan] = @pKodePerjalanan, [KodeRute] = @pKodeRute, [KodeBus] = @pKodeBus, [KodeDriver] = @pKodeDriver, [KodeDriver2] = @pKodeDriver2, [KodeKenek] = @pKodeKenek, [WaktuKeberangkatan] = @pWaktuKeberangkatan, [WaktuSampai] = @pWaktuSampai, [Catatan] = @pCatatan, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [NamaSupir] = @pNamaSupir, [NamaKenek] = @pNamaKenek, [ServiceRoute] = @pServiceRoute, [Harga] = @pHarga, [Diskon] = @pDiskon, [NoPlatKendaraan] = @pNoPlatKendaraan, [Status] = @pStatus, [KodeRestoran] = @pKodeRestoran, [WaktuTibaRestoran] = @pWaktuTibaRestoran, [KodeJadwalRute] = @pKodeJadwalRute, [Origin] = @pOrigin, [OriginRegion] = @pOriginRegion, [Destination] = @pDestination, [DestinationRegion] = @pDestinationRegion, [KodeDestinasi] = @pKodeDestinasi, [WaktuSampaiRestoranCirebon] = @pWaktuSampaiRestoranCirebon, [NextDay] = @pNextDay WHERE ; SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay] FROM [ViewPerjalanan] WHERE ;"
	''' <summary>
	''' {0} is the filter used by both the SELECT and the UPDATE, and {1} is the raw SET list. The
	''' SELECT runs first, so it returns values from before the update.
	''' </summary>
	Private FViewPerjalananUF As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay] FROM [ViewPerjalanan] WHERE {0}; UPDATE [ViewPerjalanan] SET {1} WHERE {0};"

	#Region "Property"
	''' <summary>
	''' Returns Rows(0) with no check. Call it only after a read has left RowCount at 1 or more; on
	''' an empty list the List indexer throws ArgumentOutOfRangeException.
	''' </summary>
	Public ReadOnly Property Row() As ViewPerjalananRow
		Get
			Return Rows(0)
		End Get
	End Property
	''' <summary>
	''' Reflects whatever the last reader-based call left in Rows. It is 0 after Truncate and
	''' BeginUpdate, which leave Rows empty.
	''' </summary>
	Public ReadOnly Property RowCount() As Integer
		Get
			Return Rows.Count
		End Get
	End Property
	
	''' <summary>
	''' A new DataTable is built from Rows on every read of this property. Later changes to the
	''' table therefore do not flow back into Rows, and reading the property twice gives two
	''' separate tables.
	''' </summary>
	Public ReadOnly Property ViewPerjalananDataTable() As DataTable
		Get
			Dim DT as DataTable = New DataTable("ViewPerjalanan")
			DT.Columns.Add("KodePerjalanan", GetType(String))
			DT.Columns.Add("KodeRute", GetType(String))
			DT.Columns.Add("KodeBus", GetType(String))
			DT.Columns.Add("KodeDriver", GetType(String))
			DT.Columns.Add("KodeDriver2", GetType(String))
			DT.Columns.Add("KodeKenek", GetType(String))
			DT.Columns.Add("WaktuKeberangkatan", GetType(DateTime))
			DT.Columns.Add("WaktuSampai", GetType(DateTime))
			DT.Columns.Add("Catatan", GetType(String))
			DT.Columns.Add("CB", GetType(String))
			DT.Columns.Add("CO", GetType(DateTime))
			DT.Columns.Add("MB", GetType(String))
			DT.Columns.Add("MO", GetType(DateTime))
			DT.Columns.Add("NamaSupir", GetType(String))
			DT.Columns.Add("NamaKenek", GetType(String))
			DT.Columns.Add("ServiceRoute", GetType(String))
			DT.Columns.Add("Harga", GetType(Decimal))
			DT.Columns.Add("Diskon", GetType(Decimal))
			DT.Columns.Add("NoPlatKendaraan", GetType(String))
			DT.Columns.Add("Status", GetType(String))
			DT.Columns.Add("KodeRestoran", GetType(String))
			DT.Columns.Add("WaktuTibaRestoran", GetType(DateTime))
			DT.Columns.Add("KodeJadwalRute", GetType(String))
			DT.Columns.Add("Origin", GetType(String))
			DT.Columns.Add("OriginRegion", GetType(String))
			DT.Columns.Add("Destination", GetType(String))
			DT.Columns.Add("DestinationRegion", GetType(String))
			DT.Columns.Add("KodeDestinasi", GetType(String))
			DT.Columns.Add("WaktuSampaiRestoranCirebon", GetType(String))
			DT.Columns.Add("NextDay", GetType(String))
			' Each row becomes an Object array whose slot order must match the column order added
			' above. DataRowCollection.Add assigns values by position, not by name.
			For Each R as ViewPerjalananRow In Me.Rows
				' In VB an upper bound of 29 gives 30 slots, indexed 0 to 29, one per column.
				Dim NewRow As Object() = new Object(29){}
				NewRow(0) = R.KodePerjalanan
					NewRow(1) = R.KodeRute
					NewRow(2) = R.KodeBus
					NewRow(3) = R.KodeDriver
					NewRow(4) = R.KodeDriver2
					NewRow(5) = R.KodeKenek
					NewRow(6) = R.WaktuKeberangkatan
					NewRow(7) = R.WaktuSampai
					NewRow(8) = R.Catatan
					NewRow(9) = R.CB
					NewRow(10) = R.CO
					NewRow(11) = R.MB
					NewRow(12) = R.MO
					NewRow(13) = R.NamaSupir
					NewRow(14) = R.NamaKenek
					NewRow(15) = R.ServiceRoute
					NewRow(16) = R.Harga
					NewRow(17) = R.Diskon
					NewRow(18) = R.NoPlatKendaraan
					NewRow(19) = R.Status
					NewRow(20) = R.KodeRestoran
					NewRow(21) = R.WaktuTibaRestoran
					NewRow(22) = R.KodeJadwalRute
					NewRow(23) = R.Origin
					NewRow(24) = R.OriginRegion
					NewRow(25) = R.Destination
					NewRow(26) = R.DestinationRegion
					NewRow(27) = R.KodeDestinasi
					NewRow(28) = R.WaktuSampaiRestoranCirebon
					NewRow(29) = R.NextDay
				DT.Rows.Add(NewRow)
			Next
			' The rename list is rebuilt on each read, so the property never depends on
			' PrepareNewColName having been called earlier.
			PrepareNewColName()
			Return Common.ReplaceColumnName(DT, SubColNameList)
		End Get
	End Property

	''' <summary>
	''' Each pair maps a raw column name to a heading with spaces between word parts, for example
	''' "NoPlatKendaraan" to "No Plat Kendaraan". A new column needs its pair added here to get a
	''' spaced heading.
	''' </summary>
	Public Sub PrepareNewColName()
		' Clearing first keeps repeated calls from stacking duplicate pairs in the shared list.
		SubColNameList.Clear()
		SubColNameList.Add(New SubsColName("KodePerjalanan", "Kode Perjalanan"))
		SubColNameList.Add(New SubsColName("KodeRute", "Kode Rute"))
		SubColNameList.Add(New SubsColName("KodeBus", "Kode Bus"))
		SubColNameList.Add(New SubsColName("KodeDriver", "Kode Driver"))
		SubColNameList.Add(New SubsColName("KodeDriver2", "Kode Driver2"))
		SubColNameList.Add(New SubsColName("KodeKenek", "Kode Kenek"))
		SubColNameList.Add(New SubsColName("WaktuKeberangkatan", "Waktu Keberangkatan"))
		SubColNameList.Add(New SubsColName("WaktuSampai", "Waktu Sampai"))
		SubColNameList.Add(New SubsColName("Catatan", "Catatan"))
		SubColNameList.Add(New SubsColName("CB", "C B"))
		SubColNameList.Add(New SubsColName("CO", "C O"))
		SubColNameList.Add(New SubsColName("MB", "M B"))
		SubColNameList.Add(New SubsColName("MO", "M O"))
		SubColNameList.Add(New SubsColName("NamaSupir", "Nama Supir"))
		SubColNameList.Add(New SubsColName("NamaKenek", "Nama Kenek"))
		SubColNameList.Add(New SubsColName("ServiceRoute", "Service Route"))
		SubColNameList.Add(New SubsColName("Harga", "Harga"))
		SubColNameList.Add(New SubsColName("Diskon", "Diskon"))
		SubColNameList.Add(New SubsColName("NoPlatKendaraan", "No Plat Kendaraan"))
		SubColNameList.Add(New SubsColName("Status", "Status"))
		SubColNameList.Add(New SubsColName("KodeRestoran", "Kode Restoran"))
		SubColNameList.Add(New SubsColName("WaktuTibaRestoran", "Waktu Tiba Restoran"))
		SubColNameList.Add(New SubsColName("KodeJadwalRute", "Kode Jadwal Rute"))
		SubColNameList.Add(New SubsColName("Origin", "Origin"))
		SubColNameList.Add(New SubsColName("OriginRegion", "Origin Region"))
		SubColNameList.Add(New SubsColName("Destination", "Destination"))
		SubColNameList.Add(New SubsColName("DestinationRegion", "Destination Region"))
		SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
		SubColNameList.Add(New SubsColName("WaktuSampaiRestoranCirebon", "Waktu Sampai Restoran Cirebon"))
		SubColNameList.Add(New SubsColName("NextDay", "Next Day"))
	End Sub
	#End Region

	#Region "Constructor"
	''' <summary>
	''' Builds an instance that opens, uses and closes its own connection on every call. SqlTransObj
	''' stays Nothing, which selects that path in every method.
	''' </summary>
	Public Sub New(ByVal pConnectionString As String)
		MyBase.New
		ConnectionString = pConnectionString
	End Sub

	''' <summary>
	''' Stores the caller's SqlTrans reference, so the instance shares that object's command,
	''' connection and transaction. Committing, rolling back and closing stay with whoever owns the
	''' SqlTrans; no method here does any of them.
	''' </summary>
	Public Sub New(ByRef pSqlTransaction As SqlTrans)
		MyBase.New
		SqlTransObj = pSqlTransaction
	End Sub
	#End Region

	#Region "Query Select"
	''' <summary>
	''' Reads every row of the table into Rows. The result is EMPTY when no row came back, SUCCESS
	''' when at least one did, and FAILED with the exception message when executing or reading
	''' threw.
	''' </summary>
	Public Function GetData() As ExecutionResult
		Dim ER As ExecutionResult = New ExecutionResult
		Dim Cmd As SqlCommand = Nothing
		Dim DR As SqlDataReader = Nothing
		' Setup happens before the Try. On the own-connection path, an error from Connection.Open
		' therefore reaches the caller as an exception instead of a FAILED result.
		If SqlTransObj Is Nothing Then
			Cmd = New SqlCommand
			Cmd.Connection = New SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = FViewPerjalananSA
			' Opened here so the reader in the Try block has a live connection; it is closed again
			' after the Try whatever the outcome.
			Cmd.Connection.Open
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FViewPerjalananSA
		End If
		Try
			If SqlTransObj Is Nothing Then
				' CloseConnection ties the connection's lifetime to the reader, so DR.Close below
				' also releases the connection.
				DR = Cmd.ExecuteReader(CommandBehaviour)
			Else
				' The shared command may still carry parameters from an earlier Insert or Update
				' on the same SqlTrans. This command text takes none, so they are removed first.
				SqlTransObj.SqlCmd.Parameters.Clear()
				DR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' AssignResult clears Rows and reads every row, returning True only if at least one
			' row was read. Its return becomes IsHasResult.
			ER.IsHasResult = AssignResult(DR)
			DR.Close
			DR = Nothing

			' The EMPTY or SUCCESS choice is made from Rows, which AssignResult has just refilled.
			' Zero rows gives EMPTY, and one or more gives SUCCESS.
			If Rows.Count = 0 Then
				ER.Result = RESULTTYPE.EMPTY
			Else
				ER.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			' DR may be Nothing if ExecuteReader itself threw. It is closed only when it exists,
			' so a transaction's shared connection is not left with an open reader for the next
			' call.
			If DR IsNot Nothing Then DR.Close
			ER.MessageException = ex.Message
			ER.Result = RESULTTYPE.FAILED
		End Try
		' Only a connection this method opened is closed and its command disposed. On the
		' transaction path the shared command and connection are left untouched for later calls.
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Close
			Cmd.Dispose
		End If
		' Stored before returning so callers can inspect the last outcome later without keeping
		' the returned object.
		LastExecutionResult = ER
		Return ER
	End Function

	''' <summary>
	''' Follows the same open, read, classify and close sequence as GetData, but runs
	''' FViewPerjalananSK. Rows and LastExecutionResult are replaced, and Update and IsKeyAvailable
	''' depend on this method for that effect.
	''' </summary>
	Public Function GetDataByKey() As ExecutionResult
		Dim ER As ExecutionResult = New ExecutionResult
		Dim Cmd As SqlCommand = Nothing
		Dim DR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			Cmd = New SqlCommand
			Cmd.Connection = New SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = FViewPerjalananSK
			Cmd.Connection.Open
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FViewPerjalananSK
		End If
		Try
			If SqlTransObj Is Nothing Then
				DR = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				DR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			ER.IsHasResult = AssignResult(DR)
			DR.Close
			DR = Nothing

			If Rows.Count = 0 Then
				ER.Result = RESULTTYPE.EMPTY
			Else
				ER.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If DR IsNot Nothing Then DR.Close
			ER.MessageException = ex.Message
			ER.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Close
			Cmd.Dispose
		End If
		LastExecutionResult = ER
		Return ER
	End Function

	''' <summary>
	''' The Filter string is written into the WHERE clause as text, not as a parameter, so quotes in
	''' values must already be in SQL form. For example, Filter "[KodeRute] = 'R1'" reads only rows
	''' whose KodeRute is R1 into Rows.
	''' </summary>
	Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
		Dim ER As ExecutionResult = New ExecutionResult
		Dim Cmd As SqlCommand = Nothing
		Dim DR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			Cmd = New SqlCommand
			Cmd.Connection = New SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			' String.Format also treats braces in Filter as literal text, because Filter is an
			' argument and not the format string.
			Cmd.CommandText = String.Format(FViewPerjalananSAF, Filter)
			Cmd.Connection.Open
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FViewPerjalananSAF, Filter)
		End If
		Try
			If SqlTransObj Is Nothing Then
				DR = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				DR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			ER.IsHasResult = AssignResult(DR)
			DR.Close
			DR = Nothing

			If Rows.Count = 0 Then
				ER.Result = RESULTTYPE.EMPTY
			Else
				ER.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If DR IsNot Nothing Then DR.Close
			ER.MessageException = ex.Message
			ER.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Close
			Cmd.Dispose
		End If
		LastExecutionResult = ER
		Return ER
	End Function

	''' <summary>
	''' Reads at most NumberOfRows matching rows into Rows. For example, ("[KodeBus] = 'B01'", 5)
	''' produces "SELECT TOP 5 ... WHERE [KodeBus] = 'B01';". A count of 0 returns no rows and gives
	''' EMPTY, and a negative count makes SQL Server raise an error, which gives FAILED.
	''' </summary>
	Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
		Dim ER As ExecutionResult = New ExecutionResult
		Dim Cmd As SqlCommand = Nothing
		Dim DR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			Cmd = New SqlCommand
			Cmd.Connection = New SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			' Filter goes to {0} and NumberOfRows to {1}, matching the template's placeholders
			' even though TOP {1} comes first in the text.
			Cmd.CommandText = String.Format(FViewPerjalananSAFTOPN, Filter, NumberOfRows)
			Cmd.Connection.Open
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FViewPerjalananSAFTOPN, Filter, NumberOfRows)
		End If
		Try
			If SqlTransObj Is Nothing Then
				DR = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				DR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			ER.IsHasResult = AssignResult(DR)
			DR.Close
			DR = Nothing

			If Rows.Count = 0 Then
				ER.Result = RESULTTYPE.EMPTY
			Else
				ER.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If DR IsNot Nothing Then DR.Close
			ER.MessageException = ex.Message
			ER.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Close
			Cmd.Dispose
		End If
		LastExecutionResult = ER
		Return ER
	End Function

	#End Region

	#Region "Query Insert"
	''' <summary>
	''' Each argument is an Object so a caller can pass Nothing for any column; Nothing is sent as
	''' SQL NULL. The INSERT and the trailing SELECT run as one batch. AssignResult puts the
	''' SELECT's rows into Rows, and the result is SUCCESS unless something threw.
	''' </summary>
	Public Function Insert(ByVal pKodePerjalanan As Object, ByVal pKodeRute As Object, ByVal pKodeBus As Object, ByVal pKodeDriver As Object, ByVal pKodeDriver2 As Object, ByVal pKodeKenek As Object, ByVal pWaktuKeberangkatan As Object, ByVal pWaktuSampai As Object, ByVal pCatatan As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object, ByVal pNamaSupir As Object, ByVal pNamaKenek As Object, ByVal pServiceRoute As Object, ByVal pHarga As Object, ByVal pDiskon As Object, ByVal pNoPlatKendaraan As Object, ByVal pStatus As Object, ByVal pKodeRestoran As Object, ByVal pWaktuTibaRestoran As Object, ByVal pKodeJadwalRute As Object, ByVal pOrigin As Object, ByVal pOriginRegion As Object, ByVal pDestination As Object, ByVal pDestinationRegion As Object, ByVal pKodeDestinasi As Object, ByVal pWaktuSampaiRestoranCirebon As Object, ByVal pNextDay As Object) As ExecutionResult
		Dim ER As ExecutionResult = New ExecutionResult
		Dim Cmd As SqlCommand = Nothing
		Dim DR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			Cmd = New SqlCommand
			Cmd.Connection = New SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = FViewPerjalananI
			Cmd.Connection.Open
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FViewPerjalananI
		End If
		Try
			If SqlTransObj Is Nothing Then
				' Parameters are added and then set by index, so the Add order must stay in step
				' with the index numbers. Moving one Add without renumbering the following Value
				' lines would put values under the wrong parameter names.
				Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
				' IIf turns a Nothing argument into DBNull.Value, so the column receives NULL. For
				' example, passing Nothing for pCatatan sends @pCatatan as NULL, while any other
				' value is passed through for SqlClient to convert to VarChar.
				Cmd.Parameters(0).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
				Cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
				Cmd.Parameters(1).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
				Cmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
				Cmd.Parameters(2).Value = IIf(pKodeBus Is Nothing, DBNull.Value, pKodeBus)
				Cmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
				Cmd.Parameters(3).Value = IIf(pKodeDriver Is Nothing, DBNull.Value, pKodeDriver)
				Cmd.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
				Cmd.Parameters(4).Value = IIf(pKodeDriver2 Is Nothing, DBNull.Value, pKodeDriver2)
				Cmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
				Cmd.Parameters(5).Value = IIf(pKodeKenek Is Nothing, DBNull.Value, pKodeKenek)
				Cmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
				Cmd.Parameters(6).Value = IIf(pWaktuKeberangkatan Is Nothing, DBNull.Value, pWaktuKeberangkatan)
				Cmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
				Cmd.Parameters(7).Value = IIf(pWaktuSampai Is Nothing, DBNull.Value, pWaktuSampai)
				Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
				Cmd.Parameters(8).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
				Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
				Cmd.Parameters(9).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
				Cmd.Parameters(10).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
				Cmd.Parameters(11).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
				Cmd.Parameters(12).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				Cmd.Parameters.Add("@pNamaSupir", SqlDbType.VarChar)
				Cmd.Parameters(13).Value = IIf(pNamaSupir Is Nothing, DBNull.Value, pNamaSupir)
				Cmd.Parameters.Add("@pNamaKenek", SqlDbType.VarChar)
				Cmd.Parameters(14).Value = IIf(pNamaKenek Is Nothing, DBNull.Value, pNamaKenek)
				Cmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
				Cmd.Parameters(15).Value = IIf(pServiceRoute Is Nothing, DBNull.Value, pServiceRoute)
				Cmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
				Cmd.Parameters(16).Value = IIf(pHarga Is Nothing, DBNull.Value, pHarga)
				Cmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
				Cmd.Parameters(17).Value = IIf(pDiskon Is Nothing, DBNull.Value, pDiskon)
				Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
				Cmd.Parameters(18).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
				Cmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
				Cmd.Parameters(19).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
				Cmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
				Cmd.Parameters(20).Value = IIf(pKodeRestoran Is Nothing, DBNull.Value, pKodeRestoran)
				Cmd.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
				Cmd.Parameters(21).Value = IIf(pWaktuTibaRestoran Is Nothing, DBNull.Value, pWaktuTibaRestoran)
				Cmd.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
				Cmd.Parameters(22).Value = IIf(pKodeJadwalRute Is Nothing, DBNull.Value, pKodeJadwalRute)
				Cmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
				Cmd.Parameters(23).Value = IIf(pOrigin Is Nothing, DBNull.Value, pOrigin)
				Cmd.Parameters.Add("@pOriginRegion", SqlDbType.VarChar)
				Cmd.Parameters(24).Value = IIf(pOriginRegion Is Nothing, DBNull.Value, pOriginRegion)
				Cmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
				Cmd.Parameters(25).Value = IIf(pDestination Is Nothing, DBNull.Value, pDestination)
				Cmd.Parameters.Add("@pDestinationRegion", SqlDbType.VarChar)
				Cmd.Parameters(26).Value = IIf(pDestinationRegion Is Nothing, DBNull.Value, pDestinationRegion)
				Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
				Cmd.Parameters(27).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
				Cmd.Parameters.Add("@pWaktuSampaiRestoranCirebon", SqlDbType.VarChar)
				Cmd.Parameters(28).Value = IIf(pWaktuSampaiRestoranCirebon Is Nothing, DBNull.Value, pWaktuSampaiRestoranCirebon)
				Cmd.Parameters.Add("@pNextDay", SqlDbType.VarChar)
				Cmd.Parameters(29).Value = IIf(pNextDay Is Nothing, DBNull.Value, pNextDay)
				DR = Cmd.ExecuteReader(CommandBehaviour)
			Else
				' The shared command keeps parameters between calls, so they are cleared before
				' the 30 are re-added. This keeps indexes 0 to 29 lined up with the names below.
				SqlTransObj.SqlCmd.Parameters.Clear()
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeBus Is Nothing, DBNull.Value, pKodeBus)
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pKodeDriver Is Nothing, DBNull.Value, pKodeDriver)
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pKodeDriver2 Is Nothing, DBNull.Value, pKodeDriver2)
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pKodeKenek Is Nothing, DBNull.Value, pKodeKenek)
                   SqlTransObj.SqlCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                   SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pWaktuKeberangkatan Is Nothing, DBNull.Value, pWaktuKeberangkatan)
                   SqlTransObj.SqlCmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                   SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pWaktuSampai Is Nothing, DBNull.Value, pWaktuSampai)
                   SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                   SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                   SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                   SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                   SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                   SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                   SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                   SqlTransObj.SqlCmd.Parameters.Add("@pNamaSupir", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pNamaSupir Is Nothing, DBNull.Value, pNamaSupir)
                   SqlTransObj.SqlCmd.Parameters.Add("@pNamaKenek", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pNamaKenek Is Nothing, DBNull.Value, pNamaKenek)
                   SqlTransObj.SqlCmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pServiceRoute Is Nothing, DBNull.Value, pServiceRoute)
                   SqlTransObj.SqlCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                   SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pHarga Is Nothing, DBNull.Value, pHarga)
                   SqlTransObj.SqlCmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
                   SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pDiskon Is Nothing, DBNull.Value, pDiskon)
                   SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
                   SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(19).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(20).Value = IIf(pKodeRestoran Is Nothing, DBNull.Value, pKodeRestoran)
                   SqlTransObj.SqlCmd.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
                   SqlTransObj.SqlCmd.Parameters(21).Value = IIf(pWaktuTibaRestoran Is Nothing, DBNull.Value, pWaktuTibaRestoran)
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(22).Value = IIf(pKodeJadwalRute Is Nothing, DBNull.Value, pKodeJadwalRute)
                   SqlTransObj.SqlCmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(23).Value = IIf(pOrigin Is Nothing, DBNull.Value, pOrigin)
                   SqlTransObj.SqlCmd.Parameters.Add("@pOriginRegion", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(24).Value = IIf(pOriginRegion Is Nothing, DBNull.Value, pOriginRegion)
                   SqlTransObj.SqlCmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(25).Value = IIf(pDestination Is Nothing, DBNull.Value, pDestination)
                   SqlTransObj.SqlCmd.Parameters.Add("@pDestinationRegion", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(26).Value = IIf(pDestinationRegion Is Nothing, DBNull.Value, pDestinationRegion)
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(27).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                   SqlTransObj.SqlCmd.Parameters.Add("@pWaktuSampaiRestoranCirebon", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(28).Value = IIf(pWaktuSampaiRestoranCirebon Is Nothing, DBNull.Value, pWaktuSampaiRestoranCirebon)
                   SqlTransObj.SqlCmd.Parameters.Add("@pNextDay", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(29).Value = IIf(pNextDay Is Nothing, DBNull.Value, pNextDay)
				DR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' The trailing SELECT's rows replace Rows. IsHasResult reports whether that SELECT
			' returned any row, independent of whether the INSERT itself affected one.
			ER.IsHasResult = AssignResult(DR)
			DR.Close
			DR = Nothing
			' An insert reports SUCCESS even when Rows is empty. Only an exception produces FAILED
			' here, unlike the GetData family, which can return EMPTY.
			ER.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If DR IsNot Nothing Then DR.Close
			ER.MessageException = ex.Message
			ER.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Close
			Cmd.Dispose
		End If
		LastExecutionResult = ER
		Return ER
	End Function

	#End Region

	#Region "Query Delete"
	''' <summary>
	''' Runs FViewPerjalananD exactly as written. The rows its SELECT returns land in Rows before
	''' the DELETE takes effect, and the result is SUCCESS unless an exception occurred.
	''' </summary>
	Public Function DeleteByKey() As ExecutionResult
		Dim ER As ExecutionResult = New ExecutionResult
		Dim Cmd As SqlCommand = Nothing
		Dim DR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			Cmd = New SqlCommand
			Cmd.Connection = New SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = FViewPerjalananD
			Cmd.Connection.Open
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FViewPerjalananD
		End If
		Try
			If SqlTransObj Is Nothing Then
				DR = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				DR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			ER.IsHasResult = AssignResult(DR)
			DR.Close
			DR = Nothing
			ER.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If DR IsNot Nothing Then DR.Close
			ER.MessageException = ex.Message
			ER.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Close
			Cmd.Dispose
		End If
		LastExecutionResult = ER
		Return ER
	End Function

	''' <summary>
	''' Deletes the rows matching Filter after first reading them. For example,
	''' DeleteFilter("[KodeBus] = 'B01'") leaves the rows that matched in Rows, with IsHasResult
	''' True if any did. Those same rows are then deleted in the same batch.
	''' </summary>
	Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
		Dim ER As ExecutionResult = New ExecutionResult
		Dim Cmd As SqlCommand = Nothing
		Dim DR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			Cmd = New SqlCommand
			Cmd.Connection = New SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = String.Format(FViewPerjalananDF, Filter)
			Cmd.Connection.Open
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FViewPerjalananDF, Filter)
		End If
		Try
			If SqlTransObj Is Nothing Then
				DR = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				DR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' The reader only sees the SELECT's result set, so Rows is a snapshot of the rows
			' targeted for deletion, not a count of rows deleted.
			ER.IsHasResult = AssignResult(DR)
			DR.Close
			DR = Nothing
			ER.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If DR IsNot Nothing Then DR.Close
			ER.MessageException = ex.Message
			ER.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Close
			Cmd.Dispose
		End If
		LastExecutionResult = ER
		Return ER
	End Function

	''' <summary>
	''' Empties the table with TRUNCATE TABLE. The statement returns no rows, so Rows ends up empty
	''' and IsHasResult False even on success.
	''' </summary>
	Public Function Truncate() As ExecutionResult
		Dim ER As ExecutionResult = New ExecutionResult
		Dim Cmd As SqlCommand = Nothing
		Dim DR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			Cmd = New SqlCommand
			Cmd.Connection = New SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = FViewPerjalananT
			Cmd.Connection.Open
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FViewPerjalananT
		End If
		Try
			If SqlTransObj Is Nothing Then
				DR = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				DR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' AssignResult reads nothing here and returns False, but it still clears Rows, so
			' earlier read results are lost.
			ER.IsHasResult = AssignResult(DR)
			DR.Close
			DR = Nothing
			ER.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If DR IsNot Nothing Then DR.Close
			ER.MessageException = ex.Message
			ER.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Close
			Cmd.Dispose
		End If
		LastExecutionResult = ER
		Return ER
	End Function

	#End Region

	#Region "Query Update"
	''' <summary>
	''' Runs FViewPerjalananSK and copies the columns into UpdateRow instead of building new rows. A
	''' caller can then change UpdateRow's fields and call Update to send them.
	''' </summary>
	Public Function BeginUpdate() As ExecutionResult
		Dim ER As ExecutionResult = New ExecutionResult
		Dim Cmd As SqlCommand = Nothing
		Dim DR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			Cmd = New SqlCommand
			Cmd.Connection = New SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = FViewPerjalananSK
			Cmd.Connection.Open
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FViewPerjalananSK
		End If
		Try
			If SqlTransObj Is Nothing Then
				DR = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				DR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' Rows is emptied and nothing is added back, so after this call RowCount is 0 and the
			' Row property cannot be used.
			Rows.Clear
			' Every row read overwrites the same UpdateRow object. If several rows come back,
			' UpdateRow ends holding the last one; if none come back, it keeps whatever values it
			' had before.
			While DR.Read
				' Ordinals 0 to 5, 23 and 25 are assigned with no IsDBNull test, unlike the other
				' columns, which map NULL to Nothing.
				UpdateRow.KodePerjalanan = DR(0)
				UpdateRow.KodeRute = DR(1)
				UpdateRow.KodeBus = DR(2)
				UpdateRow.KodeDriver = DR(3)
				UpdateRow.KodeDriver2 = DR(4)
				UpdateRow.KodeKenek = DR(5)
				UpdateRow.WaktuKeberangkatan = IIf(DR.IsDBNull(6), Nothing, DR(6))
				UpdateRow.WaktuSampai = IIf(DR.IsDBNull(7), Nothing, DR(7))
				UpdateRow.Catatan = IIf(DR.IsDBNull(8), Nothing, DR(8))
				UpdateRow.CB = IIf(DR.IsDBNull(9), Nothing, DR(9))
				UpdateRow.CO = IIf(DR.IsDBNull(10), Nothing, DR(10))
				UpdateRow.MB = IIf(DR.IsDBNull(11), Nothing, DR(11))
				UpdateRow.MO = IIf(DR.IsDBNull(12), Nothing, DR(12))
				UpdateRow.NamaSupir = IIf(DR.IsDBNull(13), Nothing, DR(13))
				UpdateRow.NamaKenek = IIf(DR.IsDBNull(14), Nothing, DR(14))
				UpdateRow.ServiceRoute = IIf(DR.IsDBNull(15), Nothing, DR(15))
				' Harga and Diskon are read through CDbl into a Double before being stored. A NULL
				' becomes an empty Nullable(Of Decimal) rather than zero.
				If DR.IsDBNull(16) Then
					UpdateRow.Harga = New Nullable(Of Decimal)
				Else
					UpdateRow.Harga = CDbl(DR(16))
				End If
				If DR.IsDBNull(17) Then
					UpdateRow.Diskon = New Nullable(Of Decimal)
				Else
					UpdateRow.Diskon = CDbl(DR(17))
				End If
				UpdateRow.NoPlatKendaraan = IIf(DR.IsDBNull(18), Nothing, DR(18))
				UpdateRow.Status = IIf(DR.IsDBNull(19), Nothing, DR(19))
				UpdateRow.KodeRestoran = IIf(DR.IsDBNull(20), Nothing, DR(20))
				UpdateRow.WaktuTibaRestoran = IIf(DR.IsDBNull(21), Nothing, DR(21))
				UpdateRow.KodeJadwalRute = IIf(DR.IsDBNull(22), Nothing, DR(22))
				' Origin and Destination are copied directly, with no IsDBNull test, as in
				' AssignResult.
				UpdateRow.Origin = DR(23)
				UpdateRow.OriginRegion = IIf(DR.IsDBNull(24), Nothing, DR(24))
				UpdateRow.Destination = DR(25)
				UpdateRow.DestinationRegion = IIf(DR.IsDBNull(26), Nothing, DR(26))
				UpdateRow.KodeDestinasi = IIf(DR.IsDBNull(27), Nothing, DR(27))
				UpdateRow.WaktuSampaiRestoranCirebon = IIf(DR.IsDBNull(28), Nothing, DR(28))
				UpdateRow.NextDay = IIf(DR.IsDBNull(29), Nothing, DR(29))
			End While
			DR.Close
			DR = Nothing
			ER.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If DR IsNot Nothing Then DR.Close
			ER.MessageException = ex.Message
			ER.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Close
			Cmd.Dispose
		End If
		LastExecutionResult = ER
		Return ER
	End Function

	''' <summary>
	''' Sends every field of UpdateRow as parameters to FViewPerjalananU and loads the trailing
	''' SELECT's rows into Rows. The result is SUCCESS unless an exception occurred. UpdateRow must
	''' already hold the intended values, either from BeginUpdate or from the caller.
	''' </summary>
	Public Function Update() As ExecutionResult
		Dim ER As ExecutionResult = New ExecutionResult
		Dim Cmd As SqlCommand = Nothing
		Dim DR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			Cmd = New SqlCommand
			Cmd.Connection = New SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			Cmd.CommandText = FViewPerjalananU
			Cmd.Connection.Open
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FViewPerjalananU
		End If
		Try
			If SqlTransObj Is Nothing Then
				' On the own-connection path only, GetDataByKey runs first on its own separate
				' connection. It replaces Rows and LastExecutionResult before the UPDATE executes,
				' and this method overwrites both again when it finishes.
				GetDataByKey
				Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
				' The six code columns, Origin and Destination are passed as they are, without the
				' Nothing-to-DBNull mapping that the other columns get below.
				Cmd.Parameters(0).Value = UpdateRow.KodePerjalanan
				Cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
				Cmd.Parameters(1).Value = UpdateRow.KodeRute
				Cmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
				Cmd.Parameters(2).Value = UpdateRow.KodeBus
				Cmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
				Cmd.Parameters(3).Value = UpdateRow.KodeDriver
				Cmd.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
				Cmd.Parameters(4).Value = UpdateRow.KodeDriver2
				Cmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
				Cmd.Parameters(5).Value = UpdateRow.KodeKenek
				Cmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
				' A Nothing field is sent as SQL NULL. Otherwise the value itself is sent, so
				' clearing a field in UpdateRow clears the column.
				Cmd.Parameters(6).Value = IIf(UpdateRow.WaktuKeberangkatan Is Nothing, DBNull.Value, UpdateRow.WaktuKeberangkatan)
				Cmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
				Cmd.Parameters(7).Value = IIf(UpdateRow.WaktuSampai Is Nothing, DBNull.Value, UpdateRow.WaktuSampai)
				Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
				Cmd.Parameters(8).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
				Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
				Cmd.Parameters(9).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
				Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
				Cmd.Parameters(10).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
				Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
				Cmd.Parameters(11).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
				Cmd.Parameters(12).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				Cmd.Parameters.Add("@pNamaSupir", SqlDbType.VarChar)
				Cmd.Parameters(13).Value = IIf(UpdateRow.NamaSupir Is Nothing, DBNull.Value, UpdateRow.NamaSupir)
				Cmd.Parameters.Add("@pNamaKenek", SqlDbType.VarChar)
				Cmd.Parameters(14).Value = IIf(UpdateRow.NamaKenek Is Nothing, DBNull.Value, UpdateRow.NamaKenek)
				Cmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
				Cmd.Parameters(15).Value = IIf(UpdateRow.ServiceRoute Is Nothing, DBNull.Value, UpdateRow.ServiceRoute)
				Cmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
				Cmd.Parameters(16).Value = IIf(UpdateRow.Harga Is Nothing, DBNull.Value, UpdateRow.Harga)
				Cmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
				Cmd.Parameters(17).Value = IIf(UpdateRow.Diskon Is Nothing, DBNull.Value, UpdateRow.Diskon)
				Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
				Cmd.Parameters(18).Value = IIf(UpdateRow.NoPlatKendaraan Is Nothing, DBNull.Value, UpdateRow.NoPlatKendaraan)
				Cmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
				Cmd.Parameters(19).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
				Cmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
				Cmd.Parameters(20).Value = IIf(UpdateRow.KodeRestoran Is Nothing, DBNull.Value, UpdateRow.KodeRestoran)
				Cmd.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
				Cmd.Parameters(21).Value = IIf(UpdateRow.WaktuTibaRestoran Is Nothing, DBNull.Value, UpdateRow.WaktuTibaRestoran)
				Cmd.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
				Cmd.Parameters(22).Value = IIf(UpdateRow.KodeJadwalRute Is Nothing, DBNull.Value, UpdateRow.KodeJadwalRute)
				Cmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
				Cmd.Parameters(23).Value = UpdateRow.Origin
				Cmd.Parameters.Add("@pOriginRegion", SqlDbType.VarChar)
				Cmd.Parameters(24).Value = IIf(UpdateRow.OriginRegion Is Nothing, DBNull.Value, UpdateRow.OriginRegion)
				Cmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
				Cmd.Parameters(25).Value = UpdateRow.Destination
				Cmd.Parameters.Add("@pDestinationRegion", SqlDbType.VarChar)
				Cmd.Parameters(26).Value = IIf(UpdateRow.DestinationRegion Is Nothing, DBNull.Value, UpdateRow.DestinationRegion)
				Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
				Cmd.Parameters(27).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
				Cmd.Parameters.Add("@pWaktuSampaiRestoranCirebon", SqlDbType.VarChar)
				Cmd.Parameters(28).Value = IIf(UpdateRow.WaktuSampaiRestoranCirebon Is Nothing, DBNull.Value, UpdateRow.WaktuSampaiRestoranCirebon)
				Cmd.Parameters.Add("@pNextDay", SqlDbType.VarChar)
				Cmd.Parameters(29).Value = IIf(UpdateRow.NextDay Is Nothing, DBNull.Value, UpdateRow.NextDay)
				DR = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = UpdateRow.KodePerjalanan
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeRute
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.KodeBus
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.KodeDriver
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.KodeDriver2
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(5).Value = UpdateRow.KodeKenek
				SqlTransObj.SqlCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.WaktuKeberangkatan Is Nothing, DBNull.Value, UpdateRow.WaktuKeberangkatan)
				SqlTransObj.SqlCmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.WaktuSampai Is Nothing, DBNull.Value, UpdateRow.WaktuSampai)
				SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				SqlTransObj.SqlCmd.Parameters.Add("@pNamaSupir", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.NamaSupir Is Nothing, DBNull.Value, UpdateRow.NamaSupir)
				SqlTransObj.SqlCmd.Parameters.Add("@pNamaKenek", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.NamaKenek Is Nothing, DBNull.Value, UpdateRow.NamaKenek)
				SqlTransObj.SqlCmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(15).Value = IIf(UpdateRow.ServiceRoute Is Nothing, DBNull.Value, UpdateRow.ServiceRoute)
				SqlTransObj.SqlCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.Harga Is Nothing, DBNull.Value, UpdateRow.Harga)
				SqlTransObj.SqlCmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(17).Value = IIf(UpdateRow.Diskon Is Nothing, DBNull.Value, UpdateRow.Diskon)
				SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(18).Value = IIf(UpdateRow.NoPlatKendaraan Is Nothing, DBNull.Value, UpdateRow.NoPlatKendaraan)
				SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(19).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(20).Value = IIf(UpdateRow.KodeRestoran Is Nothing, DBNull.Value, UpdateRow.KodeRestoran)
				SqlTransObj.SqlCmd.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(21).Value = IIf(UpdateRow.WaktuTibaRestoran Is Nothing, DBNull.Value, UpdateRow.WaktuTibaRestoran)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(22).Value = IIf(UpdateRow.KodeJadwalRute Is Nothing, DBNull.Value, UpdateRow.KodeJadwalRute)
				SqlTransObj.SqlCmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(23).Value = UpdateRow.Origin
				SqlTransObj.SqlCmd.Parameters.Add("@pOriginRegion", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(24).Value = IIf(UpdateRow.OriginRegion Is Nothing, DBNull.Value, UpdateRow.OriginRegion)
				SqlTransObj.SqlCmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(25).Value = UpdateRow.Destination
				SqlTransObj.SqlCmd.Parameters.Add("@pDestinationRegion", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(26).Value = IIf(UpdateRow.DestinationRegion Is Nothing, DBNull.Value, UpdateRow.DestinationRegion)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(27).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
				SqlTransObj.SqlCmd.Parameters.Add("@pWaktuSampaiRestoranCirebon", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(28).Value = IIf(UpdateRow.WaktuSampaiRestoranCirebon Is Nothing, DBNull.Value, UpdateRow.WaktuSampaiRestoranCirebon)
				SqlTransObj.SqlCmd.Parameters.Add("@pNextDay", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(29).Value = IIf(UpdateRow.NextDay Is Nothing, DBNull.Value, UpdateRow.NextDay)
				' Same 30 bindings as the own-connection branch, run on the shared command. This
				' path does not call GetDataByKey first, so Rows is replaced only by the SELECT in
				' this batch.
				DR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' Rows now holds whatever the SELECT after the UPDATE returned, and IsHasResult says
			' whether it returned any row.
			ER.IsHasResult = AssignResult(DR)
			DR.Close
			DR = Nothing
			ER.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If DR IsNot Nothing Then DR.Close
			ER.MessageException = ex.Message
			ER.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Close
			Cmd.Dispose
		End If
		LastExecutionResult = ER
		Return ER
	End Function

	''' <summary>
	''' Both Filter and SetValues are raw SQL text. For example, ("[KodeBus] = 'B01'", "[Status] =
	''' 'X'") first reads the matching rows into Rows, then sets Status to 'X' on those same rows.
	''' </summary>
	Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
		Dim ER As ExecutionResult = New ExecutionResult
		Dim Cmd As SqlCommand = Nothing
		Dim DR As SqlDataReader = Nothing
		If SqlTransObj Is Nothing Then
			Cmd = New SqlCommand
			Cmd.Connection = New SqlConnection(ConnectionString)
			Cmd.CommandType = CommandType.Text
			Cmd.CommandTimeout = Common.CommandTimeout
			' Filter fills both {0} slots and SetValues fills {1}, so the SELECT and UPDATE always
			' use the same condition.
			Cmd.CommandText = String.Format(FViewPerjalananUF, Filter, SetValues)
			Cmd.Connection.Open
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FViewPerjalananUF, Filter, SetValues)
		End If
		Try
			If SqlTransObj Is Nothing Then
				DR = Cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				DR = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' Because the SELECT precedes the UPDATE in the batch, Rows holds the values from
			' before the change, not the updated ones.
			ER.IsHasResult = AssignResult(DR)
			DR.Close
			DR = Nothing
			ER.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If DR IsNot Nothing Then DR.Close
			ER.MessageException = ex.Message
			ER.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			Cmd.Connection.Close
			Cmd.Dispose
		End If
		LastExecutionResult = ER
		Return ER
	End Function

	#End Region

	''' <summary>
	''' Copies every queued InsertRow entry into a DataTable and sends it with SqlBulkCopy in one
	''' operation. The result is SUCCESS or FAILED, and Rows is not touched. On failure InsertRow
	''' keeps its entries, so a retry resends the same rows.
	''' </summary>
	Public Function BulkInsert() As ExecutionResult
		Dim ER As ExecutionResult = New ExecutionResult
		Try
			Dim DT As DataTable = New DataTable("ViewPerjalanan")
			' Columns are added without a type, so each one is a String column. SqlBulkCopy
			' converts the values to the destination column types when it writes.
			DT.Columns.Add("KodePerjalanan")
			DT.Columns.Add("KodeRute")
			DT.Columns.Add("KodeBus")
			DT.Columns.Add("KodeDriver")
			DT.Columns.Add("KodeDriver2")
			DT.Columns.Add("KodeKenek")
			DT.Columns.Add("WaktuKeberangkatan")
			DT.Columns.Add("WaktuSampai")
			DT.Columns.Add("Catatan")
			DT.Columns.Add("CB")
			DT.Columns.Add("CO")
			DT.Columns.Add("MB")
			DT.Columns.Add("MO")
			DT.Columns.Add("NamaSupir")
			DT.Columns.Add("NamaKenek")
			DT.Columns.Add("ServiceRoute")
			DT.Columns.Add("Harga")
			DT.Columns.Add("Diskon")
			DT.Columns.Add("NoPlatKendaraan")
			DT.Columns.Add("Status")
			DT.Columns.Add("KodeRestoran")
			DT.Columns.Add("WaktuTibaRestoran")
			DT.Columns.Add("KodeJadwalRute")
			DT.Columns.Add("Origin")
			DT.Columns.Add("OriginRegion")
			DT.Columns.Add("Destination")
			DT.Columns.Add("DestinationRegion")
			DT.Columns.Add("KodeDestinasi")
			DT.Columns.Add("WaktuSampaiRestoranCirebon")
			DT.Columns.Add("NextDay")
			' RowArray supplies the values for each queued row. Its element order must match the
			' 30 columns above, because DataRowCollection.Add assigns values by position.
			For Each Row as ViewPerjalananRow In InsertRow
				DT.Rows.Add(Row.RowArray)
			Next
			If SqlTransObj Is Nothing Then
				' The Using blocks close the connection and release the bulk copier even if
				' WriteToServer throws.
				Using SQLCon As SqlConnection = new SqlConnection(ConnectionString)
					SQLCon.Open
					' No ColumnMappings are set, so SqlBulkCopy pairs source and destination
					' columns by ordinal position. The DataTable's column order must match the
					' table's, and the column names here play no part in the matching.
					Using bulkData As SqlBulkCopy = New SqlBulkCopy(SQLCon)
						bulkData.DestinationTableName = "ViewPerjalanan"
						bulkData.WriteToServer(DT)
					End Using
					DT.Dispose
					ER.Result = RESULTTYPE.SUCCESS
				End Using
			Else
				' Enlists the bulk copy in the caller's transaction through SqlCon and SqlTrn, so
				' the inserted rows commit or roll back with the rest of that transaction.
				Using bulkData As SqlBulkCopy = New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
					bulkData.DestinationTableName = "ViewPerjalanan"
					bulkData.WriteToServer(DT)
				End Using
				DT.Dispose
				ER.Result = RESULTTYPE.SUCCESS
			End If
			' The queue is cleared only after WriteToServer returned without error. An exception
			' skips this line and leaves InsertRow as it was.
			InsertRow.Clear()
		Catch ex As Exception
			' All failures, including connection errors, become FAILED here, because the whole
			' method body is inside the Try.
			ER.MessageException = ex.Message
			ER.Result = RESULTTYPE.FAILED
		End Try
		LastExecutionResult = ER
		Return ER
	End Function

	''' <summary>
	''' Reports whether GetDataByKey returned at least one row. A failed query also yields False,
	''' because IsHasResult is left unset on failure, so a False result does not distinguish absence
	''' from error.
	''' </summary>
	Public Function IsKeyAvailable() As Boolean
		Try
			' GetDataByKey replaces Rows and LastExecutionResult as a side effect, so checking
			' availability discards any earlier read results.
			If GetDataByKey.IsHasResult Then
				IsKeyAvailable = True
			Else
				IsKeyAvailable = False
			End If
		Catch ex As Exception
			' Anything that escapes GetDataByKey, such as a failure to open the connection, is
			' rethrown unchanged to the caller.
			Throw
		End Try
	End Function

	''' <summary>
	''' Shared reader for GetData, the filter reads, Insert, the deletes, Truncate and the updates.
	''' It relies on the reader returning the 30 columns in the order listed in FViewPerjalananSA.
	''' </summary>
	Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
		' Rows is cleared before reading, so even a reader with no rows empties the list. A failed
		' read part way through leaves only the rows read before the error.
		Rows.Clear
		While Dr.Read
			Dim NewRow As ViewPerjalananRow = New ViewPerjalananRow
			NewRow.KodePerjalanan = Dr(0)
			NewRow.KodeRute = Dr(1)
			NewRow.KodeBus = Dr(2)
			NewRow.KodeDriver = Dr(3)
			NewRow.KodeDriver2 = Dr(4)
			NewRow.KodeKenek = Dr(5)
			' IIf evaluates both branches, so Dr(6) is read even when the value is NULL. That read
			' returns DBNull without throwing, and the IsDBNull test then picks Nothing instead.
			NewRow.WaktuKeberangkatan = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
			NewRow.WaktuSampai = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
			NewRow.Catatan = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
			NewRow.CB = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
			NewRow.CO = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
			NewRow.MB = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
			NewRow.MO = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
			NewRow.NamaSupir = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
			NewRow.NamaKenek = IIf(Dr.IsDBNull(14), Nothing, Dr(14))
			NewRow.ServiceRoute = IIf(Dr.IsDBNull(15), Nothing, Dr(15))
			If Dr.IsDBNull(16) Then
				NewRow.Harga = New Nullable(Of Decimal)
			Else
				' The value passes through CDbl, so a Decimal from the database becomes a Double
				' before it reaches the Decimal-typed property.
				NewRow.Harga = CDbl(Dr(16))
			End If
			If Dr.IsDBNull(17) Then
				NewRow.Diskon = New Nullable(Of Decimal)
			Else
				NewRow.Diskon = CDbl(Dr(17))
			End If
			NewRow.NoPlatKendaraan = IIf(Dr.IsDBNull(18), Nothing, Dr(18))
			NewRow.Status = IIf(Dr.IsDBNull(19), Nothing, Dr(19))
			NewRow.KodeRestoran = IIf(Dr.IsDBNull(20), Nothing, Dr(20))
			NewRow.WaktuTibaRestoran = IIf(Dr.IsDBNull(21), Nothing, Dr(21))
			NewRow.KodeJadwalRute = IIf(Dr.IsDBNull(22), Nothing, Dr(22))
			NewRow.Origin = Dr(23)
			NewRow.OriginRegion = IIf(Dr.IsDBNull(24), Nothing, Dr(24))
			NewRow.Destination = Dr(25)
			NewRow.DestinationRegion = IIf(Dr.IsDBNull(26), Nothing, Dr(26))
			NewRow.KodeDestinasi = IIf(Dr.IsDBNull(27), Nothing, Dr(27))
			NewRow.WaktuSampaiRestoranCirebon = IIf(Dr.IsDBNull(28), Nothing, Dr(28))
			NewRow.NextDay = IIf(Dr.IsDBNull(29), Nothing, Dr(29))
			' A new row object is created for each record, unlike BeginUpdate, which reuses one.
			' Entries in Rows therefore never share state with each other.
			Rows.Add(NewRow)
		End While
		' True means at least one row was read. Callers copy this into IsHasResult, and
		' IsKeyAvailable bases its answer on it.
		If Rows.Count > 0 Then
			Return True
		Else
			Return False
		End If
	End Function
	#End Region

End Class
