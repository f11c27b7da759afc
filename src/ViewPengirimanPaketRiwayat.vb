Imports System.Data.SqlClient
Public Class ViewPengirimanPaketRiwayat

	' Property '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

	Public ConnectionString As String = ""		' wajib diisi jika pakai koneksi biasa
	''' <summary>
	''' Used only when this object opens its own connection. CloseConnection makes closing the
	''' reader also close that connection. The later explicit Close then has nothing left to do.
	''' Calls inside a shared transaction ignore this value and run ExecuteReader with no behaviour
	''' flags.
	''' </summary>
	Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
	''' <summary>
	''' Every data method except IsKeyAvailable and AssignResult stores its result here just before
	''' returning. It therefore reflects the latest call, including calls made internally. Update's
	''' first step, GetDataByKey, writes here too, and Update's own result then replaces it.
	''' </summary>
	Public LastExecutionResult As New ExecutionResult
	''' <summary>
	''' Shared buffer that AssignResult clears and refills. Any method that calls AssignResult
	''' throws away the previous contents, including Insert, the deletes and the updates, which load
	''' whatever their batch's SELECT returns. BeginUpdate also empties it.
	''' </summary>
	Public Rows As New List(Of ViewPengirimanPaketRiwayatRow)
	Public ReadOnly Property Row() As ViewPengirimanPaketRiwayatRow
		Get
			' Indexes position zero without a check. When Rows is empty this raises
			' ArgumentOutOfRangeException, so test RowCount or an EMPTY result first.
			Return Rows(0)
		End Get
	End Property
	Public ReadOnly Property RowCount() As Integer
		Get
			Return Rows.Count
		End Get
	End Property
	''' <summary>
	''' Builds a new typed table on every read, so edits to a returned table never reach Rows.
	''' Rows.Add with an object array assigns values by position. The column list here must
	''' therefore stay in the same order as the array built from each row.
	''' </summary>
	Public ReadOnly Property ViewPengirimanPaketRiwayatDataTable() As DataTable
		Get
			' The table name matches the view name used by the queries and the bulk copy
			' destination.
			Dim Result As New DataTable("ViewPengirimanPaketRiwayat")
			Result.Columns.Add("NoPengiriman", GetType(String))
			Result.Columns.Add("TglPengiriman", GetType(DateTime))
			Result.Columns.Add("TipeCustomer", GetType(String))
			Result.Columns.Add("NamaCustomer", GetType(String))
			Result.Columns.Add("NamaPenerima", GetType(String))
			Result.Columns.Add("AlamatPenerima", GetType(String))
			Result.Columns.Add("KodePickup", GetType(String))
			Result.Columns.Add("PickupPoint", GetType(String))
			Result.Columns.Add("KodeDestinasi", GetType(String))
			Result.Columns.Add("DestinationPoint", GetType(String))
			Result.Columns.Add("KodeProduk", GetType(String))
			Result.Columns.Add("NamaProduk", GetType(String))
			Result.Columns.Add("FlagProduk", GetType(String))
			' Qty and KoliAkhir are the integer columns. BeratFinal and TotalBiayaKirim are
			' decimal, and TglPengiriman is DateTime. The row values placed in them must convert
			' to these types or Rows.Add throws.
			Result.Columns.Add("Qty", GetType(Int32))
			Result.Columns.Add("BeratFinal", GetType(Decimal))
			Result.Columns.Add("PaketKonten", GetType(String))
			Result.Columns.Add("TotalBiayaKirim", GetType(Decimal))
			Result.Columns.Add("KodeAgen", GetType(String))
			Result.Columns.Add("NamaAgenPembuat", GetType(String))
			Result.Columns.Add("KodeAgenPenerima", GetType(String))
			Result.Columns.Add("NamaAgenPenerima", GetType(String))
			Result.Columns.Add("FlagKoli", GetType(String))
			Result.Columns.Add("KoliAkhir", GetType(Int32))
			' One table row per entry in Rows, in list order. With an empty Rows the result is a
			' table with all 23 columns and no rows.
			For Each r As ViewPengirimanPaketRiwayatRow In Rows
				' The 23 values follow the column order declared above: NoPengiriman first,
				' KoliAkhir last. A field added to the row type needs a column above and a value
				' here at the same position.
				Result.Rows.Add(New Object() {r.NoPengiriman, r.TglPengiriman, r.TipeCustomer, r.NamaCustomer, r.NamaPenerima, r.AlamatPenerima, r.KodePickup, r.PickupPoint, r.KodeDestinasi, r.DestinationPoint, r.KodeProduk, r.NamaProduk, r.FlagProduk, r.Qty, r.BeratFinal, r.PaketKonten, r.TotalBiayaKirim, r.KodeAgen, r.NamaAgenPembuat, r.KodeAgenPenerima, r.NamaAgenPenerima, r.FlagKoli, r.KoliAkhir})
			Next
			' Rebuilds the rename list on every read. PrepareNewColName clears first, so repeated
			' reads never pile up duplicate pairs.
			PrepareNewColName()
			' The table and the 23 name pairs go to ReplaceColumnName, and its return value is
			' what callers receive, not the table built above.
			Return ReplaceColumnName(Result, SubColNameList)
		End Get
	End Property
	''' <summary>
	''' Pairs of internal column name and display heading. It is filled only by PrepareNewColName
	''' and read only when the table property is built.
	''' </summary>
	Private SubColNameList As New List(Of SubsColName)
	''' <summary>
	''' Clears and refills the list, so any number of calls leaves exactly 23 pairs. Each first
	''' argument matches a column name added in the table property. Each second argument is the same
	''' words split by spaces; for example "TotalBiayaKirim" becomes "Total Biaya Kirim". Qty keeps
	''' its own name.
	''' </summary>
	Public Sub PrepareNewColName()
		SubColNameList.Clear()
		SubColNameList.Add(New SubsColName("NoPengiriman", "No Pengiriman"))
		SubColNameList.Add(New SubsColName("TglPengiriman", "Tgl Pengiriman"))
		SubColNameList.Add(New SubsColName("TipeCustomer", "Tipe Customer"))
		SubColNameList.Add(New SubsColName("NamaCustomer", "Nama Customer"))
		SubColNameList.Add(New SubsColName("NamaPenerima", "Nama Penerima"))
		SubColNameList.Add(New SubsColName("AlamatPenerima", "Alamat Penerima"))
		SubColNameList.Add(New SubsColName("KodePickup", "Kode Pickup"))
		SubColNameList.Add(New SubsColName("PickupPoint", "Pickup Point"))
		SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
		SubColNameList.Add(New SubsColName("DestinationPoint", "Destination Point"))
		SubColNameList.Add(New SubsColName("KodeProduk", "Kode Produk"))
		SubColNameList.Add(New SubsColName("NamaProduk", "Nama Produk"))
		SubColNameList.Add(New SubsColName("FlagProduk", "Flag Produk"))
		SubColNameList.Add(New SubsColName("Qty", "Qty"))
		SubColNameList.Add(New SubsColName("BeratFinal", "Berat Final"))
		SubColNameList.Add(New SubsColName("PaketKonten", "Paket Konten"))
		SubColNameList.Add(New SubsColName("TotalBiayaKirim", "Total Biaya Kirim"))
		SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
		SubColNameList.Add(New SubsColName("NamaAgenPembuat", "Nama Agen Pembuat"))
		SubColNameList.Add(New SubsColName("KodeAgenPenerima", "Kode Agen Penerima"))
		SubColNameList.Add(New SubsColName("NamaAgenPenerima", "Nama Agen Penerima"))
		SubColNameList.Add(New SubsColName("FlagKoli", "Flag Koli"))
		SubColNameList.Add(New SubsColName("KoliAkhir", "Koli Akhir"))
	End Sub
	''' <summary>
	''' Holder for one row that BeginUpdate fills and Update writes back. Callers change its fields
	''' between those two calls. The same object is reused, so values from an earlier BeginUpdate
	''' stay until overwritten.
	''' </summary>
	Public UpdateRow As New ViewPengirimanPaketRiwayatRow
	''' <summary>
	''' Staging list for BulkInsert. It is emptied only after a bulk copy completes. After a failure
	''' its rows remain, and a retry sends them again along with any added since.
	''' </summary>
	Public InsertRow As New List(Of ViewPengirimanPaketRiwayatRow)
	''' <summary>
	''' Set only by the transaction constructor. When present, every method reuses its SqlCmd and
	''' never opens, closes or disposes anything, leaving commit, rollback and cleanup to the owner.
	''' </summary>
	Private SqlTransObj As SqlTrans

	' Query ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

	Private FViewPengirimanPaketRiwayatSA As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketRiwayat];"
	''' <summary>
	''' String.Format places the caller's Filter text at {0} unchanged. The caller writes a complete
	''' SQL condition, for example "[Qty] &gt; 5", giving "... FROM [ViewPengirimanPaketRiwayat]
	''' WHERE [Qty] &gt; 5;".
	''' </summary>
	Private FViewPengirimanPaketRiwayatSAF As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketRiwayat] WHERE {0};"
	''' <summary>
	''' {0} takes the filter and {1} the row count. Filter "[Qty] &gt; 5" with 10 rows yields
	''' "SELECT TOP 10 ... WHERE [Qty] &gt; 5;". No ORDER BY is given, so which rows fill the limit
	''' is up to the server.
	''' </summary>
	Private FViewPengirimanPaketRiwayatSAFTOPN As String = "SELECT TOP {1} [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketRiwayat] WHERE {0};"
	''' <summary>
	''' Text shared by GetDataByKey and BeginUpdate, and through them by IsKeyAvailable and the
	''' start of Update.
	''' </summary>
	Private FViewPengirimanPaketRiwayatSK As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketRiwayat] WHERE ;"
	Private FViewPengirimanPaketRiwayatI As String = "INSERT INTO [ViewPengirimanPaketRiwayat] ([NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir]) VALUES (@pNoPengiriman, @pTglPengiriman, @pTipeCustomer, @pNamaCustomer, @pNamaPenerima, @pAlamatPenerima, @pKodePickup, @pPickupPoint, @pKodeDestinasi, @pDestinationPoint, @pKodeProduk, @pNamaProduk, @pFlagProduk, @pQty, @pBeratFinal, @pPaketKonten, @pTotalBiayaKirim, @pKodeAgen, @pNamaAgenPembuat, @pKodeAgenPenerima, @pNamaAgenPenerima, @pFlagKoli, @pKoliAkhir); SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketRiwayat] WHERE ;"
	''' <summary>
	''' SELECT comes before DELETE in the batch, so the reader's first result set, the only one
	''' AssignResult reads, holds rows as they were before removal.
	''' </summary>
	Private FViewPengirimanPaketRiwayatD As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketRiwayat] WHERE ; DELETE FROM [ViewPengirimanPaketRiwayat] WHERE ;"
	''' <summary>
	''' The filter fills both {0} places, so the SELECT and the DELETE use the same condition. Rows
	''' receives the matched rows as they stood before deletion, which lets a caller see what was
	''' removed.
	''' </summary>
	Private FViewPengirimanPaketRiwayatDF As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketRiwayat] WHERE {0}; DELETE FROM [ViewPengirimanPaketRiwayat] WHERE {0};"
	''' <summary>
	''' TRUNCATE returns no result set. AssignResult therefore reads nothing, Rows ends empty, and
	''' IsHasResult is False even when the call succeeds.
	''' </summary>
	Private FViewPengirimanPaketRiwayatT As String = "TRUNCATE TABLE [ViewPengirimanPaketRiwayat];"
	Private FViewPengirimanPaketRiwayatU As String = "UPDATE [ViewPengirimanPaketRiwayat] SET [NoPengiriman] = @pNoPengiriman, [TglPengiriman] = @pTglPengiriman, [TipeCustomer] = @pTipeCustomer, [NamaCustomer] = @pNamaCustomer, [NamaPenerima] = @pNamaPenerima, [AlamatPenerima] = @pAlamatPenerima, [KodePickup] = @pKodePickup, [PickupPoint] = @pPickupPoint, [KodeDestinasi] = @pKodeDestinasi, [DestinationPoint] = @pDestinationPoint, [KodeProduk] = @pKodeProduk, [NamaProduk] = @pNamaProduk, [FlagProduk] = @pFlagProduk, [Qty] = @pQty, [BeratFinal] = @pBeratFinal, [PaketKonten] = @pPaketKonten, [TotalBiayaKirim] = @pTotalBiayaKirim, [KodeAgen] = @pKodeAgen, [NamaAgenPembuat] = @pNamaAgenPembuat, [KodeAgenPenerima] = @pKodeAgenPenerima, [NamaAgenPenerima] = @pNamaAgenPenerima, [FlagKoli] = @pFlagKoli, [KoliAkhir] = @pKoliAkhir WHERE ; SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketRiwayat] WHERE ;"
	''' <summary>
	''' {0} is the filter, used twice, and {1} is a raw SET list such as "[FlagKoli] = 'Y'". The
	''' SELECT runs first, so Rows holds the matched rows with their values from before the update.
	''' </summary>
	Private FViewPengirimanPaketRiwayatUF As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketRiwayat] WHERE {0}; UPDATE [ViewPengirimanPaketRiwayat] SET {1} WHERE {0};"


	' Constructor '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

	Public Sub New(pConnectionString As String)
		' Stores the connection string that every method uses to open a fresh connection per call
		' when no transaction object is present.
		ConnectionString = pConnectionString
	End Sub

	''' <summary>
	''' Only the reference is kept, so the caller and this object share the same SqlTrans. Each
	''' method overwrites its SqlCmd text, type, timeout and parameters, so command state set
	''' elsewhere does not survive a call here.
	''' </summary>
	Public Sub New(ByRef pSqlTransaction As SqlTrans)
		SqlTransObj = pSqlTransaction
	End Sub


	' Read ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

	Public Function GetData() As ExecutionResult
		' Starts with a new result each call, so fields from a previous call never leak into this
		' one.
		Dim Result As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		' prepare
		If SqlTransObj Is Nothing Then
			' A new command and connection are created per call and released at the end of the
			' method, so no connection outlives the call.
			cmd = New SqlCommand
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = CommandTimeout
			cmd.CommandText = FViewPengirimanPaketRiwayatSA
			' Opening happens before the Try. A bad connection string or an unreachable server
			' raises an exception straight to the caller, and LastExecutionResult keeps its
			' previous value.
			cmd.Connection.Open()
		Else
			' Transaction path. The shared command already carries its connection and transaction,
			' so only the text and settings are replaced.
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketRiwayatSA
		End If
		' execute
		Try
			If SqlTransObj Is Nothing Then
				dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				' Removes parameters left by an earlier Insert or Update on the shared command, so
				' they are not sent with this parameterless text.
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' AssignResult replaces Rows with every row read and reports whether at least one
			' arrived.
			Result.IsHasResult = AssignResult(dr)
			' The reader must be closed before the shared connection runs another command. On the
			' own-connection path CloseConnection also closes the connection here.
			dr.Close() : dr = Nothing
			' Zero rows gives EMPTY instead of SUCCESS, so callers can tell "no match" apart from
			' FAILED without checking Rows.
			If Rows.Count = 0 Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			' A failure partway through reading leaves Rows holding the rows added before the
			' error, since AssignResult cleared it first.
			If dr IsNot Nothing Then dr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		' Only resources this method created are released. Closing an already closed connection
		' does nothing, so this is correct whether CommandBehaviour closed it or not.
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	''' <summary>
	''' Same flow as GetData but with the key-lookup text. IsKeyAvailable and the own-connection
	''' path of Update call it and rely on its effect on Rows.
	''' </summary>
	Public Function GetDataByKey() As ExecutionResult
		Dim Result As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		' prepare
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = CommandTimeout
			cmd.CommandText = FViewPengirimanPaketRiwayatSK
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketRiwayatSK
		End If
		' execute
		Try
			If SqlTransObj Is Nothing Then
				dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
			Result.IsHasResult = AssignResult(dr)
			dr.Close() : dr = Nothing
			If Rows.Count = 0 Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If dr IsNot Nothing Then dr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	''' <summary>
	''' Same flow as GetData, with the caller's condition placed after WHERE. An empty Filter leaves
	''' "WHERE ;", which the server rejects, so the result comes back FAILED with its message.
	''' </summary>
	Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		' prepare
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = CommandTimeout
			' Formatting happens once per branch, so both paths run identical SQL for the same
			' Filter.
			cmd.CommandText = String.Format(FViewPengirimanPaketRiwayatSAF, Filter)
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FViewPengirimanPaketRiwayatSAF, Filter)
		End If
		' execute
		Try
			If SqlTransObj Is Nothing Then
				dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
			Result.IsHasResult = AssignResult(dr)
			dr.Close() : dr = Nothing
			If Rows.Count = 0 Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If dr IsNot Nothing Then dr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	''' <summary>
	''' Same flow as GetDataFilter with a row limit. NumberOfRows 0 gives "TOP 0", which returns
	''' nothing and so yields EMPTY. A negative number makes the server raise an error, caught as
	''' FAILED.
	''' </summary>
	Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		' prepare
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = CommandTimeout
			' Filter fills {0} and NumberOfRows fills {1}, even though the row count appears first
			' in the SQL text.
			cmd.CommandText = String.Format(FViewPengirimanPaketRiwayatSAFTOPN, Filter, NumberOfRows)
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FViewPengirimanPaketRiwayatSAFTOPN, Filter, NumberOfRows)
		End If
		' execute
		Try
			If SqlTransObj Is Nothing Then
				dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
			Result.IsHasResult = AssignResult(dr)
			dr.Close() : dr = Nothing
			If Rows.Count = 0 Then
				Result.Result = RESULTTYPE.EMPTY
			Else
				Result.Result = RESULTTYPE.SUCCESS
			End If
		Catch ex As Exception
			If dr IsNot Nothing Then dr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function


	' Create ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

	Public Function Insert(ByVal pNoPengiriman As Object, ByVal pTglPengiriman As Object, ByVal pTipeCustomer As Object, ByVal pNamaCustomer As Object, ByVal pNamaPenerima As Object, ByVal pAlamatPenerima As Object, ByVal pKodePickup As Object, ByVal pPickupPoint As Object, ByVal pKodeDestinasi As Object, ByVal pDestinationPoint As Object, ByVal pKodeProduk As Object, ByVal pNamaProduk As Object, ByVal pFlagProduk As Object, ByVal pQty As Object, ByVal pBeratFinal As Object, ByVal pPaketKonten As Object, ByVal pTotalBiayaKirim As Object, ByVal pKodeAgen As Object, ByVal pNamaAgenPembuat As Object, ByVal pKodeAgenPenerima As Object, ByVal pNamaAgenPenerima As Object, ByVal pFlagKoli As Object, ByVal pKoliAkhir As Object) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		' prepare
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = CommandTimeout
			cmd.CommandText = FViewPengirimanPaketRiwayatI
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketRiwayatI
		End If
		' execute
		Try
			If SqlTransObj Is Nothing Then
				' VarChar parameters are given no size, so the client sets the size from each
				' value. Decimal ones have no precision or scale set.
				cmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
				' Parameters are reached by position 0 to 22, which is their Add order. Inserting
				' a new parameter in the middle would shift every later index.
				cmd.Parameters(0).Value = IIf(pNoPengiriman Is Nothing, DBNull.Value, pNoPengiriman)
				cmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
				cmd.Parameters(1).Value = IIf(pTglPengiriman Is Nothing, DBNull.Value, pTglPengiriman)
				cmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
				cmd.Parameters(2).Value = IIf(pTipeCustomer Is Nothing, DBNull.Value, pTipeCustomer)
				cmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
				cmd.Parameters(3).Value = IIf(pNamaCustomer Is Nothing, DBNull.Value, pNamaCustomer)
				cmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
				cmd.Parameters(4).Value = IIf(pNamaPenerima Is Nothing, DBNull.Value, pNamaPenerima)
				cmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
				cmd.Parameters(5).Value = IIf(pAlamatPenerima Is Nothing, DBNull.Value, pAlamatPenerima)
				cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
				cmd.Parameters(6).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
				cmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
				cmd.Parameters(7).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
				cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
				cmd.Parameters(8).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
				cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
				cmd.Parameters(9).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
				cmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
				cmd.Parameters(10).Value = IIf(pKodeProduk Is Nothing, DBNull.Value, pKodeProduk)
				cmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
				cmd.Parameters(11).Value = IIf(pNamaProduk Is Nothing, DBNull.Value, pNamaProduk)
				cmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
				cmd.Parameters(12).Value = IIf(pFlagProduk Is Nothing, DBNull.Value, pFlagProduk)
				cmd.Parameters.Add("@pQty", SqlDbType.Int)
				cmd.Parameters(13).Value = IIf(pQty Is Nothing, DBNull.Value, pQty)
				cmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
				cmd.Parameters(14).Value = IIf(pBeratFinal Is Nothing, DBNull.Value, pBeratFinal)
				cmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
				cmd.Parameters(15).Value = IIf(pPaketKonten Is Nothing, DBNull.Value, pPaketKonten)
				cmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
				cmd.Parameters(16).Value = IIf(pTotalBiayaKirim Is Nothing, DBNull.Value, pTotalBiayaKirim)
				cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
				cmd.Parameters(17).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
				cmd.Parameters.Add("@pNamaAgenPembuat", SqlDbType.VarChar)
				cmd.Parameters(18).Value = IIf(pNamaAgenPembuat Is Nothing, DBNull.Value, pNamaAgenPembuat)
				cmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
				cmd.Parameters(19).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
				cmd.Parameters.Add("@pNamaAgenPenerima", SqlDbType.VarChar)
				cmd.Parameters(20).Value = IIf(pNamaAgenPenerima Is Nothing, DBNull.Value, pNamaAgenPenerima)
				cmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
				cmd.Parameters(21).Value = IIf(pFlagKoli Is Nothing, DBNull.Value, pFlagKoli)
				cmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
				cmd.Parameters(22).Value = IIf(pKoliAkhir Is Nothing, DBNull.Value, pKoliAkhir)
				' Runs the INSERT and its following SELECT as one batch. The reader exposes the
				' SELECT's rows.
				dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				' Clears parameters left by an earlier call on the shared command; otherwise Add
				' would fail on duplicate names and the indexes would not start at 0.
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pNoPengiriman Is Nothing, DBNull.Value, pNoPengiriman)
				SqlTransObj.SqlCmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTglPengiriman Is Nothing, DBNull.Value, pTglPengiriman)
				SqlTransObj.SqlCmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pTipeCustomer Is Nothing, DBNull.Value, pTipeCustomer)
				SqlTransObj.SqlCmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pNamaCustomer Is Nothing, DBNull.Value, pNamaCustomer)
				SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pNamaPenerima Is Nothing, DBNull.Value, pNamaPenerima)
				SqlTransObj.SqlCmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pAlamatPenerima Is Nothing, DBNull.Value, pAlamatPenerima)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
				SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
				SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pKodeProduk Is Nothing, DBNull.Value, pKodeProduk)
				SqlTransObj.SqlCmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pNamaProduk Is Nothing, DBNull.Value, pNamaProduk)
				SqlTransObj.SqlCmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pFlagProduk Is Nothing, DBNull.Value, pFlagProduk)
				SqlTransObj.SqlCmd.Parameters.Add("@pQty", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pQty Is Nothing, DBNull.Value, pQty)
				SqlTransObj.SqlCmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pBeratFinal Is Nothing, DBNull.Value, pBeratFinal)
				SqlTransObj.SqlCmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pPaketKonten Is Nothing, DBNull.Value, pPaketKonten)
				SqlTransObj.SqlCmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pTotalBiayaKirim Is Nothing, DBNull.Value, pTotalBiayaKirim)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
				SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgenPembuat", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pNamaAgenPembuat Is Nothing, DBNull.Value, pNamaAgenPembuat)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(19).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
				SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgenPenerima", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(20).Value = IIf(pNamaAgenPenerima Is Nothing, DBNull.Value, pNamaAgenPenerima)
				SqlTransObj.SqlCmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(21).Value = IIf(pFlagKoli Is Nothing, DBNull.Value, pFlagKoli)
				SqlTransObj.SqlCmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(22).Value = IIf(pKoliAkhir Is Nothing, DBNull.Value, pKoliAkhir)
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' Rows is refilled from the SELECT that follows the INSERT. Without an exception the
			' result is SUCCESS even when that SELECT returned nothing, unlike the read methods,
			' which report EMPTY.
			Result.IsHasResult = AssignResult(dr)
			dr.Close() : dr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			' On failure Rows may hold a partial load, and nothing here undoes a row the server
			' already inserted outside a transaction.
			If dr IsNot Nothing Then dr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function


	' Delete ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

	Public Function DeleteByKey() As ExecutionResult
		Dim Result As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		' prepare
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = CommandTimeout
			cmd.CommandText = FViewPengirimanPaketRiwayatD
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketRiwayatD
		End If
		' execute
		Try
			If SqlTransObj Is Nothing Then
				dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' IsHasResult reports whether the SELECT part found rows. It does not confirm how many
			' rows the DELETE removed.
			Result.IsHasResult = AssignResult(dr)
			dr.Close() : dr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If dr IsNot Nothing Then dr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	''' <summary>
	''' Loads the rows matching Filter into Rows, then deletes them in the same batch. With an empty
	''' Rows afterwards and SUCCESS, nothing matched.
	''' </summary>
	Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		' prepare
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = CommandTimeout
			' The same Filter text fills both {0} places, so the rows reported and the rows
			' removed come from one condition.
			cmd.CommandText = String.Format(FViewPengirimanPaketRiwayatDF, Filter)
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FViewPengirimanPaketRiwayatDF, Filter)
		End If
		' execute
		Try
			If SqlTransObj Is Nothing Then
				dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
			Result.IsHasResult = AssignResult(dr)
			dr.Close() : dr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If dr IsNot Nothing Then dr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	''' <summary>
	''' Runs TRUNCATE through the same reader flow as the other methods. The reader has no rows, so
	''' Rows is emptied and IsHasResult is False even on success.
	''' </summary>
	Public Function Truncate() As ExecutionResult
		Dim Result As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		' prepare
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = CommandTimeout
			cmd.CommandText = FViewPengirimanPaketRiwayatT
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketRiwayatT
		End If
		' execute
		Try
			If SqlTransObj Is Nothing Then
				dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
			Result.IsHasResult = AssignResult(dr)
			dr.Close() : dr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If dr IsNot Nothing Then dr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function


	' Update ''''''''''''''''''''''''''''''''''''''''''''''''''''''

	Public Function BeginUpdate() As ExecutionResult
		Dim Result As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		' prepare
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = CommandTimeout
			cmd.CommandText = FViewPengirimanPaketRiwayatSK
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketRiwayatSK
		End If
		' execute
		Try
			If SqlTransObj Is Nothing Then
				dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' Rows is emptied and stays empty here, so code reading Rows after BeginUpdate sees no
			' data.
			Rows.Clear()
			While dr.Read
				' With several rows returned, each pass overwrites the same UpdateRow, so the last
				' row read is the one kept.
				UpdateRow.NoPengiriman = dr(0)
				UpdateRow.TglPengiriman = IIf(dr.IsDBNull(1), Nothing, dr(1))
				UpdateRow.TipeCustomer = IIf(dr.IsDBNull(2), Nothing, dr(2))
				UpdateRow.NamaCustomer = IIf(dr.IsDBNull(3), Nothing, dr(3))
				UpdateRow.NamaPenerima = IIf(dr.IsDBNull(4), Nothing, dr(4))
				UpdateRow.AlamatPenerima = IIf(dr.IsDBNull(5), Nothing, dr(5))
				UpdateRow.KodePickup = IIf(dr.IsDBNull(6), Nothing, dr(6))
				' Columns 0, 7, 9, 11, 12, 15, 18 and 20 are copied without an IsDBNull check.
				' These match the fields Update later sends without mapping Nothing to DBNull.
				UpdateRow.PickupPoint = dr(7)
				UpdateRow.KodeDestinasi = IIf(dr.IsDBNull(8), Nothing, dr(8))
				UpdateRow.DestinationPoint = dr(9)
				UpdateRow.KodeProduk = IIf(dr.IsDBNull(10), Nothing, dr(10))
				UpdateRow.NamaProduk = dr(11)
				UpdateRow.FlagProduk = dr(12)
				' The numeric columns use If statements and give the field Nothing when the column
				' is NULL.
				If dr.IsDBNull(13) Then UpdateRow.Qty = Nothing Else UpdateRow.Qty = dr(13)
				' Decimal columns pass through CDbl before reaching the row, so the stored value
				' goes through Double conversion.
				If dr.IsDBNull(14) Then UpdateRow.BeratFinal = Nothing Else UpdateRow.BeratFinal = CDbl(dr(14))
				UpdateRow.PaketKonten = dr(15)
				If dr.IsDBNull(16) Then UpdateRow.TotalBiayaKirim = Nothing Else UpdateRow.TotalBiayaKirim = CDbl(dr(16))
				UpdateRow.KodeAgen = IIf(dr.IsDBNull(17), Nothing, dr(17))
				UpdateRow.NamaAgenPembuat = dr(18)
				UpdateRow.KodeAgenPenerima = IIf(dr.IsDBNull(19), Nothing, dr(19))
				UpdateRow.NamaAgenPenerima = dr(20)
				UpdateRow.FlagKoli = IIf(dr.IsDBNull(21), Nothing, dr(21))
				If dr.IsDBNull(22) Then UpdateRow.KoliAkhir = Nothing Else UpdateRow.KoliAkhir = dr(22)
			End While
			' Closing here matters on the transaction path, where the shared connection cannot
			' start the next command while this reader is open.
			dr.Close() : dr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If dr IsNot Nothing Then dr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	''' <summary>
	''' Sends every UpdateRow field to the U statement. Call BeginUpdate and edit UpdateRow first,
	''' or the values written are whatever UpdateRow currently holds.
	''' </summary>
	Public Function Update() As ExecutionResult
		Dim Result As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		' prepare
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = CommandTimeout
			cmd.CommandText = FViewPengirimanPaketRiwayatU
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketRiwayatU
		End If
		' execute
		Try
			If SqlTransObj Is Nothing Then
				' The own-connection path first runs GetDataByKey on a separate connection. That
				' replaces Rows and LastExecutionResult, and its return value is discarded. The
				' transaction path has no such step.
				GetDataByKey()
				cmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
				' NoPengiriman, PickupPoint, DestinationPoint, NamaProduk, FlagProduk,
				' PaketKonten, the two agent names, Qty, BeratFinal and KoliAkhir are assigned as
				' is. The rest turn Nothing into DBNull.
				cmd.Parameters(0).Value = UpdateRow.NoPengiriman
				cmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
				cmd.Parameters(1).Value = IIf(UpdateRow.TglPengiriman Is Nothing, DBNull.Value, UpdateRow.TglPengiriman)
				cmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
				cmd.Parameters(2).Value = IIf(UpdateRow.TipeCustomer Is Nothing, DBNull.Value, UpdateRow.TipeCustomer)
				cmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
				cmd.Parameters(3).Value = IIf(UpdateRow.NamaCustomer Is Nothing, DBNull.Value, UpdateRow.NamaCustomer)
				cmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
				cmd.Parameters(4).Value = IIf(UpdateRow.NamaPenerima Is Nothing, DBNull.Value, UpdateRow.NamaPenerima)
				cmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
				cmd.Parameters(5).Value = IIf(UpdateRow.AlamatPenerima Is Nothing, DBNull.Value, UpdateRow.AlamatPenerima)
				cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
				cmd.Parameters(6).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
				cmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
				cmd.Parameters(7).Value = UpdateRow.PickupPoint
				cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
				cmd.Parameters(8).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
				cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
				cmd.Parameters(9).Value = UpdateRow.DestinationPoint
				cmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
				cmd.Parameters(10).Value = IIf(UpdateRow.KodeProduk Is Nothing, DBNull.Value, UpdateRow.KodeProduk)
				cmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
				cmd.Parameters(11).Value = UpdateRow.NamaProduk
				cmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
				cmd.Parameters(12).Value = UpdateRow.FlagProduk
				cmd.Parameters.Add("@pQty", SqlDbType.Int)
				' Qty, BeratFinal and KoliAkhir go out unchanged, matching how BeginUpdate stored
				' them.
				cmd.Parameters(13).Value = UpdateRow.Qty
				cmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
				cmd.Parameters(14).Value = UpdateRow.BeratFinal
				cmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
				cmd.Parameters(15).Value = UpdateRow.PaketKonten
				cmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
				cmd.Parameters(16).Value = IIf(UpdateRow.TotalBiayaKirim Is Nothing, DBNull.Value, UpdateRow.TotalBiayaKirim)
				cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
				cmd.Parameters(17).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
				cmd.Parameters.Add("@pNamaAgenPembuat", SqlDbType.VarChar)
				cmd.Parameters(18).Value = UpdateRow.NamaAgenPembuat
				cmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
				cmd.Parameters(19).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerima)
				cmd.Parameters.Add("@pNamaAgenPenerima", SqlDbType.VarChar)
				cmd.Parameters(20).Value = UpdateRow.NamaAgenPenerima
				cmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
				cmd.Parameters(21).Value = IIf(UpdateRow.FlagKoli Is Nothing, DBNull.Value, UpdateRow.FlagKoli)
				cmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
				cmd.Parameters(22).Value = UpdateRow.KoliAkhir
				' Runs the UPDATE followed by its SELECT. The reader exposes that SELECT's rows.
				dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				' Clears parameters from a previous call so the Add sequence below again occupies
				' positions 0 to 22.
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(0).Value = UpdateRow.NoPengiriman
				SqlTransObj.SqlCmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
				SqlTransObj.SqlCmd.Parameters(1).Value = IIf(UpdateRow.TglPengiriman Is Nothing, DBNull.Value, UpdateRow.TglPengiriman)
				SqlTransObj.SqlCmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.TipeCustomer Is Nothing, DBNull.Value, UpdateRow.TipeCustomer)
				SqlTransObj.SqlCmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.NamaCustomer Is Nothing, DBNull.Value, UpdateRow.NamaCustomer)
				SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.NamaPenerima Is Nothing, DBNull.Value, UpdateRow.NamaPenerima)
				SqlTransObj.SqlCmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.AlamatPenerima Is Nothing, DBNull.Value, UpdateRow.AlamatPenerima)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
				SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(7).Value = UpdateRow.PickupPoint
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
				SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(9).Value = UpdateRow.DestinationPoint
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.KodeProduk Is Nothing, DBNull.Value, UpdateRow.KodeProduk)
				SqlTransObj.SqlCmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(11).Value = UpdateRow.NamaProduk
				SqlTransObj.SqlCmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(12).Value = UpdateRow.FlagProduk
				SqlTransObj.SqlCmd.Parameters.Add("@pQty", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(13).Value = UpdateRow.Qty
				SqlTransObj.SqlCmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(14).Value = UpdateRow.BeratFinal
				SqlTransObj.SqlCmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(15).Value = UpdateRow.PaketKonten
				SqlTransObj.SqlCmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
				SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.TotalBiayaKirim Is Nothing, DBNull.Value, UpdateRow.TotalBiayaKirim)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(17).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
				SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgenPembuat", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(18).Value = UpdateRow.NamaAgenPembuat
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(19).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerima)
				SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgenPenerima", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(20).Value = UpdateRow.NamaAgenPenerima
				SqlTransObj.SqlCmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
				SqlTransObj.SqlCmd.Parameters(21).Value = IIf(UpdateRow.FlagKoli Is Nothing, DBNull.Value, UpdateRow.FlagKoli)
				SqlTransObj.SqlCmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
				SqlTransObj.SqlCmd.Parameters(22).Value = UpdateRow.KoliAkhir
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
			' Rows is refilled from the SELECT after the UPDATE. SUCCESS only means no exception
			' occurred.
			Result.IsHasResult = AssignResult(dr)
			dr.Close() : dr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If dr IsNot Nothing Then dr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function
	''' <summary>
	''' Applies a caller-written SET list to every row matching a caller-written condition. Rows
	''' receives the matching rows as they were before the change, because the SELECT runs first.
	''' </summary>
	Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
		Dim Result As New ExecutionResult
		Dim cmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		' prepare
		If SqlTransObj Is Nothing Then
			cmd = New SqlCommand
			cmd.Connection = New SqlConnection(ConnectionString)
			cmd.CommandType = CommandType.Text
			cmd.CommandTimeout = CommandTimeout
			' For example, Filter "[Qty] = 0" with SetValues "[FlagKoli] = NULL" gives "SELECT ...
			' WHERE [Qty] = 0; UPDATE [ViewPengirimanPaketRiwayat] SET [FlagKoli] = NULL WHERE
			' [Qty] = 0;".
			cmd.CommandText = String.Format(FViewPengirimanPaketRiwayatUF, Filter, SetValues)
			cmd.Connection.Open()
		Else
			SqlTransObj.SqlCmd.CommandType = CommandType.Text
			SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
			SqlTransObj.SqlCmd.CommandText = String.Format(FViewPengirimanPaketRiwayatUF, Filter, SetValues)
		End If
		' execute
		Try
			If SqlTransObj Is Nothing Then
				dr = cmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
			Result.IsHasResult = AssignResult(dr)
			dr.Close() : dr = Nothing
			Result.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If dr IsNot Nothing Then dr.Close()
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		If SqlTransObj Is Nothing Then
			cmd.Connection.Close()
			cmd.Dispose()
		End If
		LastExecutionResult = Result
		Return Result
	End Function

	' Bulk Insert '''''''''''''''''''''''''''''''''''''''''''''''''''''''''

	Public Function BulkInsert() As ExecutionResult
		Dim Result As New ExecutionResult
		Try
			' Columns are added with no type, so each is a String column and every value is held
			' as text until the server converts it during the copy.
			Dim dt As New DataTable("ViewPengirimanPaketRiwayat")
			' With no column mappings set, SqlBulkCopy matches these columns to the destination by
			' position. The order here must match the destination's column order.
			dt.Columns.Add("NoPengiriman")
			dt.Columns.Add("TglPengiriman")
			dt.Columns.Add("TipeCustomer")
			dt.Columns.Add("NamaCustomer")
			dt.Columns.Add("NamaPenerima")
			dt.Columns.Add("AlamatPenerima")
			dt.Columns.Add("KodePickup")
			dt.Columns.Add("PickupPoint")
			dt.Columns.Add("KodeDestinasi")
			dt.Columns.Add("DestinationPoint")
			dt.Columns.Add("KodeProduk")
			dt.Columns.Add("NamaProduk")
			dt.Columns.Add("FlagProduk")
			dt.Columns.Add("Qty")
			dt.Columns.Add("BeratFinal")
			dt.Columns.Add("PaketKonten")
			dt.Columns.Add("TotalBiayaKirim")
			dt.Columns.Add("KodeAgen")
			dt.Columns.Add("NamaAgenPembuat")
			dt.Columns.Add("KodeAgenPenerima")
			dt.Columns.Add("NamaAgenPenerima")
			dt.Columns.Add("FlagKoli")
			dt.Columns.Add("KoliAkhir")
			For Each r As ViewPengirimanPaketRiwayatRow In InsertRow
				' RowArray must supply values in the same 23-column order. Adding an array longer
				' than the column count throws, and the whole copy is reported as FAILED.
				dt.Rows.Add(r.RowArray)
			Next
			If SqlTransObj Is Nothing Then
				Using SqlCon As New SqlConnection(ConnectionString)
					SqlCon.Open()
					' Without a transaction the copy runs with default options on its own
					' connection. That connection is closed by the Using block even if
					' WriteToServer throws.
					Using bcp As New SqlBulkCopy(SqlCon)
						bcp.DestinationTableName = "ViewPengirimanPaketRiwayat"
						bcp.WriteToServer(dt)
					End Using
					dt.Dispose()
					Result.Result = RESULTTYPE.SUCCESS
				End Using
			Else
				' Passing the shared connection and its SqlTrn makes the copied rows commit or
				' roll back together with the caller's other work in that transaction.
				Using bcp As New SqlBulkCopy( _
						SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
					bcp.DestinationTableName = "ViewPengirimanPaketRiwayat"
					bcp.WriteToServer(dt)
				End Using
				dt.Dispose()
				Result.Result = RESULTTYPE.SUCCESS
			End If
			' Reached only when the copy raised no exception, so a failed copy keeps the staged
			' rows in InsertRow.
			InsertRow.Clear()
		Catch ex As Exception
			' Failures from building the table or from the copy both end here. The DataTable is
			' not disposed on this path.
			Result.MessageException = ex.Message
			Result.Result = RESULTTYPE.FAILED
		End Try
		LastExecutionResult = Result
		Return Result
	End Function


	' Comon Function ''''''''''''''''''''''''''''''''''''''''''''''''''''

	Public Function IsKeyAvailable() As Boolean
		Try
			' When the lookup fails, IsHasResult is never assigned, so the answer is that
			' property's initial value, not a statement that the key is absent.
			If GetDataByKey().IsHasResult Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			' Rethrows with the original stack, so exceptions raised outside GetDataByKey's own
			' Try, such as a failed connection Open, reach the caller unchanged.
			Throw
		End Try
	End Function
	''' <summary>
	''' Public, so any open reader with the same 23-column order can be loaded. Columns are read by
	''' position only, and only the reader's current result set is consumed. In the batched texts
	''' that is the SELECT part.
	''' </summary>
	Public Function AssignResult(ByVal Dr As System.Data.SqlClient.SqlDataReader) As Boolean
		' Cleared before reading, so an empty reader leaves Rows empty and callers never see a mix
		' of old and new rows.
		Rows.Clear()
		Do While Dr.Read
			Dim r As New ViewPengirimanPaketRiwayatRow
			' NoPengiriman, PickupPoint, DestinationPoint, NamaProduk, FlagProduk, PaketKonten and
			' the two agent names are assigned with no NULL check, unlike the IIf-wrapped fields.
			r.NoPengiriman = Dr(0)
			r.TglPengiriman = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
			r.TipeCustomer = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
			r.NamaCustomer = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
			r.NamaPenerima = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
			r.AlamatPenerima = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
			r.KodePickup = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
			r.PickupPoint = Dr(7)
			r.KodeDestinasi = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
			r.DestinationPoint = Dr(9)
			r.KodeProduk = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
			r.NamaProduk = Dr(11)
			r.FlagProduk = Dr(12)
			' The numeric fields use an If statement. A NULL column gives the field Nothing, and
			' the decimal ones go through CDbl otherwise.
			If Dr.IsDBNull(13) Then r.Qty = Nothing Else r.Qty = Dr(13)
			If Dr.IsDBNull(14) Then r.BeratFinal = Nothing Else r.BeratFinal = CDbl(Dr(14))
			r.PaketKonten = Dr(15)
			If Dr.IsDBNull(16) Then r.TotalBiayaKirim = Nothing Else r.TotalBiayaKirim = CDbl(Dr(16))
			r.KodeAgen = IIf(Dr.IsDBNull(17), Nothing, Dr(17))
			r.NamaAgenPembuat = Dr(18)
			r.KodeAgenPenerima = IIf(Dr.IsDBNull(19), Nothing, Dr(19))
			r.NamaAgenPenerima = Dr(20)
			r.FlagKoli = IIf(Dr.IsDBNull(21), Nothing, Dr(21))
			If Dr.IsDBNull(22) Then r.KoliAkhir = Nothing Else r.KoliAkhir = Dr(22)
			' Each row gets its own new object, so entries in Rows never share state with each
			' other or with UpdateRow.
			Rows.Add(r)
		Loop
		' True when at least one row was read. With one row returned this is True and Row gives
		' that row.
		If Rows.Count > 0 Then Return True Else Return False
	End Function

End Class
