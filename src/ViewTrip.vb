Imports System.Data.SqlClient

''' <summary>
''' Wraps reads and writes of the [ViewTrip] table or view behind one object with two modes chosen
''' by the constructor: with a connection string, each call opens, uses and closes its own
''' SqlConnection; with a SqlTrans, each call reuses that object's shared SqlCmd and leaves its
''' connection and transaction alone. Rows read back are mapped into ViewTripRow objects in Rows.
''' Each public execute method returns an ExecutionResult and also stores it in LastExecutionResult,
''' so callers can inspect the outcome after the fact.
''' </summary>
Public Class ViewTrip

    ''' <summary>
    ''' Used only when SqlTransObj is Nothing, to build a fresh SqlConnection in each execute
    ''' method; in transaction mode it keeps its empty default and is never read.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the non-transaction path. CloseConnection makes closing the
    ''' reader close the connection too. If a caller changes it, the explicit Connection.Close after
    ''' each Try still closes the connection, so nothing is left open either way.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Replaced at the end of each execute method with the ExecutionResult it returns. A call whose
    ''' Connection.Open throws before the Try block leaves the previous value in place, because the
    ''' assignment is never reached.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Filled by AssignResult, which clears it first. So it only ever holds the rows of the latest
    ''' read, insert, delete, truncate or update call, never an accumulation. BeginUpdate clears it
    ''' and leaves it empty, and BulkInsert leaves it untouched.
    ''' </summary>
    Public Rows As New List(Of ViewTripRow)
    ''' <summary>
    ''' Single row buffer shared by BeginUpdate, which loads it from the reader, and by Update and
    ''' UpdateNoSelect, which send its fields as the 31 parameters. A caller edits its fields
    ''' between those calls, so it stays alive across calls rather than being created per call.
    ''' </summary>
    Public UpdateRow As New ViewTripRow
    ''' <summary>
    ''' Queue of rows waiting for BulkInsert. Callers add to it, and BulkInsert copies its contents
    ''' to the server and clears it only after the write succeeds, so a failed bulk copy leaves the
    ''' queued rows in place for another attempt.
    ''' </summary>
    Public InsertRow As New List(Of ViewTripRow)
    ''' <summary>
    ''' Pairs of original and display column names, rebuilt by PrepareNewColName each time
    ''' ViewTripDataTable is read and then handed to Common.ReplaceColumnName.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' Nothing when the connection-string constructor is used. When set, every execute method takes
    ''' the Else branches and runs on SqlTransObj.SqlCmd, and BulkInsert uses its SqlCon and SqlTrn
    ''' instead of opening a connection.
    ''' </summary>
    Private SqlTransObj As SqlTrans

#Region "MyReader"
    ''' <summary>
    ''' Shortcut to the first row of the last result. Rows(0) on an empty list throws
    ''' ArgumentOutOfRangeException, so callers check RowCount, or a Result of EMPTY from the read
    ''' methods, before using it.
    ''' </summary>
    Public ReadOnly Property Row() As ViewTripRow
        Get
            Return Rows(0)
        End Get
    End Property

    ''' <summary>
    ''' Count of rows held from the most recent call that filled or cleared Rows. After
    ''' InsertNoSelect, UpdateNoSelect, Truncate or BeginUpdate it reads 0, because those paths
    ''' clear Rows and add nothing.
    ''' </summary>
    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new DataTable on every get, so the returned table is a snapshot of Rows at that
    ''' moment; later changes to Rows do not reach a table already handed out, and repeated gets
    ''' repeat the full copy.
    ''' </summary>
    Public ReadOnly Property ViewTripDataTable() As DataTable
        Get
            Dim ResultTable As New DataTable("ViewTrip")

            ' The column order here has to match the positional argument list passed to
            ' ResultTable.Rows.Add in the loop below. Rows.Add fills columns by position, not by
            ' name, so moving one column without the other shifts every later value into the wrong
            ' column.
            ResultTable.Columns.Add("KodePerjalanan", GetType(String))
            ResultTable.Columns.Add("KodeRute", GetType(String))
            ResultTable.Columns.Add("KodeBus", GetType(String))
            ResultTable.Columns.Add("KodeDriver", GetType(String))
            ResultTable.Columns.Add("KodeDriver2", GetType(String))
            ResultTable.Columns.Add("KodeKenek", GetType(String))
            ResultTable.Columns.Add("WaktuKeberangkatan", GetType(Date))
            ResultTable.Columns.Add("WaktuSampai", GetType(Date))
            ResultTable.Columns.Add("Catatan", GetType(String))
            ResultTable.Columns.Add("CB", GetType(String))
            ResultTable.Columns.Add("CO", GetType(Date))
            ResultTable.Columns.Add("MB", GetType(String))
            ResultTable.Columns.Add("MO", GetType(Date))
            ResultTable.Columns.Add("NamaSupir", GetType(String))
            ResultTable.Columns.Add("NamaKenek", GetType(String))
            ResultTable.Columns.Add("ServiceRoute", GetType(String))
            ResultTable.Columns.Add("Harga", GetType(Decimal))
            ResultTable.Columns.Add("Diskon", GetType(Decimal))
            ResultTable.Columns.Add("NoPlatKendaraan", GetType(String))
            ResultTable.Columns.Add("Status", GetType(String))
            ResultTable.Columns.Add("KodeRestoran", GetType(String))
            ResultTable.Columns.Add("WaktuTibaRestoran", GetType(Date))
            ResultTable.Columns.Add("KodeJadwalRute", GetType(String))
            ResultTable.Columns.Add("Origin", GetType(String))
            ResultTable.Columns.Add("OriginRegion", GetType(String))
            ResultTable.Columns.Add("Destination", GetType(String))
            ResultTable.Columns.Add("DestinationRegion", GetType(String))
            ResultTable.Columns.Add("KodeDestinasi", GetType(String))
            ' WaktuSampaiRestoranCirebon is typed String here, matching the VarChar parameter used
            ' for it in Insert and Update, while the other Waktu columns are Date.
            ResultTable.Columns.Add("WaktuSampaiRestoranCirebon", GetType(String))
            ResultTable.Columns.Add("NextDay", GetType(String))
            ResultTable.Columns.Add("TipeBangku", GetType(String))

            ' The loop variable named Row hides the class's Row property inside the loop, so Row
            ' here is the current list element, not Rows(0).
            For Each Row As ViewTripRow In Rows
                ResultTable.Rows.Add(Row.KodePerjalanan, Row.KodeRute, Row.KodeBus, Row.KodeDriver, Row.KodeDriver2, Row.KodeKenek, Row.WaktuKeberangkatan, Row.WaktuSampai, Row.Catatan, Row.CB, Row.CO, Row.MB, Row.MO, Row.NamaSupir, Row.NamaKenek, Row.ServiceRoute, Row.Harga, Row.Diskon, Row.NoPlatKendaraan, Row.Status, Row.KodeRestoran, Row.WaktuTibaRestoran, Row.KodeJadwalRute, Row.Origin, Row.OriginRegion, Row.Destination, Row.DestinationRegion, Row.KodeDestinasi, Row.WaktuSampaiRestoranCirebon, Row.NextDay, Row.TipeBangku)
            Next

            ' The substitution list is rebuilt right before use, so repeated reads of this
            ' property pass the same 31 pairs each time instead of an ever-growing list.
            PrepareNewColName()
            ' The table returned is whatever Common.ReplaceColumnName gives back for this table
            ' and list, not ResultTable directly.
            Return Common.ReplaceColumnName(ResultTable, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Clears the list before adding, so calling it any number of times leaves exactly 31 pairs.
    ''' Each pair maps a column name to a spaced display form; for example, "NoPlatKendaraan" is
    ''' paired with "No Plat Kendaraan", and "Catatan" is paired with itself.
    ''' </summary>
    Public Sub PrepareNewColName()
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
        SubColNameList.Add(New SubsColName("TipeBangku", "Tipe Bangku"))
    End Sub
