Imports System.Data.SqlClient

''' <summary>
''' Holds one ViewTicket query result in memory in Rows and sends SQL Server commands against the
''' ViewTicket object. It works either on its own short-lived connection built from ConnectionString
''' or on the command of a SqlTrans passed to the second constructor. Every database method follows
''' the same steps: pick the command for the current mode, run ExecuteReader inside a Try, load any
''' returned rows through AssignResult, and store the outcome in LastExecutionResult. Errors inside
''' the Try become a FAILED result carrying the exception message and are not thrown.
''' </summary>
Public Class ViewTicket

#Region "Property"
    ''' <summary>
    ''' Read only when no SqlTrans was given. In that mode each call opens a new SqlConnection from
    ''' this string and closes it before returning. The transaction constructor leaves it empty, and
    ''' that mode never reads it.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the own-connection path. With the default CloseConnection,
    ''' closing the reader also closes its connection, so the later Cmd.Connection.Close finds the
    ''' connection already closed. The transaction path calls ExecuteReader without this value, so
    ''' the caller's connection stays open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Every database method overwrites this with the same object it returns, so it reflects the
    ''' most recent call. In connection mode that includes the inner GetDataByKey call that Update
    ''' and UpdateNoSelect make before their own statement runs.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' AssignResult replaces the whole list on each call that reaches it. A method whose
    ''' ExecuteReader throws never reaches AssignResult, so the rows from the previous call remain.
    ''' </summary>
    Public Rows As New List(Of ViewTicketRow)
    ''' <summary>
    ''' Shortcut to the first loaded row. List indexing throws ArgumentOutOfRangeException when Rows
    ''' is empty, so check RowCount or an EMPTY result before reading it.
    ''' </summary>
    Public ReadOnly Property Row As ViewTicketRow
        Get
            Return Rows(0)
        End Get
    End Property
    ''' <summary>
    ''' Number of rows loaded by the last AssignResult. It is zero after commands whose batch
    ''' returns no rows, such as InsertNoSelect, UpdateNoSelect or Truncate, even when those
    ''' commands succeed.
    ''' </summary>
    Public ReadOnly Property RowCount As Int32
        Get
            Return Rows.Count
        End Get
    End Property
    ''' <summary>
    ''' Working copy for the keyed update flow. BeginUpdate fills it from the database, the caller
    ''' edits its fields in place, and Update or UpdateNoSelect send every field as a parameter. The
    ''' same instance is reused across calls, so a field keeps its value until something overwrites
    ''' it.
    ''' </summary>
    Public UpdateRow As New ViewTicketRow
    ''' <summary>
    ''' Staging list for BulkInsert. Callers add rows here, and BulkInsert clears the list only
    ''' after a successful copy, so a failed copy leaves the rows in place for another attempt.
    ''' </summary>
    Public InsertRow As New List(Of ViewTicketRow)
    ''' <summary>
    ''' Pairs of raw column name and display name. PrepareNewColName rebuilds the list on each read
    ''' of ViewTicketDataTable, and the list is handed to Common.ReplaceColumnName there.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' Builds a new DataTable on every read from the current Rows. A table returned earlier does
    ''' not see later changes to Rows, and each read pays for a full copy of the list.
    ''' </summary>
    Public ReadOnly Property ViewTicketDataTable As DataTable
        Get
            ' Unlike BulkInsert's untyped table, these columns have declared types: Harga is
            ' Decimal and the date fields are Date. Each row value must therefore convert to its
            ' column's type when the row is added, or Rows.Add throws.
            Dim resultdt As New DataTable("ViewTicket")
            resultdt.Columns.Add("KodeTiket", GetType(String))
            resultdt.Columns.Add("KodePerjalanan", GetType(String))
            resultdt.Columns.Add("NomorBangku", GetType(String))
            resultdt.Columns.Add("NamaPenumpang", GetType(String))
            resultdt.Columns.Add("NoHP", GetType(String))
            resultdt.Columns.Add("Harga", GetType(Decimal))
            resultdt.Columns.Add("ScanTiket", GetType(String))
            resultdt.Columns.Add("TanggalScan", GetType(Date))
            resultdt.Columns.Add("KodePickup", GetType(String))
            resultdt.Columns.Add("KodeDestinasi", GetType(String))
            resultdt.Columns.Add("KodeAgen", GetType(String))
            resultdt.Columns.Add("CB", GetType(String))
            resultdt.Columns.Add("CO", GetType(Date))
            resultdt.Columns.Add("MB", GetType(String))
            resultdt.Columns.Add("MO", GetType(Date))
            resultdt.Columns.Add("WaktuKeberangkatan", GetType(Date))
            resultdt.Columns.Add("PickupPoint", GetType(String))
            resultdt.Columns.Add("DestinationPoint", GetType(String))
            resultdt.Columns.Add("NamaAgen", GetType(String))
            resultdt.Columns.Add("ServiceRoute", GetType(String))
            resultdt.Columns.Add("KodeRute", GetType(String))
            resultdt.Columns.Add("KodeTipeBus", GetType(String))
            resultdt.Columns.Add("NamaTipeBus", GetType(String))
            resultdt.Columns.Add("Route", GetType(String))
            resultdt.Columns.Add("Catatan", GetType(String))
            resultdt.Columns.Add("NoPlatKendaraan", GetType(String))
            resultdt.Columns.Add("JudulMenu", GetType(String))
            resultdt.Columns.Add("BookingId", GetType(String))
            resultdt.Columns.Add("WaktuSampai", GetType(Date))
            For Each r As ViewTicketRow In Rows
                ' Values are matched to columns by position. The argument order here must mirror
                ' the Columns.Add order above; adding a column in one place but not the other
                ' shifts every later value into the wrong column or breaks its type conversion.
                resultdt.Rows.Add(r.KodeTiket, r.KodePerjalanan, r.NomorBangku, r.NamaPenumpang, r.NoHP, r.Harga, r.ScanTiket, _
                                  r.TanggalScan, r.KodePickup, r.KodeDestinasi, r.KodeAgen, r.CB, r.CO, r.MB, r.MO, r.WaktuKeberangkatan, _
                                  r.PickupPoint, r.DestinationPoint, r.NamaAgen, r.ServiceRoute, r.KodeRute, r.KodeTipeBus, r.NamaTipeBus, _
                                  r.Route, r.Catatan, r.NoPlatKendaraan, r.JudulMenu, r.BookingId, r.WaktuSampai)
            Next
            ' The name pairs are rebuilt here, after the data is loaded, so they are ready even
            ' when PrepareNewColName was never called directly. The property returns whatever
            ' Common.ReplaceColumnName produces from this table and the pair list.
            PrepareNewColName()
            Return Common.ReplaceColumnName(resultdt, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Clears the list before adding, so repeated calls, one per ViewTicketDataTable read, never
    ''' pile up duplicate pairs. Each pair holds the raw name first and a spaced form second, split
    ''' at each capital letter. For example, KodeTiket becomes Kode Tiket and NoHP becomes No H P,
    ''' while single-word names such as Harga or Route map to themselves.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodeTiket", "Kode Tiket"))
        SubColNameList.Add(New SubsColName("KodePerjalanan", "Kode Perjalanan"))
        SubColNameList.Add(New SubsColName("NomorBangku", "Nomor Bangku"))
        SubColNameList.Add(New SubsColName("NamaPenumpang", "Nama Penumpang"))
        SubColNameList.Add(New SubsColName("NoHP", "No H P"))
        SubColNameList.Add(New SubsColName("Harga", "Harga"))
        SubColNameList.Add(New SubsColName("ScanTiket", "Scan Tiket"))
        SubColNameList.Add(New SubsColName("TanggalScan", "Tanggal Scan"))
        SubColNameList.Add(New SubsColName("KodePickup", "Kode Pickup"))
        SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
        SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
        SubColNameList.Add(New SubsColName("WaktuKeberangkatan", "Waktu Keberangkatan"))
        SubColNameList.Add(New SubsColName("PickupPoint", "Pickup Point"))
        SubColNameList.Add(New SubsColName("DestinationPoint", "Destination Point"))
        SubColNameList.Add(New SubsColName("NamaAgen", "Nama Agen"))
        SubColNameList.Add(New SubsColName("ServiceRoute", "Service Route"))
        SubColNameList.Add(New SubsColName("KodeRute", "Kode Rute"))
        SubColNameList.Add(New SubsColName("KodeTipeBus", "Kode Tipe Bus"))
        SubColNameList.Add(New SubsColName("NamaTipeBus", "Nama Tipe Bus"))
        SubColNameList.Add(New SubsColName("Route", "Route"))
        SubColNameList.Add(New SubsColName("Catatan", "Catatan"))
        SubColNameList.Add(New SubsColName("NoPlatKendaraan", "No Plat Kendaraan"))
        SubColNameList.Add(New SubsColName("JudulMenu", "Judul Menu"))
        SubColNameList.Add(New SubsColName("BookingId", "Booking Id"))
        SubColNameList.Add(New SubsColName("WaktuSampai", "Waktu Sampai"))
    End Sub
