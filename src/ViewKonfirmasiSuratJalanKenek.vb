Option Explicit On
Imports System.Data.SqlClient
''' <summary>
''' Data-access wrapper for the ViewKonfirmasiSuratJalanKenek table. It works in one of two modes,
''' chosen by the constructor. With a connection string, each call opens and closes its own
''' connection. With a SqlTrans object, every statement runs on that object's shared SqlCmd inside
''' the caller's transaction. Each call stores what it read in Rows and its outcome in
''' LastExecutionResult.
''' </summary>
Public Class ViewKonfirmasiSuratJalanKenek
    ''' <summary>
    ''' Used only when no SqlTrans was supplied. Each call opens a new SqlConnection from this
    ''' string and closes it before returning.
    ''' </summary>
    Public ConnectionString As String = ""

    ''' <summary>
    ''' Applied only to readers on the class's own connection. With CloseConnection, closing the
    ''' reader also closes that connection, and the later explicit Close then does nothing more. The
    ''' transaction path never passes this value, so the caller's shared connection stays open.
    ''' </summary>
    Public CommandBehaviour As Data.CommandBehavior = CommandBehavior.CloseConnection

    ''' <summary>
    ''' Overwritten at the end of every data method, including BulkInsert, so it always reflects the
    ''' most recent call, even a nested one such as the GetDataByKey call made inside Update.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult

    ''' <summary>
    ''' Filled by AssignResult, which clears it first. After any reading, inserting, deleting or
    ''' updating call it holds only the rows returned by that call's statement.
    ''' </summary>
    Public Rows As New List(Of ViewKonfirmasiSuratJalanKenekRow)
    ''' <summary>
    ''' Holds the single row whose values Update sends as parameters. BeginUpdate fills it from the
    ''' database, or the caller can set its fields directly before calling Update.
    ''' </summary>
    Public UpdateRow As New ViewKonfirmasiSuratJalanKenekRow
    ''' <summary>
    ''' Queue of rows that BulkInsert writes in one SqlBulkCopy pass. The queue is cleared only
    ''' after a successful write, so rows stay queued when the write fails.
    ''' </summary>
    Public InsertRow As New List(Of ViewKonfirmasiSuratJalanKenekRow)

    ''' <summary>
    ''' Pairs of raw column name and display caption, rebuilt by PrepareNewColName before each
    ''' renaming pass in the DataTable property.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' When set, no connection is opened or closed here. Opening, committing and disposing the
    ''' connection and transaction are left to the owner of this object.
    ''' </summary>
    Private SqlTransObj As SqlTrans

    ''' <summary>
    ''' Shortcut to the first element of Rows. On an empty list, List.Item(0) throws
    ''' ArgumentOutOfRangeException, so check RowCount or the EMPTY result first.
    ''' </summary>
    Public ReadOnly Property Row As ViewKonfirmasiSuratJalanKenekRow
        Get
            Return Rows.Item(0)
        End Get
    End Property

    Public ReadOnly Property RowCount As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new typed DataTable on every access, copying the current Rows. The columns are then
    ''' renamed to display captions through Common.ReplaceColumnName. Later changes to the returned
    ''' table do not flow back into Rows.
    ''' </summary>
    Public ReadOnly Property ViewKonfirmasiSuratJalanKenekDataTable As Data.DataTable
        Get
            Dim Dt As New Data.DataTable("ViewKonfirmasiSuratJalanKenek")
            Dt.Columns.Add("NoKonfirmasiKenek", GetType(String))
            Dt.Columns.Add("TglKonfirmasiKenek", GetType(DateTime))
            Dt.Columns.Add("NoSuratJalan", GetType(String))
            Dt.Columns.Add("TglSuratJalan", GetType(DateTime))
            Dt.Columns.Add("QtyPaket", GetType(Integer))
            Dt.Columns.Add("Catatan", GetType(String))
            Dt.Columns.Add("DestinationPoint", GetType(String))
            Dt.Columns.Add("KodePerjalanan", GetType(String))
            Dt.Columns.Add("NoPlatKendaraan", GetType(String))
            Dt.Columns.Add("KodeKenek", GetType(String))
            Dt.Columns.Add("NamaKenek", GetType(String))
            Dt.Columns.Add("KodeAgenPembuatSJ", GetType(String))
            Dt.Columns.Add("AgenPembuatSJ", GetType(String))
            Dt.Columns.Add("KodeAgenPenerimaSJ", GetType(String))
            Dt.Columns.Add("AgenPenerimaSJ", GetType(String))
            For Each Row As ViewKonfirmasiSuratJalanKenekRow In Rows
                ' DataRowCollection.Add takes the values by position, so this argument order must
                ' stay in step with the column order added above.
                Dt.Rows.Add(Row.NoKonfirmasiKenek, Row.TglKonfirmasiKenek, Row.NoSuratJalan, Row.TglSuratJalan, Row.QtyPaket, Row.Catatan, Row.DestinationPoint, Row.KodePerjalanan, Row.NoPlatKendaraan, Row.KodeKenek, Row.NamaKenek, Row.KodeAgenPembuatSJ, Row.AgenPembuatSJ, Row.KodeAgenPenerimaSJ, Row.AgenPenerimaSJ)
            Next
            ' Called here, not in a constructor, so the mapping list exists whenever the table is
            ' built. It clears the list first, so repeated property reads do not pile up duplicate
            ' pairs.
            Call PrepareNewColName()
            Return Common.ReplaceColumnName(Dt, SubColNameList)
        End Get
    End Property


    ''' <summary>
    ''' Maps each raw column name to its spaced caption. For example, "KodeAgenPembuatSJ" becomes
    ''' "Kode Agen Pembuat S J". The Clear call makes the method safe to run any number of times.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        Me.SubColNameList.Add(New SubsColName("NoKonfirmasiKenek", "No Konfirmasi Kenek"))
        Me.SubColNameList.Add(New SubsColName("TglKonfirmasiKenek", "Tgl Konfirmasi Kenek"))
        Me.SubColNameList.Add(New SubsColName("NoSuratJalan", "No Surat Jalan"))
        Me.SubColNameList.Add(New SubsColName("TglSuratJalan", "Tgl Surat Jalan"))
        Me.SubColNameList.Add(New SubsColName("QtyPaket", "Qty Paket"))
        Me.SubColNameList.Add(New SubsColName("Catatan", "Catatan"))
        Me.SubColNameList.Add(New SubsColName("DestinationPoint", "Destination Point"))
        Me.SubColNameList.Add(New SubsColName("KodePerjalanan", "Kode Perjalanan"))
        Me.SubColNameList.Add(New SubsColName("NoPlatKendaraan", "No Plat Kendaraan"))
        Me.SubColNameList.Add(New SubsColName("KodeKenek", "Kode Kenek"))
        Me.SubColNameList.Add(New SubsColName("NamaKenek", "Nama Kenek"))
        Me.SubColNameList.Add(New SubsColName("KodeAgenPembuatSJ", "Kode Agen Pembuat S J"))
        Me.SubColNameList.Add(New SubsColName("AgenPembuatSJ", "Agen Pembuat S J"))
        Me.SubColNameList.Add(New SubsColName("KodeAgenPenerimaSJ", "Kode Agen Penerima S J"))
        Me.SubColNameList.Add(New SubsColName("AgenPenerimaSJ", "Agen Penerima S J"))
    End Sub

    ''' <summary>
    ''' Own-connection mode: SqlTransObj stays Nothing, so every data method builds, opens and
    ''' disposes its own command and connection.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode: only the reference is stored. Each data method overwrites the shared
    ''' command's CommandType, CommandTimeout, CommandText and Parameters, so the command's earlier
    ''' settings do not survive a call.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Unfiltered read used by GetData. The column order of every SELECT here matches the Dr(0) to
    ''' Dr(14) indexes used in AssignResult and BeginUpdate.
    ''' </summary>
    Private FViewKonfirmasiSuratJalanKenekSA As String = "SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], [NoPlatKendaraan], [KodeKenek], [NamaKenek], [KodeAgenPembuatSJ], [AgenPembuatSJ], [KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanKenek];"
    ''' <summary>
    ''' The {0} placeholder receives the caller's filter text unchanged. For example, "[KodeKenek] =
    ''' 'K01'" yields "... WHERE [KodeKenek] = 'K01';".
    ''' </summary>
    Private FViewKonfirmasiSuratJalanKenekSAF As String = "SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], [NoPlatKendaraan], [KodeKenek], [NamaKenek], [KodeAgenPembuatSJ], [AgenPembuatSJ], [KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanKenek] WHERE {0};"
    ''' <summary>
    ''' {0} is the filter and {1} is the row count. There is no ORDER BY, so which rows fill the TOP
    ''' limit is left to the server.
    ''' </summary>
    Private FViewKonfirmasiSuratJalanKenekSAFTOPN As String = "SELECT TOP {1} [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], [NoPlatKendaraan], [KodeKenek], [NamaKenek], [KodeAgenPembuatSJ], [AgenPembuatSJ], [KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanKenek] WHERE {0};"
    Private FViewKonfirmasiSuratJalanKenekSK As String = "SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], [NoPlatKendaraan], [KodeKenek], [NamaKenek], [KodeAgenPembuatSJ], [AgenPembuatSJ], [KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanKenek] WHERE ;"
    ''' <summary>
    ''' The INSERT produces no result set, so the first result set the reader sees is the trailing
    ''' SELECT. That SELECT's output is what ends up in Rows after Insert.
    ''' </summary>
    Private FViewKonfirmasiSuratJalanKenekI As String = "INSERT INTO [ViewKonfirmasiSuratJalanKenek] ([NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], [NoPlatKendaraan], [KodeKenek], [NamaKenek], [KodeAgenPembuatSJ], [AgenPembuatSJ], [KodeAgenPenerimaSJ], [AgenPenerimaSJ]) VALUES (@pNoKonfirmasiKenek, @pTglKonfirmasiKenek, @pNoSuratJalan, @pTglSuratJalan, @pQtyPaket, @pCatatan, @pDestinationPoint, @pKodePerjalanan, @pNoPlatKendaraan, @pKodeKenek, @pNamaKenek, @pKodeAgenPembuatSJ, @pAgenPembuatSJ, @pKodeAgenPenerimaSJ, @pAgenPenerimaSJ); SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], [NoPlatKendaraan], [KodeKenek], [NamaKenek], [KodeAgenPembuatSJ], [AgenPembuatSJ], [KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanKenek] WHERE ;"
    ''' <summary>
    ''' The SELECT comes first, so AssignResult captures rows before the DELETE runs.
    ''' </summary>
    Private FViewKonfirmasiSuratJalanKenekD As String = "SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], [NoPlatKendaraan], [KodeKenek], [NamaKenek], [KodeAgenPembuatSJ], [AgenPembuatSJ], [KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanKenek] WHERE ; DELETE FROM [ViewKonfirmasiSuratJalanKenek] WHERE ;"
    ''' <summary>
    ''' The same {0} filter is used twice. The SELECT runs first, so Rows receives the matching rows
    ''' as they were just before deletion.
    ''' </summary>
    Private FViewKonfirmasiSuratJalanKenekDF As String = "SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], [NoPlatKendaraan], [KodeKenek], [NamaKenek], [KodeAgenPembuatSJ], [AgenPembuatSJ], [KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanKenek] WHERE {0}; DELETE FROM [ViewKonfirmasiSuratJalanKenek] WHERE {0};"
    ''' <summary>
    ''' TRUNCATE returns no result set, so AssignResult reads nothing and Truncate always leaves
    ''' Rows empty.
    ''' </summary>
    Private FViewKonfirmasiSuratJalanKenekT As String = "TRUNCATE TABLE [ViewKonfirmasiSuratJalanKenek];"
    Private FViewKonfirmasiSuratJalanKenekU As String = "UPDATE [ViewKonfirmasiSuratJalanKenek] SET [NoKonfirmasiKenek] = @pNoKonfirmasiKenek, [TglKonfirmasiKenek] = @pTglKonfirmasiKenek, [NoSuratJalan] = @pNoSuratJalan, [TglSuratJalan] = @pTglSuratJalan, [QtyPaket] = @pQtyPaket, [Catatan] = @pCatatan, [DestinationPoint] = @pDestinationPoint, [KodePerjalanan] = @pKodePerjalanan, [NoPlatKendaraan] = @pNoPlatKendaraan, [KodeKenek] = @pKodeKenek, [NamaKenek] = @pNamaKenek, [KodeAgenPembuatSJ] = @pKodeAgenPembuatSJ, [AgenPembuatSJ] = @pAgenPembuatSJ, [KodeAgenPenerimaSJ] = @pKodeAgenPenerimaSJ, [AgenPenerimaSJ] = @pAgenPenerimaSJ WHERE ; SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], [NoPlatKendaraan], [KodeKenek], [NamaKenek], [KodeAgenPembuatSJ], [AgenPembuatSJ], [KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanKenek] WHERE ;"
    ''' <summary>
    ''' {0} is the filter, reused by both statements, and {1} is a raw SET list. The SELECT runs
    ''' before the UPDATE, so Rows holds the values as they were before the change.
    ''' </summary>
    Private FViewKonfirmasiSuratJalanKenekUF As String = "SELECT [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoSuratJalan], [TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], [NoPlatKendaraan], [KodeKenek], [NamaKenek], [KodeAgenPembuatSJ], [AgenPembuatSJ], [KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanKenek] WHERE {0}; UPDATE [ViewKonfirmasiSuratJalanKenek] SET {1} WHERE {0};"

    ''' <summary>
    ''' Reads the whole table into Rows. Result is EMPTY when no row came back, SUCCESS otherwise,
    ''' and FAILED with the exception message when execution throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Ret As New ExecutionResult
        Dim Dbcmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        ' Connection setup and Open sit outside the Try, so a bad connection string or an
        ' unreachable server raises an exception to the caller instead of producing a FAILED
        ' result.
        If SqlTransObj Is Nothing Then
            Dbcmd = New SqlClient.SqlCommand
            Dbcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Dbcmd.CommandType = Data.CommandType.Text
            Dbcmd.CommandTimeout = Common.CommandTimeout
            Dbcmd.CommandText = FViewKonfirmasiSuratJalanKenekSA
            Dbcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewKonfirmasiSuratJalanKenekSA
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Dbcmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command may still carry parameters from an earlier Insert or Update.
                ' Clearing them keeps only what this parameterless statement needs.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult clears and refills Rows. Its return value says whether at least one row
            ' was read.
            Ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' Decided from Rows, which AssignResult has just rebuilt, so the result always matches
            ' the list the caller will see.
            If Rows.Count = 0 Then
                Ret.Result = RESULTTYPE.EMPTY
            Else
                Ret.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' If reading fails partway, Rows may already hold the rows read before the failure,
            ' since AssignResult cleared it at the start.
            If Dr IsNot Nothing Then Dr.Close()
            Ret.MessageException = ex.Message
            Ret.Result = RESULTTYPE.FAILED
        End Try
        ' Only the command this method created is closed and disposed. In transaction mode the
        ' shared command and connection stay usable for the next call.
        If SqlTransObj Is Nothing Then
            Dbcmd.Connection.Close()
            Dbcmd.Dispose()
        End If
        LastExecutionResult = Ret
        Return Ret
    End Function

    ''' <summary>
    ''' Same flow as GetData, but runs the key-based SELECT. IsKeyAvailable and Update both call
    ''' this method, so its side effects on Rows and LastExecutionResult also appear inside those
    ''' calls.
    ''' </summary>
    Public Function GetDataByKey() As ExecutionResult
        Dim Ret As New ExecutionResult
        Dim Dbcmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Dbcmd = New SqlClient.SqlCommand
            Dbcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Dbcmd.CommandType = Data.CommandType.Text
            Dbcmd.CommandTimeout = Common.CommandTimeout
            Dbcmd.CommandText = FViewKonfirmasiSuratJalanKenekSK
            Dbcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewKonfirmasiSuratJalanKenekSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Dbcmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                Ret.Result = RESULTTYPE.EMPTY
            Else
                Ret.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Ret.MessageException = ex.Message
            Ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Dbcmd.Connection.Close()
            Dbcmd.Dispose()
        End If
        LastExecutionResult = Ret
        Return Ret
    End Function

    ''' <summary>
    ''' Runs the filtered SELECT with Filter spliced into the SQL text as a complete boolean
    ''' expression. No parameters are bound, so quoting inside the filter is up to the caller.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Ret As New ExecutionResult
        Dim Dbcmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Dbcmd = New SqlClient.SqlCommand
            Dbcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Dbcmd.CommandType = Data.CommandType.Text
            Dbcmd.CommandTimeout = Common.CommandTimeout
            ' String.Format only replaces {0} in the template. Braces that appear inside the
            ' Filter value itself are copied as they are.
            Dbcmd.CommandText = String.Format(FViewKonfirmasiSuratJalanKenekSAF, Filter)
            Dbcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewKonfirmasiSuratJalanKenekSAF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Dbcmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                Ret.Result = RESULTTYPE.EMPTY
            Else
                Ret.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Ret.MessageException = ex.Message
            Ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Dbcmd.Connection.Close()
            Dbcmd.Dispose()
        End If
        LastExecutionResult = Ret
        Return Ret
    End Function

    ''' <summary>
    ''' Example: Filter "[QtyPaket] &gt; 0" with NumberOfRows 10 gives "SELECT TOP 10 ... WHERE
    ''' [QtyPaket] &gt; 0;". Rows then holds at most ten rows, and Result is EMPTY if none match.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Ret As New ExecutionResult
        Dim Dbcmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Dbcmd = New SqlClient.SqlCommand
            Dbcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Dbcmd.CommandType = Data.CommandType.Text
            Dbcmd.CommandTimeout = Common.CommandTimeout
            Dbcmd.CommandText = String.Format(FViewKonfirmasiSuratJalanKenekSAFTOPN, Filter, NumberOfRows)
            Dbcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewKonfirmasiSuratJalanKenekSAFTOPN, Filter, NumberOfRows)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Dbcmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                Ret.Result = RESULTTYPE.EMPTY
            Else
                Ret.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Ret.MessageException = ex.Message
            Ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Dbcmd.Connection.Close()
            Dbcmd.Dispose()
        End If
        LastExecutionResult = Ret
        Return Ret
    End Function

    ''' <summary>
    ''' Each argument is an Object, so a caller can pass Nothing for any column. Nothing becomes
    ''' DBNull.Value and is stored as SQL NULL. Any other value is handed to the parameter as is, to
    ''' be converted to the declared SqlDbType.
    ''' </summary>
    Public Function Insert(ByVal pNoKonfirmasiKenek As Object, ByVal pTglKonfirmasiKenek As Object, ByVal pNoSuratJalan As Object, ByVal pTglSuratJalan As Object, ByVal pQtyPaket As Object, ByVal pCatatan As Object, ByVal pDestinationPoint As Object, ByVal pKodePerjalanan As Object, ByVal pNoPlatKendaraan As Object, ByVal pKodeKenek As Object, ByVal pNamaKenek As Object, ByVal pKodeAgenPembuatSJ As Object, ByVal pAgenPembuatSJ As Object, ByVal pKodeAgenPenerimaSJ As Object, ByVal pAgenPenerimaSJ As Object) As ExecutionResult

        Dim Ret As New ExecutionResult
        Dim Dbcmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Dbcmd = New SqlClient.SqlCommand
            Dbcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Dbcmd.CommandType = Data.CommandType.Text
            Dbcmd.CommandTimeout = Common.CommandTimeout
            Dbcmd.CommandText = FViewKonfirmasiSuratJalanKenekI
            Dbcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewKonfirmasiSuratJalanKenekI
        End If
        ' Result is SUCCESS whenever no exception is thrown. IsHasResult and Rows reflect the
        ' SELECT that follows the INSERT, not the insert count.
        Try
            If SqlTransObj Is Nothing Then
                ' Parameters are set by index right after each Add. The Add order fixes the
                ' indexes 0 to 14, so an insertion in the middle of this list would shift every
                ' later index.
                Dbcmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                ' IIf evaluates both branches before choosing. Here both are plain values, so it
                ' simply yields DBNull.Value for Nothing and the argument otherwise.
                Dbcmd.Parameters(0).Value = IIf(pNoKonfirmasiKenek Is Nothing, DBNull.Value, pNoKonfirmasiKenek)
                Dbcmd.Parameters.Add("@pTglKonfirmasiKenek", SqlDbType.DateTime)
                Dbcmd.Parameters(1).Value = IIf(pTglKonfirmasiKenek Is Nothing, DBNull.Value, pTglKonfirmasiKenek)
                Dbcmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                Dbcmd.Parameters(2).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
                Dbcmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
                Dbcmd.Parameters(3).Value = IIf(pTglSuratJalan Is Nothing, DBNull.Value, pTglSuratJalan)
                Dbcmd.Parameters.Add("@pQtyPaket", SqlDbType.Int)
                Dbcmd.Parameters(4).Value = IIf(pQtyPaket Is Nothing, DBNull.Value, pQtyPaket)
                Dbcmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                Dbcmd.Parameters(5).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                Dbcmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                Dbcmd.Parameters(6).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
                Dbcmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Dbcmd.Parameters(7).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                Dbcmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                Dbcmd.Parameters(8).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
                Dbcmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                Dbcmd.Parameters(9).Value = IIf(pKodeKenek Is Nothing, DBNull.Value, pKodeKenek)
                Dbcmd.Parameters.Add("@pNamaKenek", SqlDbType.VarChar)
                Dbcmd.Parameters(10).Value = IIf(pNamaKenek Is Nothing, DBNull.Value, pNamaKenek)
                Dbcmd.Parameters.Add("@pKodeAgenPembuatSJ", SqlDbType.VarChar)
                Dbcmd.Parameters(11).Value = IIf(pKodeAgenPembuatSJ Is Nothing, DBNull.Value, pKodeAgenPembuatSJ)
                Dbcmd.Parameters.Add("@pAgenPembuatSJ", SqlDbType.VarChar)
                Dbcmd.Parameters(12).Value = IIf(pAgenPembuatSJ Is Nothing, DBNull.Value, pAgenPembuatSJ)
                Dbcmd.Parameters.Add("@pKodeAgenPenerimaSJ", SqlDbType.VarChar)
                Dbcmd.Parameters(13).Value = IIf(pKodeAgenPenerimaSJ Is Nothing, DBNull.Value, pKodeAgenPenerimaSJ)
                Dbcmd.Parameters.Add("@pAgenPenerimaSJ", SqlDbType.VarChar)
                Dbcmd.Parameters(14).Value = IIf(pAgenPenerimaSJ Is Nothing, DBNull.Value, pAgenPenerimaSJ)
                Dr = Dbcmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clearing first is required here. Otherwise the new parameters would be appended
                ' after old ones, and Parameters(0) to Parameters(14) would point at stale entries
                ' from an earlier call.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pNoKonfirmasiKenek Is Nothing, DBNull.Value, pNoKonfirmasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglKonfirmasiKenek", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTglKonfirmasiKenek Is Nothing, DBNull.Value, pTglKonfirmasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pTglSuratJalan Is Nothing, DBNull.Value, pTglSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pQtyPaket", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pQtyPaket Is Nothing, DBNull.Value, pQtyPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pKodeKenek Is Nothing, DBNull.Value, pKodeKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pNamaKenek Is Nothing, DBNull.Value, pNamaKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPembuatSJ", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pKodeAgenPembuatSJ Is Nothing, DBNull.Value, pKodeAgenPembuatSJ)
                SqlTransObj.SqlCmd.Parameters.Add("@pAgenPembuatSJ", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pAgenPembuatSJ Is Nothing, DBNull.Value, pAgenPembuatSJ)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerimaSJ", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pKodeAgenPenerimaSJ Is Nothing, DBNull.Value, pKodeAgenPenerimaSJ)
                SqlTransObj.SqlCmd.Parameters.Add("@pAgenPenerimaSJ", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pAgenPenerimaSJ Is Nothing, DBNull.Value, pAgenPenerimaSJ)
                ' No CommandBehavior is passed, so closing this reader leaves the caller's
                ' transaction connection open.
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            Ret.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Ret.MessageException = ex.Message
            Ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Dbcmd.Connection.Close()
            Dbcmd.Dispose()
        End If
        LastExecutionResult = Ret
        Return Ret

    End Function

    ''' <summary>
    ''' Runs the combined SELECT-then-DELETE text. Rows receives what the SELECT returned, and
    ''' Result is SUCCESS even when nothing matched, so use IsHasResult to tell whether any row was
    ''' found.
    ''' </summary>
    Public Function DeleteByKey() As ExecutionResult
        Dim Ret As New ExecutionResult
        Dim Dbcmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Dbcmd = New SqlClient.SqlCommand
            Dbcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Dbcmd.CommandType = Data.CommandType.Text
            Dbcmd.CommandTimeout = Common.CommandTimeout
            Dbcmd.CommandText = FViewKonfirmasiSuratJalanKenekD
            Dbcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewKonfirmasiSuratJalanKenekD
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Dbcmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            Ret.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Ret.MessageException = ex.Message
            Ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Dbcmd.Connection.Close()
            Dbcmd.Dispose()
        End If
        LastExecutionResult = Ret
        Return Ret
    End Function

    ''' <summary>
    ''' Deletes every row matching the raw Filter expression. The rows are first read into Rows by
    ''' the SELECT that shares the same filter. An error in the filter text surfaces as FAILED with
    ''' the server's message.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Ret As New ExecutionResult
        Dim Dbcmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Dbcmd = New SqlClient.SqlCommand
            Dbcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Dbcmd.CommandType = Data.CommandType.Text
            Dbcmd.CommandTimeout = Common.CommandTimeout
            Dbcmd.CommandText = String.Format(FViewKonfirmasiSuratJalanKenekDF, Filter)
            Dbcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewKonfirmasiSuratJalanKenekDF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Dbcmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            Ret.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Ret.MessageException = ex.Message
            Ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Dbcmd.Connection.Close()
            Dbcmd.Dispose()
        End If
        LastExecutionResult = Ret
        Return Ret
    End Function

    ''' <summary>
    ''' Removes all rows from the table. Because TRUNCATE returns no result set, a successful run
    ''' ends with Rows empty, IsHasResult False and Result SUCCESS.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Ret As New ExecutionResult
        Dim Dbcmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Dbcmd = New SqlClient.SqlCommand
            Dbcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Dbcmd.CommandType = Data.CommandType.Text
            Dbcmd.CommandTimeout = Common.CommandTimeout
            Dbcmd.CommandText = FViewKonfirmasiSuratJalanKenekT
            Dbcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewKonfirmasiSuratJalanKenekT
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Dbcmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            Ret.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Ret.MessageException = ex.Message
            Ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Dbcmd.Connection.Close()
            Dbcmd.Dispose()
        End If
        LastExecutionResult = Ret
        Return Ret
    End Function

    ''' <summary>
    ''' Loads the key-selected row into UpdateRow so its fields can be edited before Update is
    ''' called. Rows is cleared and not refilled, and IsHasResult is not set here.
    ''' </summary>
    Public Function BeginUpdate() As ExecutionResult
        Dim Ret As New ExecutionResult
        Dim Dbcmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Dbcmd = New SqlClient.SqlCommand
            Dbcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Dbcmd.CommandType = Data.CommandType.Text
            Dbcmd.CommandTimeout = Common.CommandTimeout
            Dbcmd.CommandText = FViewKonfirmasiSuratJalanKenekSK
            Dbcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewKonfirmasiSuratJalanKenekSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Dbcmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Every row read overwrites the same UpdateRow object. If several rows come back, the
            ' last one wins; if none come back, UpdateRow keeps whatever values it held before.
            Rows.Clear()
            Do While Dr.Read()
                ' Columns 0, 6, 7, 8, 10, 12 and 14 are copied directly, while columns 1, 2, 3, 5,
                ' 9, 11 and 13 turn DBNull into Nothing. Update later mirrors this split when it
                ' binds parameters.
                UpdateRow.NoKonfirmasiKenek = Dr(0)
                UpdateRow.TglKonfirmasiKenek = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
                UpdateRow.NoSuratJalan = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
                UpdateRow.TglSuratJalan = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
                ' A NULL quantity is stored as 0 rather than Nothing, so after this method a
                ' stored NULL and a stored zero look the same.
                If Dr.IsDBNull(4) Then
                    UpdateRow.QtyPaket = 0
                Else
                    UpdateRow.QtyPaket = Dr(4)
                End If
                UpdateRow.Catatan = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
                UpdateRow.DestinationPoint = Dr(6)
                UpdateRow.KodePerjalanan = Dr(7)
                UpdateRow.NoPlatKendaraan = Dr(8)
                UpdateRow.KodeKenek = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
                UpdateRow.NamaKenek = Dr(10)
                UpdateRow.KodeAgenPembuatSJ = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
                UpdateRow.AgenPembuatSJ = Dr(12)
                UpdateRow.KodeAgenPenerimaSJ = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
                UpdateRow.AgenPenerimaSJ = Dr(14)
            Loop
            Dr.Close()
            Dr = Nothing
            Ret.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Ret.MessageException = ex.Message
            Ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Dbcmd.Connection.Close()
            Dbcmd.Dispose()
        End If
        LastExecutionResult = Ret
        Return Ret
    End Function

    ''' <summary>
    ''' Sends every field of UpdateRow as a parameter to the UPDATE template. The trailing SELECT's
    ''' output then lands in Rows. Result is SUCCESS when no exception is thrown.
    ''' </summary>
    Public Function Update() As ExecutionResult
        Dim Ret As New ExecutionResult
        Dim Dbcmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Dbcmd = New SqlClient.SqlCommand
            Dbcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Dbcmd.CommandType = Data.CommandType.Text
            Dbcmd.CommandTimeout = Common.CommandTimeout
            Dbcmd.CommandText = FViewKonfirmasiSuratJalanKenekU
            Dbcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewKonfirmasiSuratJalanKenekU
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' In own-connection mode, GetDataByKey runs first on its own separate connection.
                ' It refreshes Rows and LastExecutionResult, and both are then replaced by this
                ' method's results. The transaction branch makes no such call.
                GetDataByKey()
                Dbcmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                ' The fields without a Nothing check (parameters 0, 6, 7, 8, 10, 12 and 14) must
                ' be set. A parameter whose Value is Nothing counts as not supplied, and the
                ' statement then fails, ending in FAILED.
                Dbcmd.Parameters(0).Value = UpdateRow.NoKonfirmasiKenek
                Dbcmd.Parameters.Add("@pTglKonfirmasiKenek", SqlDbType.DateTime)
                ' Nothing is mapped to DBNull.Value, so clearing one of these optional fields in
                ' UpdateRow writes SQL NULL to that column.
                Dbcmd.Parameters(1).Value = IIf(UpdateRow.TglKonfirmasiKenek Is Nothing, DBNull.Value, UpdateRow.TglKonfirmasiKenek)
                Dbcmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                Dbcmd.Parameters(2).Value = IIf(UpdateRow.NoSuratJalan Is Nothing, DBNull.Value, UpdateRow.NoSuratJalan)
                Dbcmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
                Dbcmd.Parameters(3).Value = IIf(UpdateRow.TglSuratJalan Is Nothing, DBNull.Value, UpdateRow.TglSuratJalan)
                Dbcmd.Parameters.Add("@pQtyPaket", SqlDbType.Int)
                Dbcmd.Parameters(4).Value = IIf(CObj(UpdateRow.QtyPaket) Is Nothing, DBNull.Value, UpdateRow.QtyPaket)
                Dbcmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                Dbcmd.Parameters(5).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                Dbcmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                Dbcmd.Parameters(6).Value = UpdateRow.DestinationPoint
                Dbcmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Dbcmd.Parameters(7).Value = UpdateRow.KodePerjalanan
                Dbcmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                Dbcmd.Parameters(8).Value = UpdateRow.NoPlatKendaraan
                Dbcmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                Dbcmd.Parameters(9).Value = IIf(UpdateRow.KodeKenek Is Nothing, DBNull.Value, UpdateRow.KodeKenek)
                Dbcmd.Parameters.Add("@pNamaKenek", SqlDbType.VarChar)
                Dbcmd.Parameters(10).Value = UpdateRow.NamaKenek
                Dbcmd.Parameters.Add("@pKodeAgenPembuatSJ", SqlDbType.VarChar)
                Dbcmd.Parameters(11).Value = IIf(UpdateRow.KodeAgenPembuatSJ Is Nothing, DBNull.Value, UpdateRow.KodeAgenPembuatSJ)
                Dbcmd.Parameters.Add("@pAgenPembuatSJ", SqlDbType.VarChar)
                Dbcmd.Parameters(12).Value = UpdateRow.AgenPembuatSJ
                Dbcmd.Parameters.Add("@pKodeAgenPenerimaSJ", SqlDbType.VarChar)
                Dbcmd.Parameters(13).Value = IIf(UpdateRow.KodeAgenPenerimaSJ Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerimaSJ)
                Dbcmd.Parameters.Add("@pAgenPenerimaSJ", SqlDbType.VarChar)
                Dbcmd.Parameters(14).Value = UpdateRow.AgenPenerimaSJ
                Dr = Dbcmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command's old parameters are removed before the fifteen update
                ' parameters are added, so the indexes 0 to 14 below refer to this call's values.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = UpdateRow.NoKonfirmasiKenek
                SqlTransObj.SqlCmd.Parameters.Add("@pTglKonfirmasiKenek", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(UpdateRow.TglKonfirmasiKenek Is Nothing, DBNull.Value, UpdateRow.TglKonfirmasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.NoSuratJalan Is Nothing, DBNull.Value, UpdateRow.NoSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.TglSuratJalan Is Nothing, DBNull.Value, UpdateRow.TglSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pQtyPaket", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(CObj(UpdateRow.QtyPaket) Is Nothing, DBNull.Value, UpdateRow.QtyPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = UpdateRow.DestinationPoint
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = UpdateRow.KodePerjalanan
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = UpdateRow.NoPlatKendaraan
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.KodeKenek Is Nothing, DBNull.Value, UpdateRow.KodeKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = UpdateRow.NamaKenek
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPembuatSJ", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.KodeAgenPembuatSJ Is Nothing, DBNull.Value, UpdateRow.KodeAgenPembuatSJ)
                SqlTransObj.SqlCmd.Parameters.Add("@pAgenPembuatSJ", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = UpdateRow.AgenPembuatSJ
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerimaSJ", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.KodeAgenPenerimaSJ Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerimaSJ)
                SqlTransObj.SqlCmd.Parameters.Add("@pAgenPenerimaSJ", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = UpdateRow.AgenPenerimaSJ
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            Ret.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Ret.MessageException = ex.Message
            Ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Dbcmd.Connection.Close()
            Dbcmd.Dispose()
        End If
        LastExecutionResult = Ret
        Return Ret
    End Function

    ''' <summary>
    ''' Example: Filter "[NoSuratJalan] = 'SJ1'" with SetValues "[Catatan] = 'ok'" produces a SELECT
    ''' with that WHERE, then "UPDATE ... SET [Catatan] = 'ok' WHERE [NoSuratJalan] = 'SJ1';". Rows
    ''' receives the pre-update values.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Ret As New ExecutionResult
        Dim Dbcmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Dbcmd = New SqlClient.SqlCommand
            Dbcmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Dbcmd.CommandType = Data.CommandType.Text
            Dbcmd.CommandTimeout = Common.CommandTimeout
            ' Both pieces are raw SQL text. SetValues must be a complete comma-separated SET list,
            ' because no parameters are bound for it.
            Dbcmd.CommandText = String.Format(FViewKonfirmasiSuratJalanKenekUF, Filter, SetValues)
            Dbcmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewKonfirmasiSuratJalanKenekUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Dbcmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            Ret.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Ret.MessageException = ex.Message
            Ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Dbcmd.Connection.Close()
            Dbcmd.Dispose()
        End If
        LastExecutionResult = Ret
        Return Ret
    End Function

    ''' <summary>
    ''' Copies every queued InsertRow into a DataTable and sends it with SqlBulkCopy. Rows is not
    ''' touched, and Result is SUCCESS or FAILED with the exception message.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Ret As New ExecutionResult
        Try
            ' Columns are added without types, so they default to String. Each value goes in as it
            ' comes from RowArray and is converted by SqlBulkCopy against the destination column
            ' types.
            Dim Dt As New Data.DataTable("ViewKonfirmasiSuratJalanKenek")
            Dt.Columns.Add("NoKonfirmasiKenek")
            Dt.Columns.Add("TglKonfirmasiKenek")
            Dt.Columns.Add("NoSuratJalan")
            Dt.Columns.Add("TglSuratJalan")
            Dt.Columns.Add("QtyPaket")
            Dt.Columns.Add("Catatan")
            Dt.Columns.Add("DestinationPoint")
            Dt.Columns.Add("KodePerjalanan")
            Dt.Columns.Add("NoPlatKendaraan")
            Dt.Columns.Add("KodeKenek")
            Dt.Columns.Add("NamaKenek")
            Dt.Columns.Add("KodeAgenPembuatSJ")
            Dt.Columns.Add("AgenPembuatSJ")
            Dt.Columns.Add("KodeAgenPenerimaSJ")
            Dt.Columns.Add("AgenPenerimaSJ")
            For Each Row As ViewKonfirmasiSuratJalanKenekRow In InsertRow
                ' DataRowCollection.Add maps the array by position, so RowArray must yield its
                ' values in the column order added above.
                Dt.Rows.Add(Row.RowArray)
            Next
            ' With no ColumnMappings, SqlBulkCopy matches columns by ordinal, so this column order
            ' must also match the destination table's column order.
            If SqlTransObj Is Nothing Then
                ' Unlike the other methods, the connection is opened inside the Try, so a
                ' connection failure here ends as FAILED rather than an exception.
                Using DbCon As New SqlClient.SqlConnection(ConnectionString)
                    DbCon.Open()
                    Using SqlBc As New SqlClient.SqlBulkCopy(DbCon)
                        SqlBc.DestinationTableName = "ViewKonfirmasiSuratJalanKenek"
                        SqlBc.WriteToServer(Dt)
                    End Using
                    Dt.Dispose()
                    Ret.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Passing the owner's connection and transaction makes the bulk write part of that
                ' transaction, so a later rollback by the owner also undoes it.
                Using SqlBc As New SqlClient.SqlBulkCopy(SqlTransObj.SqlCon, SqlClient.SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    SqlBc.DestinationTableName = "ViewKonfirmasiSuratJalanKenek"
                    SqlBc.WriteToServer(Dt)
                End Using
                Dt.Dispose()
                Ret.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only after WriteToServer succeeds. On failure the queue keeps its rows, so
            ' calling BulkInsert again resends all of them.
            InsertRow.Clear()
        Catch ex As Exception
            Ret.MessageException = ex.Message
            Ret.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = Ret
        Return Ret
    End Function

    ''' <summary>
    ''' True when the key-based SELECT returned at least one row. It runs GetDataByKey, so it also
    ''' replaces Rows and LastExecutionResult. Exceptions from that call, such as a failed
    ''' connection Open, are rethrown unchanged.
    ''' </summary>
    Public Function IsKeyAvailable() As Boolean
        Try
            If GetDataByKey().IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Clears Rows and appends one new row object for each record of the reader's current result
    ''' set. It never calls NextResult, so in the multi-statement templates only the first result
    ''' set is read. It leaves the reader open; each caller closes it afterwards.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlClient.SqlDataReader) As Boolean
        Rows.Clear()
        Do While Dr.Read()
            Dim Row As New ViewKonfirmasiSuratJalanKenekRow
            ' The same column split as BeginUpdate applies. Columns 0, 6, 7, 8, 10, 12 and 14 are
            ' assigned directly, the other nullable ones become Nothing on DBNull, and a NULL
            ' quantity becomes 0.
            Row.NoKonfirmasiKenek = Dr(0)
            Row.TglKonfirmasiKenek = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            Row.NoSuratJalan = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            Row.TglSuratJalan = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            If Dr.IsDBNull(4) Then
                Row.QtyPaket = 0
            Else
                Row.QtyPaket = Dr(4)
            End If
            Row.Catatan = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            Row.DestinationPoint = Dr(6)
            Row.KodePerjalanan = Dr(7)
            Row.NoPlatKendaraan = Dr(8)
            Row.KodeKenek = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            Row.NamaKenek = Dr(10)
            Row.KodeAgenPembuatSJ = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
            Row.AgenPembuatSJ = Dr(12)
            Row.KodeAgenPenerimaSJ = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
            Row.AgenPenerimaSJ = Dr(14)
            Rows.Add(Row)
        Loop

        ' The return value feeds ExecutionResult.IsHasResult. For example, a DeleteFilter that
        ' matched three rows returns True here, while Truncate returns False.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