#End Region

    ''' <summary>
    ''' Connection-string mode: SqlTransObj stays Nothing, so every execute method opens and closes
    ''' its own connection per call, and BulkInsert opens one inside a Using block.
    ''' </summary>
    Public Sub New(pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode: the object keeps the given SqlTrans and routes every command through its
    ''' SqlCmd, so all calls on this instance share that command's connection and transaction.
    ''' Committing, rolling back and closing are left to whoever owns the SqlTrans.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

#Region "Read"
    ''' <summary>
    ''' The SELECT lists in this class name the same 31 columns in the same order. AssignResult
    ''' reads them by ordinal 0 to 30, so a column added, removed or reordered here has to be
    ''' matched there and in the other SELECT strings.
    ''' </summary>
    Private FViewTripSA As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay], [TipeBangku] FROM [ViewTrip];"
    ''' <summary>
    ''' Reads every row of [ViewTrip] into Rows via AssignResult. Result.Result becomes EMPTY for no
    ''' rows, SUCCESS for one or more, and FAILED with the exception message if execution or mapping
    ''' throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim oCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader
        Dr = Nothing
        ' The mode check decides where the command lives: a new SqlCommand owned by this call, or
        ' the shared command of the transaction object, which is only reconfigured.
        If SqlTransObj Is Nothing Then
            oCmd = New SqlClient.SqlCommand()
            With oCmd
                ' A new SqlConnection per call; it is closed and the command disposed after the
                ' Try block, so no connection outlives the call on this path.
                .Connection = New SqlClient.SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripSA
            End With

            ' Open runs before the Try block, so a failure to connect, such as a bad connection
            ' string, propagates to the caller as an exception instead of becoming a FAILED
            ' result.
            oCmd.Connection.Open()

        Else
            ' The shared command keeps its Connection and Transaction from the SqlTrans object;
            ' only type, timeout and text are set, overwriting whatever the previous call on that
            ' command left there.
            With SqlTransObj.SqlCmd
                .CommandType = Data.CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripSA
            End With

        End If

        Try
            If SqlTransObj Is Nothing Then
                ' With the default CommandBehaviour of CloseConnection, closing this reader also
                ' closes the per-call connection.
                Dr = oCmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command may still hold the 31 parameters of an earlier Insert or
                ' Update. Clearing them first keeps that stale set from being sent with this
                ' parameterless SELECT.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' AssignResult clears Rows, fills it from the reader and returns True when at least
            ' one row was read. A DBNull in a column it reads without a null check throws, sending
            ' control to the catch with Rows holding only the rows mapped before that one.
            Result.IsHasResult = AssignResult(Dr)
            ' The reader has to be closed before the shared transaction connection can run another
            ' command; setting Dr to Nothing afterwards stops the catch block from closing it a
            ' second time.
            Dr.Close()
            Dr = Nothing

            ' Rows.Count, not IsHasResult, decides EMPTY versus SUCCESS; both come from the same
            ' list, so a read of, say, 0 rows gives EMPTY with IsHasResult False, and 12 rows give
            ' SUCCESS with IsHasResult True.
            If Me.Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            ' If AssignResult threw while the reader was open, it is closed here so that, in
            ' transaction mode, the shared connection is free for the next command.
            If Dr IsNot Nothing Then Dr.Close()
            ' Only the message is kept; the exception itself is not rethrown, so callers must
            ' check Result.Result to tell a failure from an empty read.
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' Cleanup happens only for the connection this call opened. In transaction mode the
        ' connection belongs to the SqlTrans object and must stay open for later commands. Calling
        ' Close on a connection the reader already closed does nothing.
        If SqlTransObj Is Nothing Then
            oCmd.Connection.Close()
            oCmd.Dispose()
        End If

        ' Stored before returning so LastExecutionResult and the return value are the same object.
        LastExecutionResult = Result
        Return Result
    End Function

    Private FViewTripSK As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay], [TipeBangku] FROM [ViewTrip] WHERE ;"
    ''' <summary>
    ''' Follows the same open, execute, map, classify and clean up sequence as GetData, using
    ''' FViewTripSK as the command text. It takes no arguments and binds no parameters, so the text
    ''' alone decides what is read. Update, UpdateNoSelect and IsKeyAvailable call it, so its
    ''' effects on Rows and LastExecutionResult also happen inside those calls.
    ''' </summary>
    Public Function GetDataByKey() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim oCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader
        Dr = Nothing
        If SqlTransObj Is Nothing Then
            oCmd = New SqlClient.SqlCommand()
            With oCmd
                .Connection = New SqlClient.SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripSK
            End With

            oCmd.Connection.Open()

        Else
            With SqlTransObj.SqlCmd
                .CommandType = Data.CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripSK
            End With

        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = oCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Rows is replaced here. When this runs from inside Update or UpdateNoSelect, the rows
            ' read here are what Rows holds until that caller's own AssignResult replaces them
            ' again.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' Same classification as GetData: EMPTY for zero mapped rows, SUCCESS otherwise.
            ' IsKeyAvailable relies on IsHasResult set just above rather than on this value.
            If Me.Rows.Count = 0 Then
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
            oCmd.Connection.Close()
            oCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    Private FViewTripSAF As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay], [TipeBangku] FROM [ViewTrip] WHERE {0};"
    ''' <summary>
    ''' Reads the rows matching a caller-written condition. The Filter string is placed verbatim
    ''' after WHERE, so it must be a complete T-SQL condition using the bracketed column names, and
    ''' any quoting of literal values inside it is the caller's job.
    ''' </summary>
    Public Function GetDataFilter(Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim oCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader
        Dr = Nothing
        If SqlTransObj Is Nothing Then
            oCmd = New SqlClient.SqlCommand()
            With oCmd
                .Connection = New SqlClient.SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                ' For example, Filter "[KodeRute] = 'R1' AND [Status] = 'OPEN'" yields "... FROM
                ' [ViewTrip] WHERE [KodeRute] = 'R1' AND [Status] = 'OPEN';".
                .CommandText = String.Format(FViewTripSAF, Filter)
            End With

            oCmd.Connection.Open()

        Else
            With SqlTransObj.SqlCmd
                .CommandType = Data.CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                ' Same formatted text for the transaction command. No parameters are involved, so
                ' the Parameters.Clear below only removes leftovers from an earlier call.
                .CommandText = String.Format(FViewTripSAF, Filter)
            End With

        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = oCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' A filter that matches nothing is not an error: Result is EMPTY and Rows is empty,
            ' while a filter the server cannot parse lands in the catch as FAILED with the
            ' server's message.
            If Me.Rows.Count = 0 Then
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
            oCmd.Connection.Close()
            oCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Placeholder {1} sits in the TOP clause and {0} after WHERE, so the Format arguments are
    ''' given filter first and row count second even though the count appears earlier in the text.
    ''' </summary>
    Private FViewTripSAFTOPN As String = "SELECT TOP {1} [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay], [TipeBangku] FROM [ViewTrip] WHERE {0};"
    ''' <summary>
    ''' Same as GetDataFilter but caps the number of rows the server returns at NumberOfRows. The
    ''' count is formatted into the text as an integer, not passed as a parameter.
    ''' </summary>
    Public Function GetDataFilterTopN(Filter As String, NumberOfRows As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim oCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader
        Dr = Nothing
        If SqlTransObj Is Nothing Then
            oCmd = New SqlClient.SqlCommand()
            With oCmd
                .Connection = New SqlClient.SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                ' For example, Filter "[Status] = 'OPEN'" with NumberOfRows 5 yields "SELECT TOP 5
                ' [KodePerjalanan], ... FROM [ViewTrip] WHERE [Status] = 'OPEN';", and Rows then
                ' holds at most 5 rows.
                .CommandText = String.Format(FViewTripSAFTOPN, Filter, NumberOfRows)
            End With

            oCmd.Connection.Open()

        Else
            With SqlTransObj.SqlCmd
                .CommandType = Data.CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = String.Format(FViewTripSAFTOPN, Filter, NumberOfRows)
            End With

        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = oCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' With a cap of N, RowCount ends up between 0 and N; EMPTY is reported only for 0.
            If Me.Rows.Count = 0 Then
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
            oCmd.Connection.Close()
            oCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

#End Region

#Region "Insert"
    ''' <summary>
    ''' The INSERT is followed in the same batch by a SELECT of the 31 columns. Whatever that SELECT
    ''' returns is what Insert maps into Rows.
    ''' </summary>
    Private FViewTripI As String = "INSERT INTO [ViewTrip] ([KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay], [TipeBangku]) VALUES (@pKodePerjalanan, @pKodeRute, @pKodeBus, @pKodeDriver, @pKodeDriver2, @pKodeKenek, @pWaktuKeberangkatan, @pWaktuSampai, @pCatatan, @pCB, @pCO, @pMB, @pMO, @pNamaSupir, @pNamaKenek, @pServiceRoute, @pHarga, @pDiskon, @pNoPlatKendaraan, @pStatus, @pKodeRestoran, @pWaktuTibaRestoran, @pKodeJadwalRute, @pOrigin, @pOriginRegion, @pDestination, @pDestinationRegion, @pKodeDestinasi, @pWaktuSampaiRestoranCirebon, @pNextDay, @pTipeBangku); SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay], [TipeBangku] FROM [ViewTrip] WHERE ;"
    ''' <summary>
    ''' Inserts one row from 31 positional values, typed Object so callers can pass Nothing for any
    ''' column. Parameter values are bound in the same order as the column list in FViewTripI.
    ''' </summary>
    Public Function Insert(pKodePerjalanan As Object, pKodeRute As Object, pKodeBus As Object, pKodeDriver As Object, pKodeDriver2 As Object, pKodeKenek As Object, pWaktuKeberangkatan As Object, pWaktuSampai As Object, pCatatan As Object, pCB As Object, pCO As Object, pMB As Object, pMO As Object, pNamaSupir As Object, pNamaKenek As Object, pServiceRoute As Object, pHarga As Object, pDiskon As Object, pNoPlatKendaraan As Object, pStatus As Object, pKodeRestoran As Object, pWaktuTibaRestoran As Object, pKodeJadwalRute As Object, pOrigin As Object, pOriginRegion As Object, pDestination As Object, pDestinationRegion As Object, pKodeDestinasi As Object, pWaktuSampaiRestoranCirebon As Object, pNextDay As Object, pTipeBangku As Object) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim oCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader
        Dr = Nothing
        If SqlTransObj Is Nothing Then
            oCmd = New SqlClient.SqlCommand()
            With oCmd
                .Connection = New SqlClient.SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripI
            End With

            oCmd.Connection.Open()

        Else
            With SqlTransObj.SqlCmd
                .CommandType = Data.CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripI
            End With

        End If

        ' Parameters are added and then addressed by index 0 to 30, so each Add must stay directly
        ' before the Value assignment of the same index. Inserting a new parameter in the middle
        ' without renumbering every later index would put values on the wrong parameters.
        Try
            If SqlTransObj Is Nothing Then
                oCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                ' Nothing becomes DBNull.Value so the column is sent as SQL NULL. A parameter
                ' whose Value is left as Nothing would not be sent at all, and the server would
                ' reject the command. IIf evaluates both branches, which is harmless here because
                ' both are plain values.
                oCmd.Parameters(0).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                oCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                oCmd.Parameters(1).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                oCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                oCmd.Parameters(2).Value = IIf(pKodeBus Is Nothing, DBNull.Value, pKodeBus)
                oCmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
                oCmd.Parameters(3).Value = IIf(pKodeDriver Is Nothing, DBNull.Value, pKodeDriver)
                oCmd.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
                oCmd.Parameters(4).Value = IIf(pKodeDriver2 Is Nothing, DBNull.Value, pKodeDriver2)
                oCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                oCmd.Parameters(5).Value = IIf(pKodeKenek Is Nothing, DBNull.Value, pKodeKenek)
                ' The DateTime parameters need values convertible to a date, such as Date or a
                ' date string the provider can parse. Otherwise conversion fails at execution and
                ' the call ends FAILED.
                oCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                oCmd.Parameters(6).Value = IIf(pWaktuKeberangkatan Is Nothing, DBNull.Value, pWaktuKeberangkatan)
                oCmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                oCmd.Parameters(7).Value = IIf(pWaktuSampai Is Nothing, DBNull.Value, pWaktuSampai)
                oCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                oCmd.Parameters(8).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                oCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                oCmd.Parameters(9).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                oCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                oCmd.Parameters(10).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                oCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                oCmd.Parameters(11).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                oCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                oCmd.Parameters(12).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                oCmd.Parameters.Add("@pNamaSupir", SqlDbType.VarChar)
                oCmd.Parameters(13).Value = IIf(pNamaSupir Is Nothing, DBNull.Value, pNamaSupir)
                oCmd.Parameters.Add("@pNamaKenek", SqlDbType.VarChar)
                oCmd.Parameters(14).Value = IIf(pNamaKenek Is Nothing, DBNull.Value, pNamaKenek)
                oCmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
                oCmd.Parameters(15).Value = IIf(pServiceRoute Is Nothing, DBNull.Value, pServiceRoute)
                ' Harga and Diskon go out as Decimal; any numeric Object the provider can convert
                ' is accepted.
                oCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                oCmd.Parameters(16).Value = IIf(pHarga Is Nothing, DBNull.Value, pHarga)
                oCmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
                oCmd.Parameters(17).Value = IIf(pDiskon Is Nothing, DBNull.Value, pDiskon)
                oCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                oCmd.Parameters(18).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
                oCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                oCmd.Parameters(19).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                oCmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                oCmd.Parameters(20).Value = IIf(pKodeRestoran Is Nothing, DBNull.Value, pKodeRestoran)
                oCmd.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
                oCmd.Parameters(21).Value = IIf(pWaktuTibaRestoran Is Nothing, DBNull.Value, pWaktuTibaRestoran)
                oCmd.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                oCmd.Parameters(22).Value = IIf(pKodeJadwalRute Is Nothing, DBNull.Value, pKodeJadwalRute)
                oCmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
                oCmd.Parameters(23).Value = IIf(pOrigin Is Nothing, DBNull.Value, pOrigin)
                oCmd.Parameters.Add("@pOriginRegion", SqlDbType.VarChar)
                oCmd.Parameters(24).Value = IIf(pOriginRegion Is Nothing, DBNull.Value, pOriginRegion)
                oCmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
                oCmd.Parameters(25).Value = IIf(pDestination Is Nothing, DBNull.Value, pDestination)
                oCmd.Parameters.Add("@pDestinationRegion", SqlDbType.VarChar)
                oCmd.Parameters(26).Value = IIf(pDestinationRegion Is Nothing, DBNull.Value, pDestinationRegion)
                oCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                oCmd.Parameters(27).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                ' WaktuSampaiRestoranCirebon is bound as VarChar rather than DateTime, matching
                ' the String column type used for it in ViewTripDataTable.
                oCmd.Parameters.Add("@pWaktuSampaiRestoranCirebon", SqlDbType.VarChar)
                oCmd.Parameters(28).Value = IIf(pWaktuSampaiRestoranCirebon Is Nothing, DBNull.Value, pWaktuSampaiRestoranCirebon)
                oCmd.Parameters.Add("@pNextDay", SqlDbType.VarChar)
                oCmd.Parameters(29).Value = IIf(pNextDay Is Nothing, DBNull.Value, pNextDay)
                oCmd.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                oCmd.Parameters(30).Value = IIf(pTipeBangku Is Nothing, DBNull.Value, pTipeBangku)
                ' One round trip runs both the INSERT and the trailing SELECT; the reader exposes
                ' the SELECT's rows.
                Dr = oCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clearing first matters doubly here. Without it, the 31 Adds would append after
                ' an earlier call's parameters, and indexes 0 to 30 would then assign values to
                ' the old set instead of the new one.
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
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(30).Value = IIf(pTipeBangku Is Nothing, DBNull.Value, pTipeBangku)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Rows is replaced with whatever the batch returned, so after an Insert it no longer
            ' holds rows from an earlier read.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' SUCCESS is set unconditionally once execution and mapping finish. Unlike the read
            ' methods, no EMPTY case is produced even when IsHasResult is False.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            oCmd.Connection.Close()
            oCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Same INSERT without any trailing SELECT, so the batch yields no result set.
    ''' </summary>
    Private FViewTripI_NS As String = "INSERT INTO [ViewTrip] ([KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay], [TipeBangku]) VALUES (@pKodePerjalanan, @pKodeRute, @pKodeBus, @pKodeDriver, @pKodeDriver2, @pKodeKenek, @pWaktuKeberangkatan, @pWaktuSampai, @pCatatan, @pCB, @pCO, @pMB, @pMO, @pNamaSupir, @pNamaKenek, @pServiceRoute, @pHarga, @pDiskon, @pNoPlatKendaraan, @pStatus, @pKodeRestoran, @pWaktuTibaRestoran, @pKodeJadwalRute, @pOrigin, @pOriginRegion, @pDestination, @pDestinationRegion, @pKodeDestinasi, @pWaktuSampaiRestoranCirebon, @pNextDay, @pTipeBangku);"
    ''' <summary>
    ''' Inserts one row with the same positional arguments, Nothing-to-DBNull mapping and parameter
    ''' types as Insert. It returns no data: after it runs, Rows is empty and IsHasResult is False.
    ''' </summary>
    Public Function InsertNoSelect(pKodePerjalanan As Object, pKodeRute As Object, pKodeBus As Object, pKodeDriver As Object, pKodeDriver2 As Object, pKodeKenek As Object, pWaktuKeberangkatan As Object, pWaktuSampai As Object, pCatatan As Object, pCB As Object, pCO As Object, pMB As Object, pMO As Object, pNamaSupir As Object, pNamaKenek As Object, pServiceRoute As Object, pHarga As Object, pDiskon As Object, pNoPlatKendaraan As Object, pStatus As Object, pKodeRestoran As Object, pWaktuTibaRestoran As Object, pKodeJadwalRute As Object, pOrigin As Object, pOriginRegion As Object, pDestination As Object, pDestinationRegion As Object, pKodeDestinasi As Object, pWaktuSampaiRestoranCirebon As Object, pNextDay As Object, pTipeBangku As Object) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim oCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader
        Dr = Nothing
        If SqlTransObj Is Nothing Then
            oCmd = New SqlClient.SqlCommand()
            With oCmd
                .Connection = New SqlClient.SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripI_NS
            End With

            oCmd.Connection.Open()

        Else
            With SqlTransObj.SqlCmd
                .CommandType = Data.CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripI_NS
            End With

        End If

        Try
            If SqlTransObj Is Nothing Then
                oCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                oCmd.Parameters(0).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                oCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                oCmd.Parameters(1).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                oCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                oCmd.Parameters(2).Value = IIf(pKodeBus Is Nothing, DBNull.Value, pKodeBus)
                oCmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
                oCmd.Parameters(3).Value = IIf(pKodeDriver Is Nothing, DBNull.Value, pKodeDriver)
                oCmd.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
                oCmd.Parameters(4).Value = IIf(pKodeDriver2 Is Nothing, DBNull.Value, pKodeDriver2)
                oCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                oCmd.Parameters(5).Value = IIf(pKodeKenek Is Nothing, DBNull.Value, pKodeKenek)
                oCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                oCmd.Parameters(6).Value = IIf(pWaktuKeberangkatan Is Nothing, DBNull.Value, pWaktuKeberangkatan)
                oCmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                oCmd.Parameters(7).Value = IIf(pWaktuSampai Is Nothing, DBNull.Value, pWaktuSampai)
                oCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                oCmd.Parameters(8).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                oCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                oCmd.Parameters(9).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                oCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                oCmd.Parameters(10).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                oCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                oCmd.Parameters(11).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                oCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                oCmd.Parameters(12).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                oCmd.Parameters.Add("@pNamaSupir", SqlDbType.VarChar)
                oCmd.Parameters(13).Value = IIf(pNamaSupir Is Nothing, DBNull.Value, pNamaSupir)
                oCmd.Parameters.Add("@pNamaKenek", SqlDbType.VarChar)
                oCmd.Parameters(14).Value = IIf(pNamaKenek Is Nothing, DBNull.Value, pNamaKenek)
                oCmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
                oCmd.Parameters(15).Value = IIf(pServiceRoute Is Nothing, DBNull.Value, pServiceRoute)
                oCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                oCmd.Parameters(16).Value = IIf(pHarga Is Nothing, DBNull.Value, pHarga)
                oCmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
                oCmd.Parameters(17).Value = IIf(pDiskon Is Nothing, DBNull.Value, pDiskon)
                oCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                oCmd.Parameters(18).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
                oCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                oCmd.Parameters(19).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                oCmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                oCmd.Parameters(20).Value = IIf(pKodeRestoran Is Nothing, DBNull.Value, pKodeRestoran)
                oCmd.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
                oCmd.Parameters(21).Value = IIf(pWaktuTibaRestoran Is Nothing, DBNull.Value, pWaktuTibaRestoran)
                oCmd.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                oCmd.Parameters(22).Value = IIf(pKodeJadwalRute Is Nothing, DBNull.Value, pKodeJadwalRute)
                oCmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
                oCmd.Parameters(23).Value = IIf(pOrigin Is Nothing, DBNull.Value, pOrigin)
                oCmd.Parameters.Add("@pOriginRegion", SqlDbType.VarChar)
                oCmd.Parameters(24).Value = IIf(pOriginRegion Is Nothing, DBNull.Value, pOriginRegion)
                oCmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
                oCmd.Parameters(25).Value = IIf(pDestination Is Nothing, DBNull.Value, pDestination)
                oCmd.Parameters.Add("@pDestinationRegion", SqlDbType.VarChar)
                oCmd.Parameters(26).Value = IIf(pDestinationRegion Is Nothing, DBNull.Value, pDestinationRegion)
                oCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                oCmd.Parameters(27).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                oCmd.Parameters.Add("@pWaktuSampaiRestoranCirebon", SqlDbType.VarChar)
                oCmd.Parameters(28).Value = IIf(pWaktuSampaiRestoranCirebon Is Nothing, DBNull.Value, pWaktuSampaiRestoranCirebon)
                oCmd.Parameters.Add("@pNextDay", SqlDbType.VarChar)
                oCmd.Parameters(29).Value = IIf(pNextDay Is Nothing, DBNull.Value, pNextDay)
                oCmd.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                oCmd.Parameters(30).Value = IIf(pTipeBangku Is Nothing, DBNull.Value, pTipeBangku)
                ' The reader is opened only to run the batch; with no result set its first Read
                ' returns False.
                Dr = oCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Same reason as in Insert: the shared command's parameter list must start empty
                ' so indexes 0 to 30 land on the parameters added just below.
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
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(30).Value = IIf(pTipeBangku Is Nothing, DBNull.Value, pTipeBangku)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' AssignResult still runs and clears Rows, so rows from a previous read are discarded
            ' even though nothing is read back.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' Reported as SUCCESS once the statement executes without an exception; the number of
            ' rows inserted is not checked.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            oCmd.Connection.Close()
            oCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function
#End Region

#Region "Delete"

    ''' <summary>
    ''' Command text: a SELECT of the 31 columns followed by a DELETE in one batch.
    ''' </summary>
    Private FViewTripD As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay], [TipeBangku] FROM [ViewTrip] WHERE ; DELETE FROM [ViewTrip] WHERE ;"
    ''' <summary>
    ''' Runs the FViewTripD batch on the usual connection or transaction path and maps the first
    ''' result set into Rows. It takes no arguments and binds no parameters.
    ''' </summary>
    Public Function DeleteByKey() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim oCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader
        Dr = Nothing
        If SqlTransObj Is Nothing Then
            oCmd = New SqlClient.SqlCommand()
            With oCmd
                .Connection = New SqlClient.SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripD
            End With

            oCmd.Connection.Open()

        Else
            With SqlTransObj.SqlCmd
                .CommandType = Data.CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripD
            End With

        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = oCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Only the first result set is mapped; IsHasResult reports whether that set had any
            ' rows.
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
            oCmd.Connection.Close()
            oCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    Private FViewTripDF As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay], [TipeBangku] FROM [ViewTrip] WHERE {0}; DELETE FROM [ViewTrip] WHERE {0};"
    ''' <summary>
    ''' Deletes the rows matching a caller-written condition and returns them. The same Filter fills
    ''' both {0} placeholders, so the SELECT and the DELETE test an identical condition within one
    ''' batch.
    ''' </summary>
    Public Function DeleteFilter(Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim oCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader
        Dr = Nothing
        If SqlTransObj Is Nothing Then
            oCmd = New SqlClient.SqlCommand()
            With oCmd
                .Connection = New SqlClient.SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                ' For example, Filter "[KodeBus] = 'B7'" yields "SELECT ... FROM [ViewTrip] WHERE
                ' [KodeBus] = 'B7'; DELETE FROM [ViewTrip] WHERE [KodeBus] = 'B7';".
                .CommandText = String.Format(FViewTripDF, Filter)
            End With

            oCmd.Connection.Open()

        Else
            With SqlTransObj.SqlCmd
                .CommandType = Data.CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = String.Format(FViewTripDF, Filter)
            End With

        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = oCmd.ExecuteReader(CommandBehaviour)
            Else
                ' The filter is inlined rather than parameterised, so clearing leaves the shared
                ' command with no parameters at all.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' The SELECT comes before the DELETE, so Rows holds the matched rows as they stood
            ' just before deletion, and IsHasResult True means the filter matched at least one
            ' row.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' A filter matching nothing still reports SUCCESS with an empty Rows; IsHasResult is
            ' the value to test.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            oCmd.Connection.Close()
            oCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function
#End Region

#Region "Truncate"
    ''' <summary>
    ''' TRUNCATE TABLE removes every row at once and takes no WHERE clause.
    ''' </summary>
    Private FViewTripT As String = "TRUNCATE TABLE [ViewTrip];"
    ''' <summary>
    ''' Empties the table on the usual connection or transaction path. It returns no result set, so
    ''' Rows ends up cleared and IsHasResult False.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim oCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader
        Dr = Nothing
        If SqlTransObj Is Nothing Then
            oCmd = New SqlClient.SqlCommand()
            With oCmd
                .Connection = New SqlClient.SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripT
            End With

            oCmd.Connection.Open()

        Else
            With SqlTransObj.SqlCmd
                .CommandType = Data.CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripT
            End With

        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = oCmd.ExecuteReader(CommandBehaviour)
            Else
                ' In transaction mode the truncate runs inside the caller's transaction, so it
                ' only becomes permanent when the owner of SqlTransObj commits.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Run only for its side effect of clearing Rows, since TRUNCATE produces no rows to
            ' read.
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
            oCmd.Connection.Close()
            oCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function
#End Region

#Region "Update"
    ''' <summary>
    ''' An UPDATE that sets all 31 columns from the parameters, followed in the same batch by a
    ''' SELECT of the 31 columns.
    ''' </summary>
    Private FViewTripU As String = "UPDATE [ViewTrip] SET [KodePerjalanan] = @pKodePerjalanan, [KodeRute] = @pKodeRute, [KodeBus] = @pKodeBus, [KodeDriver] = @pKodeDriver, [KodeDriver2] = @pKodeDriver2, [KodeKenek] = @pKodeKenek, [WaktuKeberangkatan] = @pWaktuKeberangkatan, [WaktuSampai] = @pWaktuSampai, [Catatan] = @pCatatan, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [NamaSupir] = @pNamaSupir, [NamaKenek] = @pNamaKenek, [ServiceRoute] = @pServiceRoute, [Harga] = @pHarga, [Diskon] = @pDiskon, [NoPlatKendaraan] = @pNoPlatKendaraan, [Status] = @pStatus, [KodeRestoran] = @pKodeRestoran, [WaktuTibaRestoran] = @pWaktuTibaRestoran, [KodeJadwalRute] = @pKodeJadwalRute, [Origin] = @pOrigin, [OriginRegion] = @pOriginRegion, [Destination] = @pDestination, [DestinationRegion] = @pDestinationRegion, [KodeDestinasi] = @pKodeDestinasi, [WaktuSampaiRestoranCirebon] = @pWaktuSampaiRestoranCirebon, [NextDay] = @pNextDay, [TipeBangku] = @pTipeBangku WHERE ; SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay], [TipeBangku] FROM [ViewTrip] WHERE ;"
    ''' <summary>
    ''' Loads UpdateRow so a caller can change its fields and then call Update or UpdateNoSelect,
    ''' which send those fields back. It runs FViewTripSK and reads the result into UpdateRow
    ''' directly instead of going through AssignResult, so IsHasResult is left unset.
    ''' </summary>
    Public Function BeginUpdate() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim oCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader
        Dr = Nothing
        If SqlTransObj Is Nothing Then
            oCmd = New SqlClient.SqlCommand()
            With oCmd
                .Connection = New SqlClient.SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripSK
            End With

            oCmd.Connection.Open()

        Else
            With SqlTransObj.SqlCmd
                .CommandType = Data.CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripSK
            End With

        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = oCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Rows is cleared and never refilled in this method, so after BeginUpdate RowCount is
            ' 0 and the Row property throws until another read runs.
            Rows.Clear()

            ' Every row read overwrites the same UpdateRow object. If the reader returns 3 rows,
            ' UpdateRow ends with the third row's values; if it returns none, UpdateRow keeps
            ' whatever it held before.
            While Dr.Read
                ' Columns 0 to 5 are cast with no DBNull check, so a NULL in any of them throws
                ' InvalidCastException and the call ends FAILED, with UpdateRow partly overwritten
                ' by the earlier assignments of that row.
                UpdateRow.KodePerjalanan = CType(Dr(0), String)
                UpdateRow.KodeRute = CType(Dr(1), String)
                UpdateRow.KodeBus = CType(Dr(2), String)
                UpdateRow.KodeDriver = CType(Dr(3), String)
                UpdateRow.KodeDriver2 = CType(Dr(4), String)
                UpdateRow.KodeKenek = CType(Dr(5), String)
                ' IIf turns DBNull into Nothing, and CType(Nothing, Date?) yields a Date? with no
                ' value. Update later maps that back to DBNull.Value.
                UpdateRow.WaktuKeberangkatan = CType(IIf(Dr.IsDBNull(6), Nothing, Dr(6)), Date?)
                UpdateRow.WaktuSampai = CType(IIf(Dr.IsDBNull(7), Nothing, Dr(7)), Date?)
                UpdateRow.Catatan = CType(IIf(Dr.IsDBNull(8), Nothing, Dr(8)), String)
                UpdateRow.CB = CType(IIf(Dr.IsDBNull(9), Nothing, Dr(9)), String)
                UpdateRow.CO = CType(IIf(Dr.IsDBNull(10), Nothing, Dr(10)), Date?)
                UpdateRow.MB = CType(IIf(Dr.IsDBNull(11), Nothing, Dr(11)), String)
                UpdateRow.MO = CType(IIf(Dr.IsDBNull(12), Nothing, Dr(12)), Date?)
                UpdateRow.NamaSupir = CType(IIf(Dr.IsDBNull(13), Nothing, Dr(13)), String)
                UpdateRow.NamaKenek = CType(IIf(Dr.IsDBNull(14), Nothing, Dr(14)), String)
                UpdateRow.ServiceRoute = CType(IIf(Dr.IsDBNull(15), Nothing, Dr(15)), String)
                ' Harga is converted with CDbl rather than passed through as read, the same way
                ' AssignResult treats it.
                If Dr.IsDBNull(16) Then
                    UpdateRow.Harga = Nothing
                Else
                    UpdateRow.Harga = CDbl(Dr(16))
                End If
                If Dr.IsDBNull(17) Then
                    UpdateRow.Diskon = Nothing
                Else
                    UpdateRow.Diskon = CDbl(Dr(17))
                End If
                UpdateRow.NoPlatKendaraan = CType(IIf(Dr.IsDBNull(18), Nothing, Dr(18)), String)
                UpdateRow.Status = CType(IIf(Dr.IsDBNull(19), Nothing, Dr(19)), String)
                UpdateRow.KodeRestoran = CType(IIf(Dr.IsDBNull(20), Nothing, Dr(20)), String)
                UpdateRow.WaktuTibaRestoran = CType(IIf(Dr.IsDBNull(21), Nothing, Dr(21)), Date?)
                UpdateRow.KodeJadwalRute = CType(IIf(Dr.IsDBNull(22), Nothing, Dr(22)), String)
                ' Origin and Destination, like columns 0 to 5, are read without a DBNull check, so
                ' a NULL there also ends the call as FAILED.
                UpdateRow.Origin = CType(Dr(23), String)
                UpdateRow.OriginRegion = CType(IIf(Dr.IsDBNull(24), Nothing, Dr(24)), String)
                UpdateRow.Destination = CType(Dr(25), String)
                UpdateRow.DestinationRegion = CType(IIf(Dr.IsDBNull(26), Nothing, Dr(26)), String)
                UpdateRow.KodeDestinasi = CType(IIf(Dr.IsDBNull(27), Nothing, Dr(27)), String)
                UpdateRow.WaktuSampaiRestoranCirebon = CType(IIf(Dr.IsDBNull(28), Nothing, Dr(28)), String)
                UpdateRow.NextDay = CType(IIf(Dr.IsDBNull(29), Nothing, Dr(29)), String)
                UpdateRow.TipeBangku = CType(IIf(Dr.IsDBNull(30), Nothing, Dr(30)), String)
            End While

            Dr.Close()
            Dr = Nothing

            ' SUCCESS is set even when no row was read. A caller cannot tell from Result whether
            ' UpdateRow was actually refreshed.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            oCmd.Connection.Close()
            oCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Sends UpdateRow's 31 fields as the parameters of FViewTripU. The usual order is BeginUpdate,
    ''' then edits to UpdateRow, then Update. Whatever the batch returns replaces Rows.
    ''' </summary>
    Public Function Update() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim oCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader
        Dr = Nothing
        If SqlTransObj Is Nothing Then
            oCmd = New SqlClient.SqlCommand()
            With oCmd
                .Connection = New SqlClient.SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripU
            End With

            oCmd.Connection.Open()

        Else
            With SqlTransObj.SqlCmd
                .CommandType = Data.CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripU
            End With

        End If

        Try
            If SqlTransObj Is Nothing Then
                ' Only on the non-transaction path, GetDataByKey runs first on its own separate
                ' connection. It replaces Rows and LastExecutionResult, its return value is
                ' discarded, and a failure inside it does not stop this update.
                ' LastExecutionResult is overwritten again at the end of Update.
                GetDataByKey()
                oCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                ' The first six fields, and Origin and Destination further down, are assigned
                ' without Nothing-to-DBNull mapping. A Nothing there would leave the parameter
                ' with no value, which the server rejects, so these fields must be set before
                ' calling.
                oCmd.Parameters(0).Value = UpdateRow.KodePerjalanan
                oCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                oCmd.Parameters(1).Value = UpdateRow.KodeRute
                oCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                oCmd.Parameters(2).Value = UpdateRow.KodeBus
                oCmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
                oCmd.Parameters(3).Value = UpdateRow.KodeDriver
                oCmd.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
                oCmd.Parameters(4).Value = UpdateRow.KodeDriver2
                oCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                oCmd.Parameters(5).Value = UpdateRow.KodeKenek
                oCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                ' A Date? with no value compares as Nothing here, so an empty date is sent as SQL
                ' NULL instead of a default date.
                oCmd.Parameters(6).Value = IIf(UpdateRow.WaktuKeberangkatan Is Nothing, DBNull.Value, UpdateRow.WaktuKeberangkatan)
                oCmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                oCmd.Parameters(7).Value = IIf(UpdateRow.WaktuSampai Is Nothing, DBNull.Value, UpdateRow.WaktuSampai)
                oCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                oCmd.Parameters(8).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                oCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                oCmd.Parameters(9).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                oCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                oCmd.Parameters(10).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                oCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                oCmd.Parameters(11).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                oCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                oCmd.Parameters(12).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                oCmd.Parameters.Add("@pNamaSupir", SqlDbType.VarChar)
                oCmd.Parameters(13).Value = IIf(UpdateRow.NamaSupir Is Nothing, DBNull.Value, UpdateRow.NamaSupir)
                oCmd.Parameters.Add("@pNamaKenek", SqlDbType.VarChar)
                oCmd.Parameters(14).Value = IIf(UpdateRow.NamaKenek Is Nothing, DBNull.Value, UpdateRow.NamaKenek)
                oCmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
                oCmd.Parameters(15).Value = IIf(UpdateRow.ServiceRoute Is Nothing, DBNull.Value, UpdateRow.ServiceRoute)
                oCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                ' Harga and Diskon follow the same rule: Nothing goes out as DBNull.Value.
                oCmd.Parameters(16).Value = IIf(UpdateRow.Harga Is Nothing, DBNull.Value, UpdateRow.Harga)
                oCmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
                oCmd.Parameters(17).Value = IIf(UpdateRow.Diskon Is Nothing, DBNull.Value, UpdateRow.Diskon)
                oCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                oCmd.Parameters(18).Value = IIf(UpdateRow.NoPlatKendaraan Is Nothing, DBNull.Value, UpdateRow.NoPlatKendaraan)
                oCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                oCmd.Parameters(19).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
                oCmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                oCmd.Parameters(20).Value = IIf(UpdateRow.KodeRestoran Is Nothing, DBNull.Value, UpdateRow.KodeRestoran)
                oCmd.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
                oCmd.Parameters(21).Value = IIf(UpdateRow.WaktuTibaRestoran Is Nothing, DBNull.Value, UpdateRow.WaktuTibaRestoran)
                oCmd.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                oCmd.Parameters(22).Value = IIf(UpdateRow.KodeJadwalRute Is Nothing, DBNull.Value, UpdateRow.KodeJadwalRute)
                oCmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
                ' Origin is bound directly, like the key fields at the top; it must not be
                ' Nothing.
                oCmd.Parameters(23).Value = UpdateRow.Origin
                oCmd.Parameters.Add("@pOriginRegion", SqlDbType.VarChar)
                oCmd.Parameters(24).Value = IIf(UpdateRow.OriginRegion Is Nothing, DBNull.Value, UpdateRow.OriginRegion)
                oCmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
                oCmd.Parameters(25).Value = UpdateRow.Destination
                oCmd.Parameters.Add("@pDestinationRegion", SqlDbType.VarChar)
                oCmd.Parameters(26).Value = IIf(UpdateRow.DestinationRegion Is Nothing, DBNull.Value, UpdateRow.DestinationRegion)
                oCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                oCmd.Parameters(27).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                oCmd.Parameters.Add("@pWaktuSampaiRestoranCirebon", SqlDbType.VarChar)
                oCmd.Parameters(28).Value = IIf(UpdateRow.WaktuSampaiRestoranCirebon Is Nothing, DBNull.Value, UpdateRow.WaktuSampaiRestoranCirebon)
                oCmd.Parameters.Add("@pNextDay", SqlDbType.VarChar)
                oCmd.Parameters(29).Value = IIf(UpdateRow.NextDay Is Nothing, DBNull.Value, UpdateRow.NextDay)
                oCmd.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                oCmd.Parameters(30).Value = IIf(UpdateRow.TipeBangku Is Nothing, DBNull.Value, UpdateRow.TipeBangku)
                ' Runs the UPDATE and its trailing SELECT in one round trip on the connection
                ' opened above. That connection is distinct from the one GetDataByKey used and
                ' already closed.
                Dr = oCmd.ExecuteReader(CommandBehaviour)
            Else
                ' The transaction path does not call GetDataByKey, so Rows is not refreshed before
                ' the update here, and only this command's own results replace it.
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
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(30).Value = IIf(UpdateRow.TipeBangku Is Nothing, DBNull.Value, UpdateRow.TipeBangku)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Rows is replaced with the rows returned by the trailing SELECT of the batch.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' SUCCESS does not depend on how many rows the UPDATE changed; IsHasResult only
            ' reflects the trailing SELECT.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            oCmd.Connection.Close()
            oCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' The same UPDATE as FViewTripU without the trailing SELECT, so the batch returns no rows.
    ''' </summary>
    Private FViewTripU_NS As String = "UPDATE [ViewTrip] SET [KodePerjalanan] = @pKodePerjalanan, [KodeRute] = @pKodeRute, [KodeBus] = @pKodeBus, [KodeDriver] = @pKodeDriver, [KodeDriver2] = @pKodeDriver2, [KodeKenek] = @pKodeKenek, [WaktuKeberangkatan] = @pWaktuKeberangkatan, [WaktuSampai] = @pWaktuSampai, [Catatan] = @pCatatan, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [NamaSupir] = @pNamaSupir, [NamaKenek] = @pNamaKenek, [ServiceRoute] = @pServiceRoute, [Harga] = @pHarga, [Diskon] = @pDiskon, [NoPlatKendaraan] = @pNoPlatKendaraan, [Status] = @pStatus, [KodeRestoran] = @pKodeRestoran, [WaktuTibaRestoran] = @pWaktuTibaRestoran, [KodeJadwalRute] = @pKodeJadwalRute, [Origin] = @pOrigin, [OriginRegion] = @pOriginRegion, [Destination] = @pDestination, [DestinationRegion] = @pDestinationRegion, [KodeDestinasi] = @pKodeDestinasi, [WaktuSampaiRestoranCirebon] = @pWaktuSampaiRestoranCirebon, [NextDay] = @pNextDay, [TipeBangku] = @pTipeBangku WHERE ;"
    ''' <summary>
    ''' Writes UpdateRow back exactly as Update does, with the same parameter order, the same
    ''' Nothing handling and the same must-be-set fields, but reads nothing back.
    ''' </summary>
    Public Function UpdateNoSelect() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim oCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader
        Dr = Nothing
        If SqlTransObj Is Nothing Then
            oCmd = New SqlClient.SqlCommand()
            With oCmd
                .Connection = New SqlClient.SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripU_NS
            End With

            oCmd.Connection.Open()

        Else
            With SqlTransObj.SqlCmd
                .CommandType = Data.CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FViewTripU_NS
            End With

        End If

        Try
            If SqlTransObj Is Nothing Then
                ' As in Update, GetDataByKey first fills Rows on its own connection. AssignResult
                ' further down then empties Rows again because this batch returns no result set,
                ' so the only lasting effect of that read is the extra round trip.
                GetDataByKey()
                oCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                oCmd.Parameters(0).Value = UpdateRow.KodePerjalanan
                oCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                oCmd.Parameters(1).Value = UpdateRow.KodeRute
                oCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                oCmd.Parameters(2).Value = UpdateRow.KodeBus
                oCmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
                oCmd.Parameters(3).Value = UpdateRow.KodeDriver
                oCmd.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
                oCmd.Parameters(4).Value = UpdateRow.KodeDriver2
                oCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                oCmd.Parameters(5).Value = UpdateRow.KodeKenek
                oCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                oCmd.Parameters(6).Value = IIf(UpdateRow.WaktuKeberangkatan Is Nothing, DBNull.Value, UpdateRow.WaktuKeberangkatan)
                oCmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                oCmd.Parameters(7).Value = IIf(UpdateRow.WaktuSampai Is Nothing, DBNull.Value, UpdateRow.WaktuSampai)
                oCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                oCmd.Parameters(8).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                oCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                oCmd.Parameters(9).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                oCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                oCmd.Parameters(10).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                oCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                oCmd.Parameters(11).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                oCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                oCmd.Parameters(12).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                oCmd.Parameters.Add("@pNamaSupir", SqlDbType.VarChar)
                oCmd.Parameters(13).Value = IIf(UpdateRow.NamaSupir Is Nothing, DBNull.Value, UpdateRow.NamaSupir)
                oCmd.Parameters.Add("@pNamaKenek", SqlDbType.VarChar)
                oCmd.Parameters(14).Value = IIf(UpdateRow.NamaKenek Is Nothing, DBNull.Value, UpdateRow.NamaKenek)
                oCmd.Parameters.Add("@pServiceRoute", SqlDbType.VarChar)
                oCmd.Parameters(15).Value = IIf(UpdateRow.ServiceRoute Is Nothing, DBNull.Value, UpdateRow.ServiceRoute)
                oCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                oCmd.Parameters(16).Value = IIf(UpdateRow.Harga Is Nothing, DBNull.Value, UpdateRow.Harga)
                oCmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
                oCmd.Parameters(17).Value = IIf(UpdateRow.Diskon Is Nothing, DBNull.Value, UpdateRow.Diskon)
                oCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                oCmd.Parameters(18).Value = IIf(UpdateRow.NoPlatKendaraan Is Nothing, DBNull.Value, UpdateRow.NoPlatKendaraan)
                oCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                oCmd.Parameters(19).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
                oCmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                oCmd.Parameters(20).Value = IIf(UpdateRow.KodeRestoran Is Nothing, DBNull.Value, UpdateRow.KodeRestoran)
                oCmd.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
                oCmd.Parameters(21).Value = IIf(UpdateRow.WaktuTibaRestoran Is Nothing, DBNull.Value, UpdateRow.WaktuTibaRestoran)
                oCmd.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                oCmd.Parameters(22).Value = IIf(UpdateRow.KodeJadwalRute Is Nothing, DBNull.Value, UpdateRow.KodeJadwalRute)
                oCmd.Parameters.Add("@pOrigin", SqlDbType.VarChar)
                oCmd.Parameters(23).Value = UpdateRow.Origin
                oCmd.Parameters.Add("@pOriginRegion", SqlDbType.VarChar)
                oCmd.Parameters(24).Value = IIf(UpdateRow.OriginRegion Is Nothing, DBNull.Value, UpdateRow.OriginRegion)
                oCmd.Parameters.Add("@pDestination", SqlDbType.VarChar)
                oCmd.Parameters(25).Value = UpdateRow.Destination
                oCmd.Parameters.Add("@pDestinationRegion", SqlDbType.VarChar)
                oCmd.Parameters(26).Value = IIf(UpdateRow.DestinationRegion Is Nothing, DBNull.Value, UpdateRow.DestinationRegion)
                oCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                oCmd.Parameters(27).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                oCmd.Parameters.Add("@pWaktuSampaiRestoranCirebon", SqlDbType.VarChar)
                oCmd.Parameters(28).Value = IIf(UpdateRow.WaktuSampaiRestoranCirebon Is Nothing, DBNull.Value, UpdateRow.WaktuSampaiRestoranCirebon)
                oCmd.Parameters.Add("@pNextDay", SqlDbType.VarChar)
                oCmd.Parameters(29).Value = IIf(UpdateRow.NextDay Is Nothing, DBNull.Value, UpdateRow.NextDay)
                oCmd.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                oCmd.Parameters(30).Value = IIf(UpdateRow.TipeBangku Is Nothing, DBNull.Value, UpdateRow.TipeBangku)
                Dr = oCmd.ExecuteReader(CommandBehaviour)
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
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(30).Value = IIf(UpdateRow.TipeBangku Is Nothing, DBNull.Value, UpdateRow.TipeBangku)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' No result set comes back, so AssignResult clears Rows and returns False; Rows is
            ' empty after every successful UpdateNoSelect.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' Reported as SUCCESS whenever the batch executes, including when the UPDATE matched
            ' no row.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            oCmd.Connection.Close()
            oCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function
#End Region

#Region "Update Filter"
    ''' <summary>
    ''' Three placeholders in two statements: {0} is the condition and appears in both the SELECT
    ''' and the UPDATE, and {1} is the raw SET list of the UPDATE.
    ''' </summary>
    Private FViewTripUF As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO], [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan], [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin], [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi], [WaktuSampaiRestoranCirebon], [NextDay], [TipeBangku] FROM [ViewTrip] WHERE {0}; UPDATE [ViewTrip] SET {1} WHERE {0};"
    ''' <summary>
    ''' Updates the rows matching a caller-written condition with a caller-written SET clause, both
    ''' inserted verbatim, and returns the matched rows. SetValues must be a complete
    ''' comma-separated list of assignments using bracketed column names.
    ''' </summary>
    Public Function UpdateFilter(Filter As String, SetValues As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim oCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader
        Dr = Nothing
        If SqlTransObj Is Nothing Then
            oCmd = New SqlClient.SqlCommand()
            With oCmd
                .Connection = New SqlClient.SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                ' For example, Filter "[KodeRute] = 'R1'" and SetValues "[Status] = 'DONE',
                ' [Catatan] = 'ok'" yield "SELECT ... WHERE [KodeRute] = 'R1'; UPDATE [ViewTrip]
                ' SET [Status] = 'DONE', [Catatan] = 'ok' WHERE [KodeRute] = 'R1';".
                .CommandText = String.Format(FViewTripUF, Filter, SetValues)
            End With

            oCmd.Connection.Open()

        Else
            With SqlTransObj.SqlCmd
                .CommandType = Data.CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = String.Format(FViewTripUF, Filter, SetValues)
            End With

        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = oCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' The SELECT runs before the UPDATE in the batch, so Rows holds the matched rows with
            ' their values from before the change.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' SUCCESS with IsHasResult False means the condition matched nothing, so the UPDATE
            ' changed no rows.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            oCmd.Connection.Close()
            oCmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function
#End Region

#Region "InsertBulk"
    ''' <summary>
    ''' Copies every ViewTripRow queued in InsertRow to the server in one SqlBulkCopy operation. It
    ''' does not read Rows back or change Rows. Unlike the other execute methods, any connection
    ''' failure here is caught and reported as FAILED, because opening happens inside the Try.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult
        Try
            Dim Temp As New DataTable("ViewTrip")
            ' Columns added with only a name are of type String, so every value is held as text in
            ' Temp, and SqlBulkCopy converts it to the destination column's type while writing.
            ' The order of these Adds is the order used both for RowArray below and for the copy
            ' itself.
            Temp.Columns.Add("KodePerjalanan")
            Temp.Columns.Add("KodeRute")
            Temp.Columns.Add("KodeBus")
            Temp.Columns.Add("KodeDriver")
            Temp.Columns.Add("KodeDriver2")
            Temp.Columns.Add("KodeKenek")
            Temp.Columns.Add("WaktuKeberangkatan")
            Temp.Columns.Add("WaktuSampai")
            Temp.Columns.Add("Catatan")
            Temp.Columns.Add("CB")
            Temp.Columns.Add("CO")
            Temp.Columns.Add("MB")
            Temp.Columns.Add("MO")
            Temp.Columns.Add("NamaSupir")
            Temp.Columns.Add("NamaKenek")
            Temp.Columns.Add("ServiceRoute")
            Temp.Columns.Add("Harga")
            Temp.Columns.Add("Diskon")
            Temp.Columns.Add("NoPlatKendaraan")
            Temp.Columns.Add("Status")
            Temp.Columns.Add("KodeRestoran")
            Temp.Columns.Add("WaktuTibaRestoran")
            Temp.Columns.Add("KodeJadwalRute")
            Temp.Columns.Add("Origin")
            Temp.Columns.Add("OriginRegion")
            Temp.Columns.Add("Destination")
            Temp.Columns.Add("DestinationRegion")
            Temp.Columns.Add("KodeDestinasi")
            Temp.Columns.Add("WaktuSampaiRestoranCirebon")
            Temp.Columns.Add("NextDay")
            Temp.Columns.Add("TipeBangku")

            ' Rows.Add with an array fills columns by position, so each row's RowArray must list
            ' its 31 values in exactly the order of the columns added above.
            For Each row As ViewTripRow In InsertRow
                Temp.Rows.Add(row.RowArray)
            Next

            If SqlTransObj Is Nothing Then
                ' The Using block closes and disposes the connection even if WriteToServer throws;
                ' the exception then continues to the outer catch.
                Using SqlCon As New SqlClient.SqlConnection(ConnectionString)
                    SqlCon.Open()
                    ' No ColumnMappings are set, so SqlBulkCopy matches Temp's columns to the
                    ' table's columns by ordinal. The table's physical column order has to match
                    ' the order above, or values land in the wrong columns or fail conversion.
                    Using s As New SqlClient.SqlBulkCopy(SqlCon)
                        s.DestinationTableName = "ViewTrip"
                        s.WriteToServer(Temp)
                    End Using

                    ' Temp is disposed only on success; on failure the exception skips this line.
                    Temp.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' In transaction mode the copy runs on the transaction's own connection and
                ' enlists in its transaction, so the inserted rows become permanent only when that
                ' transaction commits.
                Using s As New SqlClient.SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    s.DestinationTableName = "ViewTrip"
                    s.WriteToServer(Temp)
                End Using

                Temp.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
            End If
            ' Cleared only after WriteToServer returned, so a failed copy leaves every queued row
            ' in InsertRow. An empty InsertRow produces an empty Temp, which is written without
            ' error and reported as SUCCESS.
            InsertRow.Clear()
        Catch ex As Exception
            ' The message is captured and the failure is reported through the result; the
            ' exception is not rethrown.
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = Result
        Return Result
    End Function
#End Region

#Region "IsKeyAvailable"
    ''' <summary>
    ''' Answers whether GetDataByKey found any row, by returning its IsHasResult. As a side effect
    ''' it replaces Rows and LastExecutionResult just as a direct GetDataByKey call would.
    ''' </summary>
    Public Function IsKeyAvailable() As Boolean
        Try
            Dim Res As ExecutionResult

            Res = GetDataByKey()
            ' When GetDataByKey fails inside its Try, IsHasResult is never assigned there, so the
            ' value tested is whatever a new ExecutionResult starts with.
            If Res.IsHasResult = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Throw with no argument rethrows the same exception with its stack intact. Exceptions
            ' reach here only when they escape GetDataByKey itself, for example from its
            ' Connection.Open, which sits outside its Try.
            Throw
        End Try
    End Function
#End Region

#Region "Assign"
    ''' <summary>
    ''' Maps every remaining row of the current result set into a new ViewTripRow and adds it to
    ''' Rows, returning True if at least one row was added. The caller owns the reader: it is
    ''' neither closed nor advanced to later result sets here.
    ''' </summary>
    Public Function AssignResult(Dr As SqlClient.SqlDataReader) As Boolean
        Dim stat As Boolean

        ' Clearing first makes Rows reflect only this reader. If a later row throws during
        ' mapping, Rows keeps the rows already added before the failing one.
        Rows.Clear()
        While Dr.Read()
            Dim Row As New ViewTripRow
            ' Reads are by ordinal 0 to 30, matching the column order of the SELECT strings in
            ' this class. Columns 0 to 5 and ordinals 23 and 25 have no DBNull check, so a NULL in
            ' any of those eight throws InvalidCastException and ends the loop.
            Row.KodePerjalanan = CType(Dr(0), String)
            Row.KodeRute = CType(Dr(1), String)
            Row.KodeBus = CType(Dr(2), String)
            Row.KodeDriver = CType(Dr(3), String)
            Row.KodeDriver2 = CType(Dr(4), String)
            Row.KodeKenek = CType(Dr(5), String)
            ' IIf evaluates Dr(6) even when the column is NULL, which does not throw because the
            ' reader returns DBNull.Value. The IsDBNull test then selects Nothing, giving an empty
            ' Date?.
            Row.WaktuKeberangkatan = CType(IIf(Dr.IsDBNull(6), Nothing, Dr(6)), Date?)
            Row.WaktuSampai = CType(IIf(Dr.IsDBNull(7), Nothing, Dr(7)), Date?)
            Row.Catatan = CType(IIf(Dr.IsDBNull(8), Nothing, Dr(8)), String)
            Row.CB = CType(IIf(Dr.IsDBNull(9), Nothing, Dr(9)), String)
            Row.CO = CType(IIf(Dr.IsDBNull(10), Nothing, Dr(10)), Date?)
            Row.MB = CType(IIf(Dr.IsDBNull(11), Nothing, Dr(11)), String)
            Row.MO = CType(IIf(Dr.IsDBNull(12), Nothing, Dr(12)), Date?)
            Row.NamaSupir = CType(IIf(Dr.IsDBNull(13), Nothing, Dr(13)), String)
            Row.NamaKenek = CType(IIf(Dr.IsDBNull(14), Nothing, Dr(14)), String)
            Row.ServiceRoute = CType(IIf(Dr.IsDBNull(15), Nothing, Dr(15)), String)
            ' An explicit If is used for Harga because its value goes through CDbl, and CDbl on
            ' DBNull would throw; the same pattern follows for Diskon.
            If Dr.IsDBNull(16) Then
                Row.Harga = Nothing
            Else
                Row.Harga = CDbl(Dr(16))
            End If
            If Dr.IsDBNull(17) Then
                Row.Diskon = Nothing
            Else
                Row.Diskon = CDbl(Dr(17))
            End If
            Row.NoPlatKendaraan = CType(IIf(Dr.IsDBNull(18), Nothing, Dr(18)), String)
            Row.Status = CType(IIf(Dr.IsDBNull(19), Nothing, Dr(19)), String)
            Row.KodeRestoran = CType(IIf(Dr.IsDBNull(20), Nothing, Dr(20)), String)
            Row.WaktuTibaRestoran = CType(IIf(Dr.IsDBNull(21), Nothing, Dr(21)), Date?)
            Row.KodeJadwalRute = CType(IIf(Dr.IsDBNull(22), Nothing, Dr(22)), String)
            Row.Origin = CType(Dr(23), String)
            Row.OriginRegion = CType(IIf(Dr.IsDBNull(24), Nothing, Dr(24)), String)
            Row.Destination = CType(Dr(25), String)
            Row.DestinationRegion = CType(IIf(Dr.IsDBNull(26), Nothing, Dr(26)), String)
            Row.KodeDestinasi = CType(IIf(Dr.IsDBNull(27), Nothing, Dr(27)), String)
            ' WaktuSampaiRestoranCirebon is read as a String, not a Date, consistent with how the
            ' class writes and tables it.
            Row.WaktuSampaiRestoranCirebon = CType(IIf(Dr.IsDBNull(28), Nothing, Dr(28)), String)
            Row.NextDay = CType(IIf(Dr.IsDBNull(29), Nothing, Dr(29)), String)
            Row.TipeBangku = CType(IIf(Dr.IsDBNull(30), Nothing, Dr(30)), String)
            ' The row is added only after all 31 fields are assigned, so a mapping failure partway
            ' through leaves that row out of Rows entirely.
            Rows.Add(Row)
        End While

        ' The return value is derived from Rows.Count after the loop: 0 rows gives False and any
        ' positive count gives True. Read methods store it in IsHasResult.
        If Rows.Count > 0 Then
            stat = True
        Else
            stat = False
        End If

        Return stat
    End Function
#End Region
End Class