#End Region

#Region "Enum"
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Connection mode. SqlTransObj stays Nothing, so every method opens, uses and closes its own
    ''' connection built from pConnectionString.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' When set, this switches every method to transaction mode. Statements run on its shared
    ''' SqlCmd, and BulkInsert uses its SqlCon and SqlTrn. This class never opens, closes, commits
    ''' or rolls back through it; the caller owns those steps.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Transaction mode. Only the reference is stored, so all later calls share the caller's
    ''' command object. Each method overwrites that command's CommandText, CommandType,
    ''' CommandTimeout and parameters, so the caller cannot set up the command ahead of time and
    ''' expect it to survive a call here.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub
#End Region

#Region "Method,Function,Sub"

    ''' <summary>
    ''' Unfiltered select used by GetData. Its column order defines the ordinals 0 to 28 that
    ''' AssignResult and BeginUpdate read. Reordering or adding a column needs matching changes in
    ''' those readers and in ViewTicketDataTable.
    ''' </summary>
    Private FViewTicketSA As String = "SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [KodePickup], [KodeDestinasi], [KodeAgen], [CB], [CO], [MB], [MO], [WaktuKeberangkatan], [PickupPoint], [DestinationPoint], [NamaAgen], [ServiceRoute], [KodeRute], [KodeTipeBus], [NamaTipeBus], [Route], [Catatan], [NoPlatKendaraan], [JudulMenu], [BookingId], [WaktuSampai] FROM [ViewTicket];"
    ''' <summary>
    ''' Loads every row of ViewTicket into Rows. Returns EMPTY when no row comes back, SUCCESS when
    ''' at least one does, and FAILED with the exception message when execution or reading throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        ' This setup runs outside the Try. A failure in Connection.Open, such as an unreachable
        ' server or a bad connection string, reaches the caller as an exception instead of a
        ' FAILED result.
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewTicketSA
            Cmd.Connection.Open()
        Else
            ' The transaction's command is shared, so each call resets type, timeout and text.
            ' Without this, values left by the previous statement on that command would carry
            ' over.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewTicketSA
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Removes parameters that an earlier Insert or Update left on the shared command.
                ' This select uses none, and stale names would still be sent with the batch.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult clears Rows and reads the whole current result set. The flag is True
            ' only when at least one row arrived.
            Result.IsHasResult = AssignResult(Dr)
            ' The reader must be closed before the shared transaction command can run anything
            ' else on the same connection. A connection allows only one open reader unless
            ' multiple active result sets are enabled. In connection mode, with CloseConnection,
            ' closing the reader also closes the connection.
            Dr.Close()
            Dr = Nothing
            ' The read methods tell EMPTY from SUCCESS by row count alone. The write methods
            ' further down report SUCCESS whatever the number of rows returned.
            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' The reader can still be open here if reading failed partway. In that case Rows keeps
            ' the rows added before the failure. If ExecuteReader itself threw, AssignResult never
            ' ran and Rows still holds the previous call's data.
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        ' This cleanup runs after both success and a caught failure, because the Catch does not
        ' rethrow. Only a connection this method created is closed and disposed; in transaction
        ' mode the caller's connection is left untouched.
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        ' Stored before returning, so a caller that ignores the return value can still inspect the
        ' outcome afterwards.
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Key select text shared by GetDataByKey and BeginUpdate. It runs exactly as written, with no
    ''' parameters attached.
    ''' </summary>
    Private FViewTicketSK As String = "SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [KodePickup], [KodeDestinasi], [KodeAgen], [CB], [CO], [MB], [MO], [WaktuKeberangkatan], [PickupPoint], [DestinationPoint], [NamaAgen], [ServiceRoute], [KodeRute], [KodeTipeBus], [NamaTipeBus], [Route], [Catatan], [NoPlatKendaraan], [JudulMenu], [BookingId], [WaktuSampai] FROM [ViewTicket] WHERE ;"
    ''' <summary>
    ''' Runs FViewTicketSK and loads its rows into Rows, using the same EMPTY, SUCCESS and FAILED
    ''' rules as GetData. IsKeyAvailable, Update and UpdateNoSelect call this method, so its effects
    ''' on Rows and LastExecutionResult also appear through them.
    ''' </summary>
    Public Function GetDataByKey() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewTicketSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewTicketSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Nothing is added after clearing, because the key select carries no parameters.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' IsKeyAvailable decides its answer from this flag alone, so any change to how it is
            ' set changes that method's result.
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
    ''' String.Format replaces {0} with the caller's filter, so the WHERE clause accepts any T-SQL
    ''' condition.
    ''' </summary>
    Private FViewTicketSAF As String = "SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [KodePickup], [KodeDestinasi], [KodeAgen], [CB], [CO], [MB], [MO], [WaktuKeberangkatan], [PickupPoint], [DestinationPoint], [NamaAgen], [ServiceRoute], [KodeRute], [KodeTipeBus], [NamaTipeBus], [Route], [Catatan], [NoPlatKendaraan], [JudulMenu], [BookingId], [WaktuSampai] FROM [ViewTicket] WHERE {0};"
    ''' <summary>
    ''' Filter is placed verbatim after WHERE, so it must be a complete condition with its own
    ''' quoting. For example, Filter = "KodeRute = 'R1'" yields ... FROM [ViewTicket] WHERE KodeRute
    ''' = 'R1';. Braces inside Filter cause no trouble, because Filter is a format argument and not
    ''' part of the format string. An empty Filter leaves WHERE with no condition, SQL Server
    ''' rejects the statement, and the caller gets FAILED.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' Formatting happens separately in each branch. A change to how the text is built must
            ' be made in both places.
            Cmd.CommandText = String.Format(FViewTicketSAF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewTicketSAF, Filter)
        End If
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
            ' EMPTY here means the statement ran but no row matched the filter. It does not signal
            ' an error.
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
    ''' {0} takes the filter and {1} the row cap. For example, Filter "Harga &gt; 0" with
    ''' NumberOfRows 5 gives SELECT TOP 5 ... FROM [ViewTicket] WHERE Harga &gt; 0;. There is no
    ''' ORDER BY, so SQL Server chooses which matching rows fill the cap.
    ''' </summary>
    Private FViewTicketSAFTOPN As String = "SELECT TOP {1} [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [KodePickup], [KodeDestinasi], [KodeAgen], [CB], [CO], [MB], [MO], [WaktuKeberangkatan], [PickupPoint], [DestinationPoint], [NamaAgen], [ServiceRoute], [KodeRute], [KodeTipeBus], [NamaTipeBus], [Route], [Catatan], [NoPlatKendaraan], [JudulMenu], [BookingId], [WaktuSampai] FROM [ViewTicket] WHERE {0};"
    ''' <summary>
    ''' NumberOfRows 0 yields TOP 0, so Rows is emptied and EMPTY is returned. A negative value
    ''' makes SQL Server reject the statement, and the result is FAILED. Filter follows the same
    ''' verbatim rules as in GetDataFilter.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Int32) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' The arguments go in as Filter then NumberOfRows, matching {0} and {1}. An Int32
            ' formats as plain digits, so the TOP value needs no quoting.
            Cmd.CommandText = String.Format(FViewTicketSAFTOPN, Filter, NumberOfRows)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewTicketSAFTOPN, Filter, NumberOfRows)
        End If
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
            ' With a cap in force, SUCCESS says only that at least one row arrived. Rows holds at
            ' most NumberOfRows entries.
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
    ''' Parameterised insert of all 29 columns, followed by a SELECT in the same batch. The rows
    ''' that SELECT returns are what Insert loads into Rows.
    ''' </summary>
    Private FViewTicketI As String = "INSERT INTO [ViewTicket] ([KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [KodePickup], [KodeDestinasi], [KodeAgen], [CB], [CO], [MB], [MO], [WaktuKeberangkatan], [PickupPoint], [DestinationPoint], [NamaAgen], [ServiceRoute], [KodeRute], [KodeTipeBus], [NamaTipeBus], [Route], [Catatan], [NoPlatKendaraan], [JudulMenu], [BookingId], [WaktuSampai]) VALUES (@pKodeTiket, @pKodePerjalanan, @pNomorBangku, @pNamaPenumpang, @pNoHP, @pHarga, @pScanTiket, @pTanggalScan, @pKodePickup, @pKodeDestinasi, @pKodeAgen, @pCB, @pCO, @pMB, @pMO, @pWaktuKeberangkatan, @pPickupPoint, @pDestinationPoint, @pNamaAgen, @pServiceRoute, @pKodeRute, @pKodeTipeBus, @pNamaTipeBus, @pRoute, @pCatatan, @pNoPlatKendaraan, @pJudulMenu, @pBookingId, @pWaktuSampai); SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [KodePickup], [KodeDestinasi], [KodeAgen], [CB], [CO], [MB], [MO], [WaktuKeberangkatan], [PickupPoint], [DestinationPoint], [NamaAgen], [ServiceRoute], [KodeRute], [KodeTipeBus], [NamaTipeBus], [Route], [Catatan], [NoPlatKendaraan], [JudulMenu], [BookingId], [WaktuSampai] FROM [ViewTicket] WHERE ;"
    ''' <summary>
    ''' Each argument is typed Object, so callers can pass Nothing for a missing value. Nothing is
    ''' sent as DBNull. Any other value is sent as is and must convert to the parameter's SqlDbType,
    ''' for instance pHarga to Decimal and the date arguments to DateTime. Conversion errors appear
    ''' during execution and come back as FAILED.
    ''' </summary>
    Public Function Insert(ByVal pKodeTiket As Object, ByVal pKodePerjalanan As Object, ByVal pNomorBangku As Object, ByVal pNamaPenumpang As Object, ByVal pNoHP As Object, ByVal pHarga As Object, ByVal pScanTiket As Object, ByVal pTanggalScan As Object, ByVal pKodePickup As Object, ByVal pKodeDestinasi As Object, ByVal pKodeAgen As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object, ByVal pWaktuKeberangkatan As Object, ByVal pPickupPoint As Object, ByVal pDestinationPoint As Object, ByVal pNamaAgen As Object, ByVal pServiceRoute As Object, ByVal pKodeRute As Object, ByVal pKodeTipeBus As Object, ByVal pNamaTipeBus As Object, ByVal pRoute As Object, ByVal pCatatan As Object, ByVal pNoPlatKendaraan As Object, ByVal pJudulMenu As Object, ByVal pBookingId As Object, ByVal pWaktuSampai As Object) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewTicketI
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewTicketI
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Each value is set by index right after its Add, so index n must match the nth
                ' Add. Inserting a parameter in the middle without renumbering every later index
                ' puts values under the wrong names. SQL Server binds the values through the
                ' names, which match the @p placeholders in FViewTicketI.
                Cmd.Parameters.Add("@pKodeTiket", SqlDbType.VarChar)
                ' IIf evaluates both branches, which is harmless here because neither has side
                ' effects. The conversion to DBNull.Value is needed because SqlClient treats a
                ' parameter whose Value is Nothing as not supplied and fails the statement.
                Cmd.Parameters(0).Value = IIf(pKodeTiket Is Nothing, DBNull.Value, pKodeTiket)
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                Cmd.Parameters.Add("@pNomorBangku", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(pNomorBangku Is Nothing, DBNull.Value, pNomorBangku)
                Cmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(pNamaPenumpang Is Nothing, DBNull.Value, pNamaPenumpang)
                Cmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = IIf(pNoHP Is Nothing, DBNull.Value, pNoHP)
                Cmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                Cmd.Parameters(5).Value = IIf(pHarga Is Nothing, DBNull.Value, pHarga)
                Cmd.Parameters.Add("@pScanTiket", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(pScanTiket Is Nothing, DBNull.Value, pScanTiket)
                Cmd.Parameters.Add("@pTanggalScan", SqlDbType.DateTime)
                Cmd.Parameters(7).Value = IIf(pTanggalScan Is Nothing, DBNull.Value, pTanggalScan)
                Cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(12).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(14).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                Cmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                Cmd.Parameters(15).Value = IIf(pWaktuKeberangkatan Is Nothing, DBNull.Value, pWaktuKeberangkatan)
                Cmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                Cmd.Parameters(16).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
                Cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                Cmd.Parameters(17).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
                Cmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                Cmd.Parameters(18).Value = IIf(pNamaAgen Is Nothing, DBNull.Value, pNamaAgen)
                Cmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
                Cmd.Parameters(19).Value = IIf(pServiceRoute Is Nothing, DBNull.Value, pServiceRoute)
                Cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                Cmd.Parameters(20).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                Cmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(21).Value = IIf(pKodeTipeBus Is Nothing, DBNull.Value, pKodeTipeBus)
                Cmd.Parameters.Add("@pNamaTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(22).Value = IIf(pNamaTipeBus Is Nothing, DBNull.Value, pNamaTipeBus)
                Cmd.Parameters.Add("@pRoute", SqlDbType.VarChar)
                Cmd.Parameters(23).Value = IIf(pRoute Is Nothing, DBNull.Value, pRoute)
                Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                Cmd.Parameters(24).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                Cmd.Parameters(25).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
                Cmd.Parameters.Add("@pJudulMenu", SqlDbType.VarChar)
                Cmd.Parameters(26).Value = IIf(pJudulMenu Is Nothing, DBNull.Value, pJudulMenu)
                Cmd.Parameters.Add("@pBookingId", SqlDbType.VarChar)
                Cmd.Parameters(27).Value = IIf(pBookingId Is Nothing, DBNull.Value, pBookingId)
                Cmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                Cmd.Parameters(28).Value = IIf(pWaktuSampai Is Nothing, DBNull.Value, pWaktuSampai)
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The transaction branch repeats the same 29 parameters on the shared command,
                ' after clearing whatever the previous call left there. Keep both branches in step
                ' whenever a column is added, removed or retyped.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTiket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeTiket Is Nothing, DBNull.Value, pKodeTiket)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNomorBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pNomorBangku Is Nothing, DBNull.Value, pNomorBangku)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pNamaPenumpang Is Nothing, DBNull.Value, pNamaPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pNoHP Is Nothing, DBNull.Value, pNoHP)
                SqlTransObj.SqlCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pHarga Is Nothing, DBNull.Value, pHarga)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanTiket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pScanTiket Is Nothing, DBNull.Value, pScanTiket)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pTanggalScan Is Nothing, DBNull.Value, pTanggalScan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pWaktuKeberangkatan Is Nothing, DBNull.Value, pWaktuKeberangkatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pNamaAgen Is Nothing, DBNull.Value, pNamaAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(pServiceRoute Is Nothing, DBNull.Value, pServiceRoute)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(20).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(21).Value = IIf(pKodeTipeBus Is Nothing, DBNull.Value, pKodeTipeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(22).Value = IIf(pNamaTipeBus Is Nothing, DBNull.Value, pNamaTipeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pRoute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(23).Value = IIf(pRoute Is Nothing, DBNull.Value, pRoute)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(24).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(25).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
                SqlTransObj.SqlCmd.Parameters.Add("@pJudulMenu", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(26).Value = IIf(pJudulMenu Is Nothing, DBNull.Value, pJudulMenu)
                SqlTransObj.SqlCmd.Parameters.Add("@pBookingId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(27).Value = IIf(pBookingId Is Nothing, DBNull.Value, pBookingId)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(28).Value = IIf(pWaktuSampai Is Nothing, DBNull.Value, pWaktuSampai)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Whatever the batch's SELECT returns replaces Rows. An insert that ran without
            ' returning rows leaves Rows empty and IsHasResult False.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' SUCCESS is set whenever execution and reading complete, whether or not any row came
            ' back. Use IsHasResult to tell those cases apart.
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
    ''' Same INSERT as FViewTicketI without the trailing SELECT, so the batch returns no rows.
    ''' </summary>
    Private FViewTicketI_NS As String = "INSERT INTO [ViewTicket] ([KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [KodePickup], [KodeDestinasi], [KodeAgen], [CB], [CO], [MB], [MO], [WaktuKeberangkatan], [PickupPoint], [DestinationPoint], [NamaAgen], [ServiceRoute], [KodeRute], [KodeTipeBus], [NamaTipeBus], [Route], [Catatan], [NoPlatKendaraan], [JudulMenu], [BookingId], [WaktuSampai]) VALUES (@pKodeTiket, @pKodePerjalanan, @pNomorBangku, @pNamaPenumpang, @pNoHP, @pHarga, @pScanTiket, @pTanggalScan, @pKodePickup, @pKodeDestinasi, @pKodeAgen, @pCB, @pCO, @pMB, @pMO, @pWaktuKeberangkatan, @pPickupPoint, @pDestinationPoint, @pNamaAgen, @pServiceRoute, @pKodeRute, @pKodeTipeBus, @pNamaTipeBus, @pRoute, @pCatatan, @pNoPlatKendaraan, @pJudulMenu, @pBookingId, @pWaktuSampai);"
    ''' <summary>
    ''' Inserts one row without reading it back. The batch returns no rows, so AssignResult empties
    ''' Rows and IsHasResult is False even on success; check Result.Result to learn whether the
    ''' insert worked. Duplicate-key and constraint errors from the database come back as FAILED
    ''' with the server's message.
    ''' </summary>
    Public Function InsertNoSelect(ByVal pKodeTiket As Object, ByVal pKodePerjalanan As Object, ByVal pNomorBangku As Object, ByVal pNamaPenumpang As Object, ByVal pNoHP As Object, ByVal pHarga As Object, ByVal pScanTiket As Object, ByVal pTanggalScan As Object, ByVal pKodePickup As Object, ByVal pKodeDestinasi As Object, ByVal pKodeAgen As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object, ByVal pWaktuKeberangkatan As Object, ByVal pPickupPoint As Object, ByVal pDestinationPoint As Object, ByVal pNamaAgen As Object, ByVal pServiceRoute As Object, ByVal pKodeRute As Object, ByVal pKodeTipeBus As Object, ByVal pNamaTipeBus As Object, ByVal pRoute As Object, ByVal pCatatan As Object, ByVal pNoPlatKendaraan As Object, ByVal pJudulMenu As Object, ByVal pBookingId As Object, ByVal pWaktuSampai As Object) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewTicketI_NS
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewTicketI_NS
        End If
        Try
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pKodeTiket", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = IIf(pKodeTiket Is Nothing, DBNull.Value, pKodeTiket)
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                Cmd.Parameters.Add("@pNomorBangku", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(pNomorBangku Is Nothing, DBNull.Value, pNomorBangku)
                Cmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(pNamaPenumpang Is Nothing, DBNull.Value, pNamaPenumpang)
                Cmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = IIf(pNoHP Is Nothing, DBNull.Value, pNoHP)
                Cmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                Cmd.Parameters(5).Value = IIf(pHarga Is Nothing, DBNull.Value, pHarga)
                Cmd.Parameters.Add("@pScanTiket", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(pScanTiket Is Nothing, DBNull.Value, pScanTiket)
                Cmd.Parameters.Add("@pTanggalScan", SqlDbType.DateTime)
                Cmd.Parameters(7).Value = IIf(pTanggalScan Is Nothing, DBNull.Value, pTanggalScan)
                Cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(12).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(14).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                Cmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                Cmd.Parameters(15).Value = IIf(pWaktuKeberangkatan Is Nothing, DBNull.Value, pWaktuKeberangkatan)
                Cmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                Cmd.Parameters(16).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
                Cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                Cmd.Parameters(17).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
                Cmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                Cmd.Parameters(18).Value = IIf(pNamaAgen Is Nothing, DBNull.Value, pNamaAgen)
                Cmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
                Cmd.Parameters(19).Value = IIf(pServiceRoute Is Nothing, DBNull.Value, pServiceRoute)
                Cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                Cmd.Parameters(20).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                Cmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(21).Value = IIf(pKodeTipeBus Is Nothing, DBNull.Value, pKodeTipeBus)
                Cmd.Parameters.Add("@pNamaTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(22).Value = IIf(pNamaTipeBus Is Nothing, DBNull.Value, pNamaTipeBus)
                Cmd.Parameters.Add("@pRoute", SqlDbType.VarChar)
                Cmd.Parameters(23).Value = IIf(pRoute Is Nothing, DBNull.Value, pRoute)
                Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                Cmd.Parameters(24).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                Cmd.Parameters(25).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
                Cmd.Parameters.Add("@pJudulMenu", SqlDbType.VarChar)
                Cmd.Parameters(26).Value = IIf(pJudulMenu Is Nothing, DBNull.Value, pJudulMenu)
                Cmd.Parameters.Add("@pBookingId", SqlDbType.VarChar)
                Cmd.Parameters(27).Value = IIf(pBookingId Is Nothing, DBNull.Value, pBookingId)
                Cmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                Cmd.Parameters(28).Value = IIf(pWaktuSampai Is Nothing, DBNull.Value, pWaktuSampai)
                ' The reader opened here has no rows. It is still passed to AssignResult and
                ' closed below, which releases the connection under CloseConnection.
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' This list must stay identical to the connection branch above and to the lists in
                ' Insert. All three send the same names in the same order.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTiket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeTiket Is Nothing, DBNull.Value, pKodeTiket)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNomorBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pNomorBangku Is Nothing, DBNull.Value, pNomorBangku)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pNamaPenumpang Is Nothing, DBNull.Value, pNamaPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pNoHP Is Nothing, DBNull.Value, pNoHP)
                SqlTransObj.SqlCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pHarga Is Nothing, DBNull.Value, pHarga)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanTiket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pScanTiket Is Nothing, DBNull.Value, pScanTiket)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pTanggalScan Is Nothing, DBNull.Value, pTanggalScan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pWaktuKeberangkatan Is Nothing, DBNull.Value, pWaktuKeberangkatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pNamaAgen Is Nothing, DBNull.Value, pNamaAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(pServiceRoute Is Nothing, DBNull.Value, pServiceRoute)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(20).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(21).Value = IIf(pKodeTipeBus Is Nothing, DBNull.Value, pKodeTipeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(22).Value = IIf(pNamaTipeBus Is Nothing, DBNull.Value, pNamaTipeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pRoute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(23).Value = IIf(pRoute Is Nothing, DBNull.Value, pRoute)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(24).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(25).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
                SqlTransObj.SqlCmd.Parameters.Add("@pJudulMenu", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(26).Value = IIf(pJudulMenu Is Nothing, DBNull.Value, pJudulMenu)
                SqlTransObj.SqlCmd.Parameters.Add("@pBookingId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(27).Value = IIf(pBookingId Is Nothing, DBNull.Value, pBookingId)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(28).Value = IIf(pWaktuSampai Is Nothing, DBNull.Value, pWaktuSampai)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' Any Rows loaded by an earlier call are gone at this point, because AssignResult
            ' cleared them while reading the empty reader.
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
    ''' Pairs a SELECT and a DELETE in one batch, with the SELECT first, so its rows are read before
    ''' the DELETE runs.
    ''' </summary>
    Private FViewTicketD As String = "SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [KodePickup], [KodeDestinasi], [KodeAgen], [CB], [CO], [MB], [MO], [WaktuKeberangkatan], [PickupPoint], [DestinationPoint], [NamaAgen], [ServiceRoute], [KodeRute], [KodeTipeBus], [NamaTipeBus], [Route], [Catatan], [NoPlatKendaraan], [JudulMenu], [BookingId], [WaktuSampai] FROM [ViewTicket] WHERE ; DELETE FROM [ViewTicket] WHERE ;"
    ''' <summary>
    ''' Runs FViewTicketD with no parameters and loads what its SELECT returns into Rows. After a
    ''' successful call, Rows describes the deleted rows, not what remains in the table. SUCCESS
    ''' does not prove that any row was removed.
    ''' </summary>
    Public Function DeleteByKey() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewTicketD
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewTicketD
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(Dr)
            ' The DELETE comes after the SELECT's result set. It is processed as the reader moves
            ' past those rows and is closed, and an error raised there still falls inside the Try.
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
    ''' {0} appears twice, so the SELECT and the DELETE use the same condition. Rows ends up listing
    ''' exactly the rows the DELETE targeted.
    ''' </summary>
    Private FViewTicketDF As String = "SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [KodePickup], [KodeDestinasi], [KodeAgen], [CB], [CO], [MB], [MO], [WaktuKeberangkatan], [PickupPoint], [DestinationPoint], [NamaAgen], [ServiceRoute], [KodeRute], [KodeTipeBus], [NamaTipeBus], [Route], [Catatan], [NoPlatKendaraan], [JudulMenu], [BookingId], [WaktuSampai] FROM [ViewTicket] WHERE {0}; DELETE FROM [ViewTicket] WHERE {0};"
    ''' <summary>
    ''' For example, Filter "KodePerjalanan = 'P1'" produces SELECT ... WHERE KodePerjalanan = 'P1';
    ''' DELETE FROM [ViewTicket] WHERE KodePerjalanan = 'P1';. IsHasResult tells whether anything
    ''' matched. Filter follows the same verbatim rules as GetDataFilter, and a condition that is
    ''' always true, such as 1=1, removes every row.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' A single String.Format call fills both {0} slots, so the two statements cannot get
            ' different conditions.
            Cmd.CommandText = String.Format(FViewTicketDF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewTicketDF, Filter)
        End If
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
            ' No EMPTY case here. A filter that matches nothing still reports SUCCESS, with Rows
            ' empty and IsHasResult False.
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
    ''' Removes every row, with no filter and no parameters.
    ''' </summary>
    Private FViewTicketT As String = "TRUNCATE TABLE [ViewTicket];"
    ''' <summary>
    ''' TRUNCATE returns no rows, so Rows is emptied and IsHasResult is False on success. SQL Server
    ''' refuses TRUNCATE TABLE on a table referenced by a foreign key; that refusal comes back as
    ''' FAILED with the server message.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewTicketT
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewTicketT
        End If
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
    ''' Parameterised update of all 29 columns, followed by a SELECT in the same batch. Update uses
    ''' it.
    ''' </summary>
    Private FViewTicketU As String = "UPDATE [ViewTicket] SET [KodeTiket] = @pKodeTiket, [KodePerjalanan] = @pKodePerjalanan, [NomorBangku] = @pNomorBangku, [NamaPenumpang] = @pNamaPenumpang, [NoHP] = @pNoHP, [Harga] = @pHarga, [ScanTiket] = @pScanTiket, [TanggalScan] = @pTanggalScan, [KodePickup] = @pKodePickup, [KodeDestinasi] = @pKodeDestinasi, [KodeAgen] = @pKodeAgen, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [WaktuKeberangkatan] = @pWaktuKeberangkatan, [PickupPoint] = @pPickupPoint, [DestinationPoint] = @pDestinationPoint, [NamaAgen] = @pNamaAgen, [ServiceRoute] = @pServiceRoute, [KodeRute] = @pKodeRute, [KodeTipeBus] = @pKodeTipeBus, [NamaTipeBus] = @pNamaTipeBus, [Route] = @pRoute, [Catatan] = @pCatatan, [NoPlatKendaraan] = @pNoPlatKendaraan, [JudulMenu] = @pJudulMenu, [BookingId] = @pBookingId, [WaktuSampai] = @pWaktuSampai WHERE ; SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [KodePickup], [KodeDestinasi], [KodeAgen], [CB], [CO], [MB], [MO], [WaktuKeberangkatan], [PickupPoint], [DestinationPoint], [NamaAgen], [ServiceRoute], [KodeRute], [KodeTipeBus], [NamaTipeBus], [Route], [Catatan], [NoPlatKendaraan], [JudulMenu], [BookingId], [WaktuSampai] FROM [ViewTicket] WHERE ;"
    ''' <summary>
    ''' First half of the keyed update flow. It runs FViewTicketSK and copies the returned row into
    ''' UpdateRow, so the caller can change fields before calling Update or UpdateNoSelect.
    ''' </summary>
    Public Function BeginUpdate() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewTicketSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewTicketSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is cleared here and not refilled. This method loads into UpdateRow only, so Row
            ' and RowCount show nothing afterwards.
            Rows.Clear()
            ' Every row overwrites the same UpdateRow, so with several matches UpdateRow ends
            ' holding the last one. With no match it keeps whatever it held before, and the result
            ' is still SUCCESS. This method never sets IsHasResult.
            While Dr.Read()
                ' Columns 0, 1, 2, 16, 17, 20 and 21 are read without a DBNull check, so the data
                ' must not hold NULL there. The other columns turn SQL NULL into Nothing.
                UpdateRow.KodeTiket = Dr(0)
                UpdateRow.KodePerjalanan = Dr(1)
                UpdateRow.NomorBangku = Dr(2)
                UpdateRow.NamaPenumpang = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
                UpdateRow.NoHP = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
                ' Same explicit NULL test and CDbl conversion as AssignResult, so Harga is handed
                ' to UpdateRow as a Double value or Nothing.
                If Dr.IsDBNull(5) Then
                    UpdateRow.Harga = Nothing
                Else
                    UpdateRow.Harga = CDbl(Dr(5))
                End If
                UpdateRow.ScanTiket = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
                UpdateRow.TanggalScan = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
                UpdateRow.KodePickup = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
                UpdateRow.KodeDestinasi = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
                UpdateRow.KodeAgen = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
                UpdateRow.CB = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
                UpdateRow.CO = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
                UpdateRow.MB = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
                UpdateRow.MO = IIf(Dr.IsDBNull(14), Nothing, Dr(14))
                UpdateRow.WaktuKeberangkatan = IIf(Dr.IsDBNull(15), Nothing, Dr(15))
                UpdateRow.PickupPoint = Dr(16)
                UpdateRow.DestinationPoint = Dr(17)
                UpdateRow.NamaAgen = IIf(Dr.IsDBNull(18), Nothing, Dr(18))
                UpdateRow.ServiceRoute = IIf(Dr.IsDBNull(19), Nothing, Dr(19))
                UpdateRow.KodeRute = Dr(20)
                UpdateRow.KodeTipeBus = Dr(21)
                UpdateRow.NamaTipeBus = IIf(Dr.IsDBNull(22), Nothing, Dr(22))
                UpdateRow.Route = IIf(Dr.IsDBNull(23), Nothing, Dr(23))
                UpdateRow.Catatan = IIf(Dr.IsDBNull(24), Nothing, Dr(24))
                UpdateRow.NoPlatKendaraan = IIf(Dr.IsDBNull(25), Nothing, Dr(25))
                UpdateRow.JudulMenu = IIf(Dr.IsDBNull(26), Nothing, Dr(26))
                UpdateRow.BookingId = IIf(Dr.IsDBNull(27), Nothing, Dr(27))
                UpdateRow.WaktuSampai = IIf(Dr.IsDBNull(28), Nothing, Dr(28))
            End While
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
    ''' {0} is the filter and {1} the SET list. The SELECT runs first, so Rows captures the values
    ''' as they were before the UPDATE.
    ''' </summary>
    Private FViewTicketUF As String = "SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [KodePickup], [KodeDestinasi], [KodeAgen], [CB], [CO], [MB], [MO], [WaktuKeberangkatan], [PickupPoint], [DestinationPoint], [NamaAgen], [ServiceRoute], [KodeRute], [KodeTipeBus], [NamaTipeBus], [Route], [Catatan], [NoPlatKendaraan], [JudulMenu], [BookingId], [WaktuSampai] FROM [ViewTicket] WHERE {0}; UPDATE [ViewTicket] SET {1} WHERE {0};"
    ''' <summary>
    ''' Second half of the keyed update flow. It sends every UpdateRow field as a parameter to
    ''' FViewTicketU and loads whatever the batch's SELECT returns into Rows. Call BeginUpdate, or
    ''' set UpdateRow by hand, before calling this.
    ''' </summary>
    Public Function Update() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewTicketU
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewTicketU
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Only the connection path calls GetDataByKey first. Its return value is
                ' discarded, but it opens its own separate connection, replaces Rows and sets
                ' LastExecutionResult before the update runs. The transaction path skips this
                ' call.
                GetDataByKey()
                Cmd.Parameters.Add("@pKodeTiket", SqlDbType.VarChar)
                ' The seven fields sent without a Nothing check are the same ones BeginUpdate
                ' reads without a DBNull check. They must hold values, because a parameter whose
                ' Value is Nothing counts as not supplied and the statement fails.
                Cmd.Parameters(0).Value = UpdateRow.KodeTiket
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = UpdateRow.KodePerjalanan
                Cmd.Parameters.Add("@pNomorBangku", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = UpdateRow.NomorBangku
                Cmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(UpdateRow.NamaPenumpang Is Nothing, DBNull.Value, UpdateRow.NamaPenumpang)
                Cmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = IIf(UpdateRow.NoHP Is Nothing, DBNull.Value, UpdateRow.NoHP)
                Cmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                Cmd.Parameters(5).Value = IIf(UpdateRow.Harga Is Nothing, DBNull.Value, UpdateRow.Harga)
                Cmd.Parameters.Add("@pScanTiket", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(UpdateRow.ScanTiket Is Nothing, DBNull.Value, UpdateRow.ScanTiket)
                Cmd.Parameters.Add("@pTanggalScan", SqlDbType.DateTime)
                Cmd.Parameters(7).Value = IIf(UpdateRow.TanggalScan Is Nothing, DBNull.Value, UpdateRow.TanggalScan)
                Cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
                Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(12).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(14).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                Cmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                Cmd.Parameters(15).Value = IIf(UpdateRow.WaktuKeberangkatan Is Nothing, DBNull.Value, UpdateRow.WaktuKeberangkatan)
                Cmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                Cmd.Parameters(16).Value = UpdateRow.PickupPoint
                Cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                Cmd.Parameters(17).Value = UpdateRow.DestinationPoint
                Cmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                Cmd.Parameters(18).Value = IIf(UpdateRow.NamaAgen Is Nothing, DBNull.Value, UpdateRow.NamaAgen)
                Cmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
                Cmd.Parameters(19).Value = IIf(UpdateRow.ServiceRoute Is Nothing, DBNull.Value, UpdateRow.ServiceRoute)
                Cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                Cmd.Parameters(20).Value = UpdateRow.KodeRute
                Cmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(21).Value = UpdateRow.KodeTipeBus
                Cmd.Parameters.Add("@pNamaTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(22).Value = IIf(UpdateRow.NamaTipeBus Is Nothing, DBNull.Value, UpdateRow.NamaTipeBus)
                Cmd.Parameters.Add("@pRoute", SqlDbType.VarChar)
                Cmd.Parameters(23).Value = IIf(UpdateRow.Route Is Nothing, DBNull.Value, UpdateRow.Route)
                Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                Cmd.Parameters(24).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                Cmd.Parameters(25).Value = IIf(UpdateRow.NoPlatKendaraan Is Nothing, DBNull.Value, UpdateRow.NoPlatKendaraan)
                Cmd.Parameters.Add("@pJudulMenu", SqlDbType.VarChar)
                Cmd.Parameters(26).Value = IIf(UpdateRow.JudulMenu Is Nothing, DBNull.Value, UpdateRow.JudulMenu)
                Cmd.Parameters.Add("@pBookingId", SqlDbType.VarChar)
                Cmd.Parameters(27).Value = IIf(UpdateRow.BookingId Is Nothing, DBNull.Value, UpdateRow.BookingId)
                Cmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                Cmd.Parameters(28).Value = IIf(UpdateRow.WaktuSampai Is Nothing, DBNull.Value, UpdateRow.WaktuSampai)
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The transaction path goes straight to the parameters. It must mirror the
                ' connection path's list, including which fields skip the Nothing check.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTiket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = UpdateRow.KodeTiket
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodePerjalanan
                SqlTransObj.SqlCmd.Parameters.Add("@pNomorBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.NomorBangku
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.NamaPenumpang Is Nothing, DBNull.Value, UpdateRow.NamaPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.NoHP Is Nothing, DBNull.Value, UpdateRow.NoHP)
                SqlTransObj.SqlCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.Harga Is Nothing, DBNull.Value, UpdateRow.Harga)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanTiket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.ScanTiket Is Nothing, DBNull.Value, UpdateRow.ScanTiket)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.TanggalScan Is Nothing, DBNull.Value, UpdateRow.TanggalScan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(UpdateRow.WaktuKeberangkatan Is Nothing, DBNull.Value, UpdateRow.WaktuKeberangkatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = UpdateRow.PickupPoint
                SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = UpdateRow.DestinationPoint
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(UpdateRow.NamaAgen Is Nothing, DBNull.Value, UpdateRow.NamaAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(UpdateRow.ServiceRoute Is Nothing, DBNull.Value, UpdateRow.ServiceRoute)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(20).Value = UpdateRow.KodeRute
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(21).Value = UpdateRow.KodeTipeBus
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(22).Value = IIf(UpdateRow.NamaTipeBus Is Nothing, DBNull.Value, UpdateRow.NamaTipeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pRoute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(23).Value = IIf(UpdateRow.Route Is Nothing, DBNull.Value, UpdateRow.Route)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(24).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(25).Value = IIf(UpdateRow.NoPlatKendaraan Is Nothing, DBNull.Value, UpdateRow.NoPlatKendaraan)
                SqlTransObj.SqlCmd.Parameters.Add("@pJudulMenu", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(26).Value = IIf(UpdateRow.JudulMenu Is Nothing, DBNull.Value, UpdateRow.JudulMenu)
                SqlTransObj.SqlCmd.Parameters.Add("@pBookingId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(27).Value = IIf(UpdateRow.BookingId Is Nothing, DBNull.Value, UpdateRow.BookingId)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(28).Value = IIf(UpdateRow.WaktuSampai Is Nothing, DBNull.Value, UpdateRow.WaktuSampai)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows is reloaded here from the batch's SELECT, replacing what the inner GetDataByKey
            ' call loaded earlier in connection mode.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' SUCCESS means the batch ran without error. It does not confirm that any row was
            ' changed.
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
    ''' Same UPDATE as FViewTicketU with no trailing SELECT.
    ''' </summary>
    Private FViewTicketU_NS As String = "UPDATE [ViewTicket] SET [KodeTiket] = @pKodeTiket, [KodePerjalanan] = @pKodePerjalanan, [NomorBangku] = @pNomorBangku, [NamaPenumpang] = @pNamaPenumpang, [NoHP] = @pNoHP, [Harga] = @pHarga, [ScanTiket] = @pScanTiket, [TanggalScan] = @pTanggalScan, [KodePickup] = @pKodePickup, [KodeDestinasi] = @pKodeDestinasi, [KodeAgen] = @pKodeAgen, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [WaktuKeberangkatan] = @pWaktuKeberangkatan, [PickupPoint] = @pPickupPoint, [DestinationPoint] = @pDestinationPoint, [NamaAgen] = @pNamaAgen, [ServiceRoute] = @pServiceRoute, [KodeRute] = @pKodeRute, [KodeTipeBus] = @pKodeTipeBus, [NamaTipeBus] = @pNamaTipeBus, [Route] = @pRoute, [Catatan] = @pCatatan, [NoPlatKendaraan] = @pNoPlatKendaraan, [JudulMenu] = @pJudulMenu, [BookingId] = @pBookingId, [WaktuSampai] = @pWaktuSampai WHERE ;"
    ''' <summary>
    ''' Runs the update with the current UpdateRow values and reads nothing back. Callers that only
    ''' need to know whether the statement ran should use this over Update and check Result.Result,
    ''' since IsHasResult is always False on success.
    ''' </summary>
    Public Function UpdateNoSelect() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewTicketU_NS
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewTicketU_NS
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' As in Update, this connection-path call refills Rows and sets
                ' LastExecutionResult. The AssignResult call below then empties Rows again,
                ' because the UPDATE returns no rows.
                GetDataByKey()
                Cmd.Parameters.Add("@pKodeTiket", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = UpdateRow.KodeTiket
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = UpdateRow.KodePerjalanan
                Cmd.Parameters.Add("@pNomorBangku", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = UpdateRow.NomorBangku
                Cmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(UpdateRow.NamaPenumpang Is Nothing, DBNull.Value, UpdateRow.NamaPenumpang)
                Cmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = IIf(UpdateRow.NoHP Is Nothing, DBNull.Value, UpdateRow.NoHP)
                Cmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                Cmd.Parameters(5).Value = IIf(UpdateRow.Harga Is Nothing, DBNull.Value, UpdateRow.Harga)
                Cmd.Parameters.Add("@pScanTiket", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(UpdateRow.ScanTiket Is Nothing, DBNull.Value, UpdateRow.ScanTiket)
                Cmd.Parameters.Add("@pTanggalScan", SqlDbType.DateTime)
                Cmd.Parameters(7).Value = IIf(UpdateRow.TanggalScan Is Nothing, DBNull.Value, UpdateRow.TanggalScan)
                Cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
                Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(12).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(14).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                Cmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                Cmd.Parameters(15).Value = IIf(UpdateRow.WaktuKeberangkatan Is Nothing, DBNull.Value, UpdateRow.WaktuKeberangkatan)
                Cmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                Cmd.Parameters(16).Value = UpdateRow.PickupPoint
                Cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                Cmd.Parameters(17).Value = UpdateRow.DestinationPoint
                Cmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                Cmd.Parameters(18).Value = IIf(UpdateRow.NamaAgen Is Nothing, DBNull.Value, UpdateRow.NamaAgen)
                Cmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
                Cmd.Parameters(19).Value = IIf(UpdateRow.ServiceRoute Is Nothing, DBNull.Value, UpdateRow.ServiceRoute)
                Cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                Cmd.Parameters(20).Value = UpdateRow.KodeRute
                Cmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(21).Value = UpdateRow.KodeTipeBus
                Cmd.Parameters.Add("@pNamaTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(22).Value = IIf(UpdateRow.NamaTipeBus Is Nothing, DBNull.Value, UpdateRow.NamaTipeBus)
                Cmd.Parameters.Add("@pRoute", SqlDbType.VarChar)
                Cmd.Parameters(23).Value = IIf(UpdateRow.Route Is Nothing, DBNull.Value, UpdateRow.Route)
                Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                Cmd.Parameters(24).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                Cmd.Parameters(25).Value = IIf(UpdateRow.NoPlatKendaraan Is Nothing, DBNull.Value, UpdateRow.NoPlatKendaraan)
                Cmd.Parameters.Add("@pJudulMenu", SqlDbType.VarChar)
                Cmd.Parameters(26).Value = IIf(UpdateRow.JudulMenu Is Nothing, DBNull.Value, UpdateRow.JudulMenu)
                Cmd.Parameters.Add("@pBookingId", SqlDbType.VarChar)
                Cmd.Parameters(27).Value = IIf(UpdateRow.BookingId Is Nothing, DBNull.Value, UpdateRow.BookingId)
                Cmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                Cmd.Parameters(28).Value = IIf(UpdateRow.WaktuSampai Is Nothing, DBNull.Value, UpdateRow.WaktuSampai)
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Keep this list identical to the connection branch above and to Update's lists.
                ' All four send the same names, in the same order, with the same seven fields that
                ' skip the Nothing check.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTiket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = UpdateRow.KodeTiket
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodePerjalanan
                SqlTransObj.SqlCmd.Parameters.Add("@pNomorBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.NomorBangku
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.NamaPenumpang Is Nothing, DBNull.Value, UpdateRow.NamaPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.NoHP Is Nothing, DBNull.Value, UpdateRow.NoHP)
                SqlTransObj.SqlCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.Harga Is Nothing, DBNull.Value, UpdateRow.Harga)
                SqlTransObj.SqlCmd.Parameters.Add("@pScanTiket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.ScanTiket Is Nothing, DBNull.Value, UpdateRow.ScanTiket)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalScan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.TanggalScan Is Nothing, DBNull.Value, UpdateRow.TanggalScan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(UpdateRow.WaktuKeberangkatan Is Nothing, DBNull.Value, UpdateRow.WaktuKeberangkatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = UpdateRow.PickupPoint
                SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = UpdateRow.DestinationPoint
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(UpdateRow.NamaAgen Is Nothing, DBNull.Value, UpdateRow.NamaAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(UpdateRow.ServiceRoute Is Nothing, DBNull.Value, UpdateRow.ServiceRoute)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(20).Value = UpdateRow.KodeRute
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(21).Value = UpdateRow.KodeTipeBus
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(22).Value = IIf(UpdateRow.NamaTipeBus Is Nothing, DBNull.Value, UpdateRow.NamaTipeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pRoute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(23).Value = IIf(UpdateRow.Route Is Nothing, DBNull.Value, UpdateRow.Route)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(24).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(25).Value = IIf(UpdateRow.NoPlatKendaraan Is Nothing, DBNull.Value, UpdateRow.NoPlatKendaraan)
                SqlTransObj.SqlCmd.Parameters.Add("@pJudulMenu", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(26).Value = IIf(UpdateRow.JudulMenu Is Nothing, DBNull.Value, UpdateRow.JudulMenu)
                SqlTransObj.SqlCmd.Parameters.Add("@pBookingId", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(27).Value = IIf(UpdateRow.BookingId Is Nothing, DBNull.Value, UpdateRow.BookingId)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(28).Value = IIf(UpdateRow.WaktuSampai Is Nothing, DBNull.Value, UpdateRow.WaktuSampai)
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
    ''' Applies a caller-written SET list to every row that matches Filter, with both strings
    ''' spliced verbatim into FViewTicketUF. For example, Filter "KodeTiket = 'T1'" and SetValues
    ''' "Catatan = 'ok'" produce SELECT ... WHERE KodeTiket = 'T1'; UPDATE [ViewTicket] SET Catatan
    ''' = 'ok' WHERE KodeTiket = 'T1';. After the call, Rows holds the pre-update values of the
    ''' matched rows.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' Argument order matters. Filter fills {0} in both WHERE clauses and SetValues fills
            ' {1}; swapping the arguments puts the SET list into the WHERE clauses and the
            ' statement fails.
            Cmd.CommandText = String.Format(FViewTicketUF, Filter, SetValues)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewTicketUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' IsHasResult reports whether the filter matched anything, because it reflects the
            ' SELECT that ran before the UPDATE.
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
    ''' Copies every row staged in InsertRow to ViewTicket with SqlBulkCopy in one operation, either
    ''' on a new connection or inside the caller's transaction. It does not touch Rows or
    ''' IsHasResult; only Result.Result and MessageException are set.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult
        Try
            ' The columns are added without a type, so each is a String column. SqlBulkCopy must
            ' convert those values to the destination column types, and a value that cannot
            ' convert fails the whole copy.
            Dim DTViewTicket As New DataTable("ViewTicket")
            DTViewTicket.Columns.Add("KodeTiket")
            DTViewTicket.Columns.Add("KodePerjalanan")
            DTViewTicket.Columns.Add("NomorBangku")
            DTViewTicket.Columns.Add("NamaPenumpang")
            DTViewTicket.Columns.Add("NoHP")
            DTViewTicket.Columns.Add("Harga")
            DTViewTicket.Columns.Add("ScanTiket")
            DTViewTicket.Columns.Add("TanggalScan")
            DTViewTicket.Columns.Add("KodePickup")
            DTViewTicket.Columns.Add("KodeDestinasi")
            DTViewTicket.Columns.Add("KodeAgen")
            DTViewTicket.Columns.Add("CB")
            DTViewTicket.Columns.Add("CO")
            DTViewTicket.Columns.Add("MB")
            DTViewTicket.Columns.Add("MO")
            DTViewTicket.Columns.Add("WaktuKeberangkatan")
            DTViewTicket.Columns.Add("PickupPoint")
            DTViewTicket.Columns.Add("DestinationPoint")
            DTViewTicket.Columns.Add("NamaAgen")
            DTViewTicket.Columns.Add("ServiceRoute")
            DTViewTicket.Columns.Add("KodeRute")
            DTViewTicket.Columns.Add("KodeTipeBus")
            DTViewTicket.Columns.Add("NamaTipeBus")
            DTViewTicket.Columns.Add("Route")
            DTViewTicket.Columns.Add("Catatan")
            DTViewTicket.Columns.Add("NoPlatKendaraan")
            DTViewTicket.Columns.Add("JudulMenu")
            DTViewTicket.Columns.Add("BookingId")
            DTViewTicket.Columns.Add("WaktuSampai")
            ' RowArray is added as an item array and matched to the columns above by position, so
            ' its elements must follow the column order. An array longer than 29 items makes
            ' Rows.Add throw, and the copy never starts.
            For Each r As ViewTicketRow In InsertRow
                DTViewTicket.Rows.Add(r.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                ' The Using blocks close the connection and the bulk copier even when
                ' WriteToServer throws. The exception still reaches the Catch below.
                Using Conn = New SqlConnection(ConnectionString)
                    Conn.Open()
                    ' No ColumnMappings are set, so SqlBulkCopy maps source columns to destination
                    ' columns by ordinal. The DataTable's column order must match the
                    ' destination's order; matching names alone is not enough.
                    Using bulkTicketDetails = New SqlBulkCopy(Conn)
                        bulkTicketDetails.DestinationTableName = "ViewTicket"
                        bulkTicketDetails.WriteToServer(DTViewTicket)
                    End Using
                    DTViewTicket.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' In transaction mode the copy runs on SqlTransObj.SqlCon inside
                ' SqlTransObj.SqlTrn, so its rows commit or roll back with the caller's
                ' transaction.
                Using bulkTicketDetails = New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    bulkTicketDetails.DestinationTableName = "ViewTicket"
                    bulkTicketDetails.WriteToServer(DTViewTicket)
                End Using
                DTViewTicket.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only after a successful copy, so a failure leaves InsertRow intact. An empty
            ' InsertRow still yields SUCCESS with nothing written.
            InsertRow.Clear()
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = Result
        Return Result
    End Function


    ''' <summary>
    ''' Returns True when GetDataByKey loads at least one row. Calling it also replaces Rows and
    ''' LastExecutionResult. GetDataByKey turns query errors into a FAILED result, whose IsHasResult
    ''' this class never assigns. Only exceptions raised outside its Try, such as a failed
    ''' Connection.Open, reach the Catch here.
    ''' </summary>
    Public Function IsKeyAvailable() As Boolean
        Dim IsAvailable As Boolean
        Try
            If GetDataByKey.IsHasResult Then
                IsAvailable = True
            Else
                IsAvailable = False
            End If
        Catch ex As Exception
            ' Throw with no argument rethrows the same exception and keeps its original stack
            ' trace. The Catch does not change what the caller sees.
            Throw
        End Try
        Return IsAvailable
    End Function

    ''' <summary>
    ''' Shared row loader for every method that reads results. It clears Rows, reads the reader's
    ''' current result set to the end, and reports whether any row arrived. It does not close the
    ''' reader, so each caller closes it afterwards. The ordinals 0 to 28 assume the exact column
    ''' order of this class's SELECT strings.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read()
            ' A new ViewTicketRow for each record, unlike BeginUpdate's single reused object, so
            ' every loaded row is independent of the others.
            Dim RowItem As New ViewTicketRow
            ' A NULL in any of the seven unchecked columns would be assigned as DBNull.Value. That
            ' assignment only succeeds if the matching ViewTicketRow field accepts that value.
            RowItem.KodeTiket = Dr(0)
            RowItem.KodePerjalanan = Dr(1)
            RowItem.NomorBangku = Dr(2)
            ' IIf evaluates Dr(3) even when the column is NULL. That read returns DBNull.Value
            ' without throwing, so the NULL case still yields Nothing.
            RowItem.NamaPenumpang = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            RowItem.NoHP = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            ' Harga uses an explicit If instead of IIf. IIf would evaluate CDbl(Dr(5)) even for
            ' NULL, and CDbl of DBNull.Value throws InvalidCastException.
            If Dr.IsDBNull(5) Then
                RowItem.Harga = Nothing
            Else
                RowItem.Harga = CDbl(Dr(5))
            End If
            RowItem.ScanTiket = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            RowItem.TanggalScan = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            RowItem.KodePickup = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            RowItem.KodeDestinasi = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            RowItem.KodeAgen = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
            RowItem.CB = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
            RowItem.CO = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
            RowItem.MB = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
            RowItem.MO = IIf(Dr.IsDBNull(14), Nothing, Dr(14))
            RowItem.WaktuKeberangkatan = IIf(Dr.IsDBNull(15), Nothing, Dr(15))
            RowItem.PickupPoint = Dr(16)
            RowItem.DestinationPoint = Dr(17)
            RowItem.NamaAgen = IIf(Dr.IsDBNull(18), Nothing, Dr(18))
            RowItem.ServiceRoute = IIf(Dr.IsDBNull(19), Nothing, Dr(19))
            RowItem.KodeRute = Dr(20)
            RowItem.KodeTipeBus = Dr(21)
            RowItem.NamaTipeBus = IIf(Dr.IsDBNull(22), Nothing, Dr(22))
            RowItem.Route = IIf(Dr.IsDBNull(23), Nothing, Dr(23))
            RowItem.Catatan = IIf(Dr.IsDBNull(24), Nothing, Dr(24))
            RowItem.NoPlatKendaraan = IIf(Dr.IsDBNull(25), Nothing, Dr(25))
            RowItem.JudulMenu = IIf(Dr.IsDBNull(26), Nothing, Dr(26))
            RowItem.BookingId = IIf(Dr.IsDBNull(27), Nothing, Dr(27))
            RowItem.WaktuSampai = IIf(Dr.IsDBNull(28), Nothing, Dr(28))
            Rows.Add(RowItem)
        End While
        ' The True or False answer lets each caller set IsHasResult directly, without inspecting
        ' Rows itself.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


#End Region
End Class
