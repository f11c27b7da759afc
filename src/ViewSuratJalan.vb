Imports System
Imports System.Data
Imports System.Data.SqlClient


''' <summary>
''' Wraps the ViewSuratJalan object in SQL Server behind select, insert, update, delete, truncate
''' and bulk-copy calls. Each call returns an ExecutionResult and also stores it in
''' LastExecutionResult. The class works in one of two modes, chosen by the constructor. With a
''' connection string, each call opens and closes its own connection. With a SqlTrans, every call
''' reuses that object's shared SqlCmd and leaves the connection open.
''' </summary>
Public Class ViewSuratJalan
    ''' <summary>
    ''' Read only when SqlTransObj is Nothing. Each such call builds a new SqlConnection from it;
    ''' GetData, GetDataByKey, GetDataFilter and the others open it just before running, while
    ''' BulkInsert opens it inside a Using block.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the own-connection path. With CloseConnection, closing the
    ''' reader also closes its connection, so the later Cmd.Connection.Close() finds it already
    ''' closed. The transaction path ignores this field and calls ExecuteReader with no argument,
    ''' which leaves the shared connection open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of every data method with the same object that method returns.
    ''' Callers can inspect the outcome afterwards without keeping the return value. A failure while
    ''' opening the connection or preparing the shared command is raised before this assignment, so
    ''' the field then keeps the previous call's result.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult

    ''' <summary>
    ''' Holds the rows read by the most recent call that went through AssignResult. AssignResult
    ''' clears it first, so results never pile up across calls. BeginUpdate also clears it but never
    ''' refills it.
    ''' </summary>
    Public Rows As List(Of ViewSuratJalanRow) = New List(Of ViewSuratJalanRow)
    ''' <summary>
    ''' Shortcut to the first row for single-row lookups. It reads Rows(0) directly, so on an empty
    ''' list the List indexer throws ArgumentOutOfRangeException. Check RowCount or the result
    ''' first.
    ''' </summary>
    Public ReadOnly Property Row() As ViewSuratJalanRow
        Get
            Return Rows(0)
        End Get
    End Property

    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property


    ''' <summary>
    ''' Filled by BeginUpdate and read field by field by Update to build its parameters. It is one
    ''' shared instance. BeginUpdate copies into it instead of replacing it, so callers that hold a
    ''' reference see the new values.
    ''' </summary>
    Public UpdateRow As New ViewSuratJalanRow
    ''' <summary>
    ''' Rows queued here are written together by BulkInsert. BulkInsert clears the list only after a
    ''' successful write. If the write fails, the rows stay queued, and the next call sends them
    ''' again along with anything added since.
    ''' </summary>
    Public InsertRow As List(Of ViewSuratJalanRow) = New List(Of ViewSuratJalanRow)

    ''' <summary>
    ''' Pairs each raw column name with the display name used by ViewSuratJalanDataTable.
    ''' PrepareNewColName rebuilds it each time that property is read.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' When set by the second constructor, every query runs on SqlTransObj.SqlCmd, and BulkInsert
    ''' uses SqlTransObj.SqlCon and SqlTransObj.SqlTrn. That connection is not opened, closed or
    ''' disposed here; the SqlTrans object keeps ownership of it.
    ''' </summary>
    Private SqlTransObj As SqlTrans

    ''' <summary>
    ''' Builds a new DataTable on every read, so edits made to a returned table never reach Rows.
    ''' Columns are typed String, Date or Integer to match the ViewSuratJalanRow fields copied into
    ''' them. The raw names are then swapped for spaced display names.
    ''' </summary>
    Public ReadOnly Property ViewSuratJalanDataTable() As DataTable
        Get
            Dim Tb As New DataTable("ViewSuratJalan")
            Tb.Columns.Add("NoSuratJalan", GetType(String))
            Tb.Columns.Add("TglSuratJalan", GetType(Date))
            Tb.Columns.Add("DestinationPoint", GetType(String))
            Tb.Columns.Add("KodePerjalanan", GetType(String))
            Tb.Columns.Add("WaktuKeberangkatan", GetType(Date))
            Tb.Columns.Add("TipeBus", GetType(String))
            Tb.Columns.Add("NoPlatKendaraan", GetType(String))
            Tb.Columns.Add("CatatanJadwal", GetType(String))
            Tb.Columns.Add("KodeAgenPembuat", GetType(String))
            Tb.Columns.Add("AgenPembuat", GetType(String))
            Tb.Columns.Add("KodeAgenPenerima", GetType(String))
            Tb.Columns.Add("AgenPenerima", GetType(String))
            Tb.Columns.Add("CatatanSuratJalan", GetType(String))
            Tb.Columns.Add("StatusKonfirmasi", GetType(String))
            Tb.Columns.Add("JumlahSTT", GetType(Integer))
            Tb.Columns.Add("NoKonfirmasiKenek", GetType(String))
            Tb.Columns.Add("NoKonfirmasiSuratJalan", GetType(String))
            ' The values in Tb.Rows.Add are positional. Their order must match the seventeen
            ' Columns.Add calls above, or values land in the wrong column or fail the column's
            ' type conversion.
            For Each Row As ViewSuratJalanRow In Rows
                Tb.Rows.Add(Row.NoSuratJalan, Row.TglSuratJalan, Row.DestinationPoint, Row.KodePerjalanan, Row.WaktuKeberangkatan, Row.TipeBus, Row.NoPlatKendaraan, Row.CatatanJadwal, Row.KodeAgenPembuat, Row.AgenPembuat, Row.KodeAgenPenerima, Row.AgenPenerima, Row.CatatanSuratJalan, Row.StatusKonfirmasi, Row.JumlahSTT, Row.NoKonfirmasiKenek, Row.NoKonfirmasiSuratJalan)
            Next
            ' The list must be rebuilt before ReplaceColumnName uses it. For example, the column
            ' added as "KodeAgenPembuat" comes back named "Kode Agen Pembuat" in the returned
            ' table.
            PrepareNewColName()
            Return ReplaceColumnName(Tb, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Fills SubColNameList with one raw-name to display-name pair for each of the seventeen
    ''' columns. The display name is the raw name with spaces placed between its words.
    ''' </summary>
    Public Sub PrepareNewColName()
        ' Clearing first keeps repeated reads of ViewSuratJalanDataTable from adding the same
        ' seventeen pairs again and again.
        Me.SubColNameList.Clear()
        Me.SubColNameList.Add(New SubsColName("NoSuratJalan", "No Surat Jalan"))
        Me.SubColNameList.Add(New SubsColName("TglSuratJalan", "Tgl Surat Jalan"))
        Me.SubColNameList.Add(New SubsColName("DestinationPoint", "Destination Point"))
        Me.SubColNameList.Add(New SubsColName("KodePerjalanan", "Kode Perjalanan"))
        Me.SubColNameList.Add(New SubsColName("WaktuKeberangkatan", "Waktu Keberangkatan"))
        Me.SubColNameList.Add(New SubsColName("TipeBus", "Tipe Bus"))
        Me.SubColNameList.Add(New SubsColName("NoPlatKendaraan", "No Plat Kendaraan"))
        Me.SubColNameList.Add(New SubsColName("CatatanJadwal", "Catatan Jadwal"))
        Me.SubColNameList.Add(New SubsColName("KodeAgenPembuat", "Kode Agen Pembuat"))
        Me.SubColNameList.Add(New SubsColName("AgenPembuat", "Agen Pembuat"))
        Me.SubColNameList.Add(New SubsColName("KodeAgenPenerima", "Kode Agen Penerima"))
        Me.SubColNameList.Add(New SubsColName("AgenPenerima", "Agen Penerima"))
        Me.SubColNameList.Add(New SubsColName("CatatanSuratJalan", "Catatan Surat Jalan"))
        Me.SubColNameList.Add(New SubsColName("StatusKonfirmasi", "Status Konfirmasi"))
        ' Here each capital letter of the trailing abbreviation is split apart, so "JumlahSTT"
        ' becomes "Jumlah S T T", not "Jumlah STT".
        Me.SubColNameList.Add(New SubsColName("JumlahSTT", "Jumlah S T T"))
        Me.SubColNameList.Add(New SubsColName("NoKonfirmasiKenek", "No Konfirmasi Kenek"))
        Me.SubColNameList.Add(New SubsColName("NoKonfirmasiSuratJalan", "No Konfirmasi Surat Jalan"))

    End Sub

    ''' <summary>
    ''' Own-connection mode. SqlTransObj stays Nothing, so every method takes the branch that
    ''' creates, opens and then closes a fresh SqlConnection.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode. ConnectionString stays empty, so every call must go through SqlTransObj,
    ''' and its SqlCmd is shared by all calls made on this instance.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Unfiltered select of all seventeen columns. The column order here is the order AssignResult
    ''' reads by index, 0 through 16.
    ''' </summary>
    Private FViewSuratJalanSA As String = "SELECT [NoSuratJalan], [TglSuratJalan], [DestinationPoint], " & _
            "[KodePerjalanan], [WaktuKeberangkatan], [TipeBus], [NoPlatKendaraan], " & _
            "[CatatanJadwal], [KodeAgenPembuat], [AgenPembuat], [KodeAgenPenerima], " & _
            "[AgenPenerima], [CatatanSuratJalan], [StatusKonfirmasi], " & _
            "[JumlahSTT], [NoKonfirmasiKenek], [NoKonfirmasiSuratJalan] FROM [ViewSuratJalan];"

    ''' <summary>
    ''' Reads every row of the view into Rows through AssignResult. The status is SUCCESS when at
    ''' least one row came back, EMPTY when none did, and FAILED when an exception was caught, with
    ''' its message stored in MessageException.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        ' The own-connection path builds and opens its own command here. The transaction path only
        ' retargets the shared SqlCmd; the transaction's connection is expected to be open
        ' already.
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            ' CommandTimeout is used here but not declared in this class, so both paths take
            ' whatever value it holds at the moment of the call.
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FViewSuratJalanSA
            ' The connection is opened before the Try. A failure to connect therefore reaches the
            ' caller as an exception, not as a FAILED result.
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewSuratJalanSA
        End If

        Try

            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared SqlCmd may still carry parameters from an earlier Insert or Update.
                ' Clearing them prevents stale values from being sent with this parameterless
                ' statement.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult drains the reader into Rows and returns True when at least one row was
            ' read. That same value becomes IsHasResult.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' Rows, not IsHasResult, decides the status. AssignResult sets both from the same
            ' rows, so for this query they agree.
            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' Dr is set back to Nothing right after a normal close. This check therefore only
            ' closes a reader left open by an error thrown partway through reading.
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' Only a connection this method created is closed and disposed. The transaction's
        ' connection must stay open for the calls that follow.
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        ' Stored just before returning, so LastExecutionResult always refers to the object this
        ' call returns.
        Me.LastExecutionResult = Result
        Return Result
    End Function

    Private FViewSuratJalanSK As String = "SELECT [NoSuratJalan], [TglSuratJalan], [DestinationPoint], " & _
            "[KodePerjalanan], [WaktuKeberangkatan], [TipeBus], [NoPlatKendaraan], " & _
            "[CatatanJadwal], [KodeAgenPembuat], [AgenPembuat], [KodeAgenPenerima], " & _
            "[AgenPenerima], [CatatanSuratJalan], [StatusKonfirmasi], " & _
            "[JumlahSTT], [NoKonfirmasiKenek], [NoKonfirmasiSuratJalan] " & _
            "FROM [ViewSuratJalan] WHERE ;"

    ''' <summary>
    ''' Same flow as GetData but runs FViewSuratJalanSK as it stands, with no parameters and no
    ''' formatting. IsKeyAvailable and the own-connection branch of Update both call it, and each
    ''' call refills Rows.
    ''' </summary>
    Public Function GetDataByKey() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FViewSuratJalanSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewSuratJalanSK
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

        Me.LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' {0} receives the caller's Filter text exactly as written, for example "NoSuratJalan = 'A1'",
    ''' which produces "... FROM [ViewSuratJalan] WHERE NoSuratJalan = 'A1';".
    ''' </summary>
    Private FViewSuratJalanSAF As String = "SELECT [NoSuratJalan], [TglSuratJalan], [DestinationPoint], " & _
            "[KodePerjalanan], [WaktuKeberangkatan], [TipeBus], [NoPlatKendaraan], " & _
            "[CatatanJadwal], [KodeAgenPembuat], [AgenPembuat], [KodeAgenPenerima], " & _
            "[AgenPenerima], [CatatanSuratJalan], [StatusKonfirmasi], " & _
            "[JumlahSTT], [NoKonfirmasiKenek], [NoKonfirmasiSuratJalan] " & _
            "FROM [ViewSuratJalan] WHERE {0};"
    ''' <summary>
    ''' {1} is the row limit and {0} the filter. String.Format fills each placeholder by its index,
    ''' not by where it appears, so TOP comes from the second argument.
    ''' </summary>
    Private FViewSuratJalanSAFTOPN As String = "SELECT TOP {1} [NoSuratJalan], [TglSuratJalan], [DestinationPoint], " & _
            "[KodePerjalanan], [WaktuKeberangkatan], [TipeBus], [NoPlatKendaraan], " & _
            "[CatatanJadwal], [KodeAgenPembuat], [AgenPembuat], [KodeAgenPenerima], " & _
            "[AgenPenerima], [CatatanSuratJalan], [StatusKonfirmasi], " & _
            "[JumlahSTT], [NoKonfirmasiKenek], [NoKonfirmasiSuratJalan] " & _
            "FROM [ViewSuratJalan] WHERE {0};"

    ''' <summary>
    ''' Filter is the body of the WHERE clause, without the keyword. It goes into the SQL text
    ''' unchanged, so string values inside it must be quoted and escaped by the caller. An empty
    ''' Filter leaves "WHERE ;", which the server rejects, and the call returns FAILED.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            ' Only the format string is parsed for placeholders. Braces inside Filter itself are
            ' passed through literally.
            Cmd.CommandText = String.Format(FViewSuratJalanSAF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewSuratJalanSAF, Filter)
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

        Me.LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Like GetDataFilter but limited to NumberOfRows rows. For example, Filter "JumlahSTT &gt; 0"
    ''' with NumberOfRows 5 becomes "SELECT TOP 5 ... WHERE JumlahSTT &gt; 0;". A value of 0 returns
    ''' no rows and gives EMPTY. A negative value is rejected by SQL Server, and the result is
    ''' FAILED.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, _
                              ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            ' Filter is passed first and NumberOfRows second, matching {0} and {1} in
            ' FViewSuratJalanSAFTOPN.
            Cmd.CommandText = String.Format(FViewSuratJalanSAFTOPN, Filter, NumberOfRows)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewSuratJalanSAFTOPN, Filter, NumberOfRows)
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

        Me.LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' The INSERT and the SELECT after it run in one batch. The INSERT returns no result set, so
    ''' the reader's first result set is the SELECT, and that is what AssignResult loads into Rows.
    ''' </summary>
    Private FViewSuratJalanI As String = "INSERT INTO [ViewSuratJalan] ([NoSuratJalan], " & _
            "[TglSuratJalan], [DestinationPoint], [KodePerjalanan], [WaktuKeberangkatan], " & _
            "[TipeBus], [NoPlatKendaraan], [CatatanJadwal], [KodeAgenPembuat], [AgenPembuat], " & _
            "[KodeAgenPenerima], [AgenPenerima], [CatatanSuratJalan], [StatusKonfirmasi], " & _
            "[JumlahSTT], [NoKonfirmasiKenek], [NoKonfirmasiSuratJalan]) " & _
            "VALUES (@pNoSuratJalan, @pTglSuratJalan, @pDestinationPoint, @pKodePerjalanan, " & _
            "@pWaktuKeberangkatan, @pTipeBus, @pNoPlatKendaraan, @pCatatanJadwal, " & _
            "@pKodeAgenPembuat, @pAgenPembuat, @pKodeAgenPenerima, @pAgenPenerima, " & _
            "@pCatatanSuratJalan, @pStatusKonfirmasi, @pJumlahSTT, @pNoKonfirmasiKenek, " & _
            "@pNoKonfirmasiSuratJalan); " & _
            "SELECT [NoSuratJalan], [TglSuratJalan], [DestinationPoint], [KodePerjalanan], " & _
            "[WaktuKeberangkatan], [TipeBus], [NoPlatKendaraan], [CatatanJadwal], " & _
            "[KodeAgenPembuat], [AgenPembuat], [KodeAgenPenerima], [AgenPenerima], " & _
            "[CatatanSuratJalan], [StatusKonfirmasi], [JumlahSTT], [NoKonfirmasiKenek], " & _
            "[NoKonfirmasiSuratJalan] FROM [ViewSuratJalan] WHERE ;"

    Public Function Insert(ByVal pNoSuratJalan As Object, ByVal pTglSuratJalan As Object, _
                                ByVal pDestinationPoint As Object, _
                                ByVal pKodePerjalanan As Object, _
                                ByVal pWaktuKeberangkatan As Object, _
                                ByVal pTipeBus As Object, _
                                ByVal pNoPlatKendaraan As Object, _
                                ByVal pCatatanJadwal As Object, _
                                ByVal pKodeAgenPembuat As Object, _
                                ByVal pAgenPembuat As Object, _
                                ByVal pKodeAgenPenerima As Object, _
                                ByVal pAgenPenerima As Object, _
                                ByVal pCatatanSuratJalan As Object, _
                                ByVal pStatusKonfirmasi As Object, _
                                ByVal pJumlahSTT As Object, _
                                ByVal pNoKonfirmasiKenek As Object, _
                                ByVal pNoKonfirmasiSuratJalan As Object) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FViewSuratJalanI
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewSuratJalanI
        End If

        Try

            ' Each parameter is set through its position in the collection. The Add calls must
            ' therefore stay in this exact order, so that index 14 remains @pJumlahSTT and so on.
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                ' Maps Nothing to DBNull.Value so that the column is written as NULL. For example,
                ' pCatatanJadwal = Nothing sends NULL, while an empty string is sent as an empty
                ' string.
                Cmd.Parameters(0).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
                Cmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
                Cmd.Parameters(1).Value = IIf(pTglSuratJalan Is Nothing, DBNull.Value, pTglSuratJalan)
                Cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                Cmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                Cmd.Parameters(4).Value = IIf(pWaktuKeberangkatan Is Nothing, DBNull.Value, pWaktuKeberangkatan)
                Cmd.Parameters.Add("@pTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = IIf(pTipeBus Is Nothing, DBNull.Value, pTipeBus)
                Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
                Cmd.Parameters.Add("@pCatatanJadwal", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(pCatatanJadwal Is Nothing, DBNull.Value, pCatatanJadwal)
                Cmd.Parameters.Add("@pKodeAgenPembuat", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(pKodeAgenPembuat Is Nothing, DBNull.Value, pKodeAgenPembuat)
                Cmd.Parameters.Add("@pAgenPembuat", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(pAgenPembuat Is Nothing, DBNull.Value, pAgenPembuat)
                Cmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
                Cmd.Parameters.Add("@pAgenPenerima", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(pAgenPenerima Is Nothing, DBNull.Value, pAgenPenerima)
                Cmd.Parameters.Add("@pCatatanSuratJalan", SqlDbType.VarChar)
                Cmd.Parameters(12).Value = IIf(pCatatanSuratJalan Is Nothing, DBNull.Value, pCatatanSuratJalan)
                Cmd.Parameters.Add("@pStatusKonfirmasi", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = IIf(pStatusKonfirmasi Is Nothing, DBNull.Value, pStatusKonfirmasi)
                ' The only integer parameter. Every other column is VarChar or DateTime.
                Cmd.Parameters.Add("@pJumlahSTT", SqlDbType.Int)
                Cmd.Parameters(14).Value = IIf(pJumlahSTT Is Nothing, DBNull.Value, pJumlahSTT)
                Cmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                Cmd.Parameters(15).Value = IIf(pNoKonfirmasiKenek Is Nothing, DBNull.Value, pNoKonfirmasiKenek)
                Cmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                Cmd.Parameters(16).Value = IIf(pNoKonfirmasiSuratJalan Is Nothing, DBNull.Value, pNoKonfirmasiSuratJalan)
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTglSuratJalan Is Nothing, DBNull.Value, pTglSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pWaktuKeberangkatan Is Nothing, DBNull.Value, pWaktuKeberangkatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pTipeBus Is Nothing, DBNull.Value, pTipeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatanJadwal", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pCatatanJadwal Is Nothing, DBNull.Value, pCatatanJadwal)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPembuat", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pKodeAgenPembuat Is Nothing, DBNull.Value, pKodeAgenPembuat)
                SqlTransObj.SqlCmd.Parameters.Add("@pAgenPembuat", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pAgenPembuat Is Nothing, DBNull.Value, pAgenPembuat)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pAgenPenerima Is Nothing, DBNull.Value, pAgenPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatanSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pCatatanSuratJalan Is Nothing, DBNull.Value, pCatatanSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatusKonfirmasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pStatusKonfirmasi Is Nothing, DBNull.Value, pStatusKonfirmasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pJumlahSTT", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pJumlahSTT Is Nothing, DBNull.Value, pJumlahSTT)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pNoKonfirmasiKenek Is Nothing, DBNull.Value, pNoKonfirmasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pNoKonfirmasiSuratJalan Is Nothing, DBNull.Value, pNoKonfirmasiSuratJalan)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' The status is SUCCESS whenever no exception occurred, even if the trailing SELECT
            ' returned nothing. Use IsHasResult or Rows to see what was read back.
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

        Me.LastExecutionResult = Result
        Return Result
    End Function


    ''' <summary>
    ''' The SELECT comes before the DELETE in the batch, so the rows read back are the ones that
    ''' matched before deletion.
    ''' </summary>
    Private FViewSuratJalanD As String = "SELECT [NoSuratJalan], [TglSuratJalan], [DestinationPoint], " & _
            "[KodePerjalanan], [WaktuKeberangkatan], [TipeBus], [NoPlatKendaraan], " & _
            "[CatatanJadwal], [KodeAgenPembuat], [AgenPembuat], [KodeAgenPenerima], " & _
            "[AgenPenerima], [CatatanSuratJalan], [StatusKonfirmasi], " & _
            "[JumlahSTT], [NoKonfirmasiKenek], [NoKonfirmasiSuratJalan] " & _
            "FROM [ViewSuratJalan] WHERE ; " & _
            "DELETE FROM [ViewSuratJalan] WHERE ;"

    ''' <summary>
    ''' Runs FViewSuratJalanD as it stands, with no parameters. Like every delete and update method
    ''' here, it reports SUCCESS whenever no exception occurs, whatever number of rows was affected.
    ''' </summary>
    Public Function DeleteByKey() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FViewSuratJalanD
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewSuratJalanD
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

        Me.LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' {0} appears twice, so the same Filter text decides both which rows are returned and which
    ''' rows are deleted.
    ''' </summary>
    Private FViewSuratJalanDF As String = "SELECT [NoSuratJalan], [TglSuratJalan], [DestinationPoint], " & _
            "[KodePerjalanan], [WaktuKeberangkatan], [TipeBus], [NoPlatKendaraan], " & _
            "[CatatanJadwal], [KodeAgenPembuat], [AgenPembuat], [KodeAgenPenerima], " & _
            "[AgenPenerima], [CatatanSuratJalan], [StatusKonfirmasi], " & _
            "[JumlahSTT], [NoKonfirmasiKenek], [NoKonfirmasiSuratJalan] " & _
            "FROM [ViewSuratJalan] WHERE {0}; " & _
            "DELETE FROM [ViewSuratJalan] WHERE {0};"

    ''' <summary>
    ''' Deletes the rows matching Filter, the body of a WHERE clause inserted as it stands. Rows
    ''' then holds copies of the matched records as they were read before the DELETE in the same
    ''' batch.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = String.Format(FViewSuratJalanDF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewSuratJalanDF, Filter)
        End If

        Try

            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' IsHasResult is True when the SELECT found at least one row, which tells the caller
            ' whether the filter matched anything to delete.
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

        Me.LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Removes every row of the object at once, with no filter.
    ''' </summary>
    Private FViewSuratJalanT As String = "TRUNCATE TABLE [ViewSuratJalan];"

    ''' <summary>
    ''' Same execution flow as the other methods. TRUNCATE needs no parameters, so on the
    ''' transaction path the shared parameters are simply cleared.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FViewSuratJalanT
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewSuratJalanT
        End If

        Try

            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' TRUNCATE returns no rows, so AssignResult leaves Rows empty and IsHasResult is False
            ' even when the call succeeds.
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

        Me.LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' The UPDATE sets all seventeen columns from parameters, then a SELECT in the same batch reads
    ''' the rows back. Because the UPDATE returns no result set, Rows ends up holding the values
    ''' after the update.
    ''' </summary>
    Private FViewSuratJalanU As String = "UPDATE [ViewSuratJalan] SET [NoSuratJalan] = @pNoSuratJalan, " & _
            "[TglSuratJalan] = @pTglSuratJalan, [DestinationPoint] = @pDestinationPoint, " & _
            "[KodePerjalanan] = @pKodePerjalanan, [WaktuKeberangkatan] = @pWaktuKeberangkatan, " & _
            "[TipeBus] = @pTipeBus, [NoPlatKendaraan] = @pNoPlatKendaraan, " & _
            "[CatatanJadwal] = @pCatatanJadwal, [KodeAgenPembuat] = @pKodeAgenPembuat, " & _
            "[AgenPembuat] = @pAgenPembuat, [KodeAgenPenerima] = @pKodeAgenPenerima, " & _
            "[AgenPenerima] = @pAgenPenerima, [CatatanSuratJalan] = @pCatatanSuratJalan, " & _
            "[StatusKonfirmasi] = @pStatusKonfirmasi, [JumlahSTT] = @pJumlahSTT, " & _
            "[NoKonfirmasiKenek] = @pNoKonfirmasiKenek, " & _
            "[NoKonfirmasiSuratJalan] = @pNoKonfirmasiSuratJalan " & _
            "WHERE ; SELECT [NoSuratJalan], [TglSuratJalan], [DestinationPoint], " & _
            "[KodePerjalanan], [WaktuKeberangkatan], [TipeBus], [NoPlatKendaraan], " & _
            "[CatatanJadwal], [KodeAgenPembuat], [AgenPembuat], [KodeAgenPenerima], " & _
            "[AgenPenerima], [CatatanSuratJalan], [StatusKonfirmasi], " & _
            "[JumlahSTT], [NoKonfirmasiKenek], [NoKonfirmasiSuratJalan] FROM [ViewSuratJalan] " & _
            "WHERE ;"

    ''' <summary>
    ''' The SELECT comes before the UPDATE, so rows read back show the values from before the
    ''' change. {1} is the raw SET list and {0} the filter, used by both statements.
    ''' </summary>
    Private FViewSuratJalanUF As String = "SELECT [NoSuratJalan], [TglSuratJalan], [DestinationPoint], " & _
            "[KodePerjalanan], [WaktuKeberangkatan], [TipeBus], [NoPlatKendaraan], " & _
            "[CatatanJadwal], [KodeAgenPembuat], [AgenPembuat], [KodeAgenPenerima], " & _
            "[AgenPenerima], [CatatanSuratJalan], [StatusKonfirmasi], " & _
            "[JumlahSTT], [NoKonfirmasiKenek], [NoKonfirmasiSuratJalan] " & _
            "FROM [ViewSuratJalan] WHERE {0}; " & _
            "UPDATE [ViewSuratJalan] SET {1} WHERE {0};"


    ''' <summary>
    ''' Loads the row returned by FViewSuratJalanSK into UpdateRow so that a caller can change
    ''' fields and then call Update. It does not go through AssignResult: Rows is cleared and left
    ''' empty, and IsHasResult is never set.
    ''' </summary>
    Public Function BeginUpdate() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FViewSuratJalanSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewSuratJalanSK
        End If

        Try

            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is emptied here and never refilled in this method, so after BeginUpdate the Row
            ' and RowCount properties show no data.
            Rows.Clear()
            ' Every row overwrites the same UpdateRow. If the query returns more than one row,
            ' UpdateRow holds the last one. If it returns none, UpdateRow keeps whatever it held
            ' before.
            While Dr.Read
                UpdateRow.NoSuratJalan = Dr.Item(0)
                UpdateRow.TglSuratJalan = IIf(Dr.IsDBNull(1), Nothing, Dr.Item(1))
                ' Columns 0, 2, 5, 6, 7, 9, 11 and 12 are copied without an IsDBNull test, so the
                ' code relies on them holding values. Update sends these same fields without a
                ' DBNull mapping.
                UpdateRow.DestinationPoint = Dr.Item(2)
                UpdateRow.KodePerjalanan = IIf(Dr.IsDBNull(3), Nothing, Dr.Item(3))
                UpdateRow.WaktuKeberangkatan = IIf(Dr.IsDBNull(4), Nothing, Dr.Item(4))
                UpdateRow.TipeBus = Dr.Item(5)
                UpdateRow.NoPlatKendaraan = Dr.Item(6)
                UpdateRow.CatatanJadwal = Dr.Item(7)
                UpdateRow.KodeAgenPembuat = IIf(Dr.IsDBNull(8), Nothing, Dr.Item(8))
                UpdateRow.AgenPembuat = Dr.Item(9)
                UpdateRow.KodeAgenPenerima = IIf(Dr.IsDBNull(10), Nothing, Dr.Item(10))
                UpdateRow.AgenPenerima = Dr.Item(11)
                UpdateRow.CatatanSuratJalan = Dr.Item(12)
                UpdateRow.StatusKonfirmasi = IIf(Dr.IsDBNull(13), Nothing, Dr.Item(13))
                ' A NULL JumlahSTT is assigned Nothing, which becomes the default value of the
                ' property's declared type.
                If Dr.IsDBNull(14) Then
                    UpdateRow.JumlahSTT = Nothing
                Else
                    UpdateRow.JumlahSTT = Dr.Item(14)
                End If
                UpdateRow.NoKonfirmasiKenek = IIf(Dr.IsDBNull(15), Nothing, Dr.Item(15))
                UpdateRow.NoKonfirmasiSuratJalan = IIf(Dr.IsDBNull(16), Nothing, Dr.Item(16))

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

        Me.LastExecutionResult = Result
        Return Result
    End Function


    ''' <summary>
    ''' Writes UpdateRow back through FViewSuratJalanU. Fields that BeginUpdate mapped to Nothing go
    ''' back as DBNull. The eight fields read without an IsDBNull test, together with JumlahSTT, are
    ''' sent as they are.
    ''' </summary>
    Public Function Update() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FViewSuratJalanU
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewSuratJalanU
        End If

        Try

            If SqlTransObj Is Nothing Then
                ' Only the own-connection path makes this call. It refills Rows and overwrites
                ' LastExecutionResult before the update runs. UpdateRow is not touched, so the
                ' values sent come from BeginUpdate or from the caller's edits.
                Me.GetDataByKey()
                Cmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                ' No IIf wrapper here, unlike the nullable fields. If this field is Nothing, the
                ' parameter's Value is null rather than DBNull.Value.
                Cmd.Parameters(0).Value = UpdateRow.NoSuratJalan
                Cmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
                Cmd.Parameters(1).Value = IIf(UpdateRow.TglSuratJalan Is Nothing, DBNull.Value, UpdateRow.TglSuratJalan)
                Cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = UpdateRow.DestinationPoint
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(UpdateRow.KodePerjalanan Is Nothing, DBNull.Value, UpdateRow.KodePerjalanan)
                Cmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                Cmd.Parameters(4).Value = IIf(UpdateRow.WaktuKeberangkatan Is Nothing, DBNull.Value, UpdateRow.WaktuKeberangkatan)
                Cmd.Parameters.Add("@pTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = UpdateRow.TipeBus
                Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = UpdateRow.NoPlatKendaraan
                Cmd.Parameters.Add("@pCatatanJadwal", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = UpdateRow.CatatanJadwal
                Cmd.Parameters.Add("@pKodeAgenPembuat", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(UpdateRow.KodeAgenPembuat Is Nothing, DBNull.Value, UpdateRow.KodeAgenPembuat)
                Cmd.Parameters.Add("@pAgenPembuat", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = UpdateRow.AgenPembuat
                Cmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerima)
                Cmd.Parameters.Add("@pAgenPenerima", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = UpdateRow.AgenPenerima
                Cmd.Parameters.Add("@pCatatanSuratJalan", SqlDbType.VarChar)
                Cmd.Parameters(12).Value = UpdateRow.CatatanSuratJalan
                Cmd.Parameters.Add("@pStatusKonfirmasi", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = IIf(UpdateRow.StatusKonfirmasi Is Nothing, DBNull.Value, UpdateRow.StatusKonfirmasi)
                Cmd.Parameters.Add("@pJumlahSTT", SqlDbType.Int)
                Cmd.Parameters(14).Value = UpdateRow.JumlahSTT
                Cmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                Cmd.Parameters(15).Value = IIf(UpdateRow.NoKonfirmasiKenek Is Nothing, DBNull.Value, UpdateRow.NoKonfirmasiKenek)
                Cmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                Cmd.Parameters(16).Value = IIf(UpdateRow.NoKonfirmasiSuratJalan Is Nothing, DBNull.Value, UpdateRow.NoKonfirmasiSuratJalan)
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = UpdateRow.NoSuratJalan
                SqlTransObj.SqlCmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(UpdateRow.TglSuratJalan Is Nothing, DBNull.Value, UpdateRow.TglSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.DestinationPoint
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.KodePerjalanan Is Nothing, DBNull.Value, UpdateRow.KodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.WaktuKeberangkatan Is Nothing, DBNull.Value, UpdateRow.WaktuKeberangkatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = UpdateRow.TipeBus
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = UpdateRow.NoPlatKendaraan
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatanJadwal", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = UpdateRow.CatatanJadwal
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPembuat", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.KodeAgenPembuat Is Nothing, DBNull.Value, UpdateRow.KodeAgenPembuat)
                SqlTransObj.SqlCmd.Parameters.Add("@pAgenPembuat", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = UpdateRow.AgenPembuat
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = UpdateRow.AgenPenerima
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatanSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = UpdateRow.CatatanSuratJalan
                SqlTransObj.SqlCmd.Parameters.Add("@pStatusKonfirmasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.StatusKonfirmasi Is Nothing, DBNull.Value, UpdateRow.StatusKonfirmasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pJumlahSTT", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(14).Value = UpdateRow.JumlahSTT
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(UpdateRow.NoKonfirmasiKenek Is Nothing, DBNull.Value, UpdateRow.NoKonfirmasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.NoKonfirmasiSuratJalan Is Nothing, DBNull.Value, UpdateRow.NoKonfirmasiSuratJalan)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' The reader starts at the SELECT that follows the UPDATE, so Rows receives the rows
            ' as stored after the change.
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

        Me.LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Applies the raw SetValues list to the rows matching Filter. For example, Filter
    ''' "NoSuratJalan = 'A1'" and SetValues "StatusKonfirmasi = 'Y'" give "SELECT ... WHERE
    ''' NoSuratJalan = 'A1'; UPDATE [ViewSuratJalan] SET StatusKonfirmasi = 'Y' WHERE NoSuratJalan =
    ''' 'A1';".
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = String.Format(FViewSuratJalanUF, Filter, SetValues)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewSuratJalanUF, Filter, SetValues)
        End If

        Try

            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' The SELECT runs first in the batch, so Rows holds the matched rows as they were
            ' before SetValues was applied.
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

        Me.LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Sends every row queued in InsertRow in one SqlBulkCopy operation, inside the transaction
    ''' when one is set. No rows are read back, so Rows and IsHasResult are untouched. An exception
    ''' at any step gives FAILED and leaves the queue as it was.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult
        Try
            Dim Dt As New DataTable("ViewSuratJalan")
            ' These columns are declared without a type, so each is a String column. SqlBulkCopy
            ' converts the values to the server's column types as it writes them.
            Dt.Columns.Add("NoSuratJalan")
            Dt.Columns.Add("TglSuratJalan")
            Dt.Columns.Add("DestinationPoint")
            Dt.Columns.Add("KodePerjalanan")
            Dt.Columns.Add("WaktuKeberangkatan")
            Dt.Columns.Add("TipeBus")
            Dt.Columns.Add("NoPlatKendaraan")
            Dt.Columns.Add("CatatanJadwal")
            Dt.Columns.Add("KodeAgenPembuat")
            Dt.Columns.Add("AgenPembuat")
            Dt.Columns.Add("KodeAgenPenerima")
            Dt.Columns.Add("AgenPenerima")
            Dt.Columns.Add("CatatanSuratJalan")
            Dt.Columns.Add("StatusKonfirmasi")
            Dt.Columns.Add("JumlahSTT")
            Dt.Columns.Add("NoKonfirmasiKenek")
            Dt.Columns.Add("NoKonfirmasiSuratJalan")

            For Each Row As ViewSuratJalanRow In InsertRow
                ' No ColumnMappings are set, so SqlBulkCopy maps columns by position. RowArray
                ' must list its values in the same seventeen-column order as the Columns.Add calls
                ' above and the target object's columns.
                Dt.Rows.Add(Row.RowArray)
            Next

            If SqlTransObj Is Nothing Then
                ' The Using blocks dispose the bulk copy and close the connection even when
                ' WriteToServer throws.
                Using Cn As New SqlConnection(ConnectionString)
                    Cn.Open()
                    Using Bc As New SqlBulkCopy(Cn)
                        Bc.DestinationTableName = "ViewSuratJalan"
                        Bc.WriteToServer(Dt)
                    End Using
                    Dt.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Passing SqlTrn enlists the copy in the caller's transaction on the shared
                ' connection, so the insert commits or rolls back with the caller's other work.
                Using Bc As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    Bc.DestinationTableName = "ViewSuratJalan"
                    Bc.WriteToServer(Dt)
                End Using
                Dt.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only after WriteToServer succeeds. A failed copy jumps to the Catch first,
            ' so the queued rows are kept for a retry.
            InsertRow.Clear()

        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        Me.LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Returns GetDataByKey's IsHasResult, so it is True only when that query read at least one
    ''' row. GetDataByKey catches query errors itself and returns FAILED, so most failures reach
    ''' this method as a result, not as an exception. The call also replaces Rows and
    ''' LastExecutionResult.
    ''' </summary>
    Public Function IsKeyAvailable() As Boolean
        Try
            If (Me.GetDataByKey().IsHasResult) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' A bare Throw re-raises the original exception with its stack intact, such as a
            ' connection failure raised before GetDataByKey's Try.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shared by every read path except BeginUpdate. It clears Rows, builds one ViewSuratJalanRow
    ''' for each record by column index 0 through 16, and returns True when at least one row was
    ''' read. It reads only the reader's current result set, the first one returned by the batch.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read
            Dim Row As New ViewSuratJalanRow
            Row.NoSuratJalan = Dr.Item(0)
            ' NULL in a nullable column becomes Nothing on the row. IIf evaluates both branches,
            ' but Dr.Item on a NULL column returns DBNull.Value without throwing, so the NULL test
            ' decides which value is kept.
            Row.TglSuratJalan = IIf(Dr.IsDBNull(1), Nothing, Dr.Item(1))
            Row.DestinationPoint = Dr.Item(2)
            Row.KodePerjalanan = IIf(Dr.IsDBNull(3), Nothing, Dr.Item(3))
            Row.WaktuKeberangkatan = IIf(Dr.IsDBNull(4), Nothing, Dr.Item(4))
            Row.TipeBus = Dr.Item(5)
            Row.NoPlatKendaraan = Dr.Item(6)
            Row.CatatanJadwal = Dr.Item(7)
            Row.KodeAgenPembuat = IIf(Dr.IsDBNull(8), Nothing, Dr.Item(8))
            Row.AgenPembuat = Dr.Item(9)
            Row.KodeAgenPenerima = IIf(Dr.IsDBNull(10), Nothing, Dr.Item(10))
            Row.AgenPenerima = Dr.Item(11)
            Row.CatatanSuratJalan = Dr.Item(12)
            Row.StatusKonfirmasi = IIf(Dr.IsDBNull(13), Nothing, Dr.Item(13))
            ' A NULL JumlahSTT is assigned Nothing, which becomes the default value of the
            ' property's declared type.
            If Dr.IsDBNull(14) Then
                Row.JumlahSTT = Nothing
            Else
                Row.JumlahSTT = Dr.Item(14)
            End If
            Row.NoKonfirmasiKenek = IIf(Dr.IsDBNull(15), Nothing, Dr.Item(15))
            Row.NoKonfirmasiSuratJalan = IIf(Dr.IsDBNull(16), Nothing, Dr.Item(16))

            Rows.Add(Row)
        End While
        ' An empty result is signalled only by this False. It is not an error, so callers tell "no
        ' rows" apart from a failure by the Result status, not by this value.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
