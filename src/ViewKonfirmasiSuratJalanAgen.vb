Imports System.Data.SqlClient
''' <summary>
''' Wraps the view ViewKonfirmasiSuratJalanAgen with read, insert, update and delete calls. Each
''' call either opens its own connection from ConnectionString or runs on the shared command of a
''' SqlTrans. Every call that reads rows back refills Rows and records its outcome in
''' LastExecutionResult.
''' </summary>
Public Class ViewKonfirmasiSuratJalanAgen

    ''' <summary>
    ''' Used only by an instance built with the connection-string constructor. When a SqlTrans is
    ''' given, this stays empty and every call goes through SqlTransObj instead.
    ''' </summary>
    Public ConnectionString As String = ""

    ''' <summary>
    ''' Passed to ExecuteReader only on the own-connection path, so closing the reader also closes
    ''' that private connection. The transaction path calls ExecuteReader without it, which keeps
    ''' the shared connection open for later commands in the same transaction.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of every data method, on success or failure, so it reflects the most
    ''' recent call. A caller that ignored a return value can still inspect the outcome and
    ''' MessageException here.
    ''' </summary>
    Public LastExecutionResult As ExecutionResult = New ExecutionResult

    ''' <summary>
    ''' Shared result buffer. AssignResult clears and refills it after every read, insert, update,
    ''' delete and truncate, so its contents belong to whichever call ran last and earlier results
    ''' are lost.
    ''' </summary>
    Public Rows As List(Of ViewKonfirmasiSuratJalanAgenRow) = New List(Of ViewKonfirmasiSuratJalanAgenRow)


    ''' <summary>
    ''' Shortcut to the first row of the last result. With an empty Rows it throws
    ''' ArgumentOutOfRangeException, so check RowCount or the EMPTY result first.
    ''' </summary>
    Public ReadOnly Property Row() As ViewKonfirmasiSuratJalanAgenRow
        Get
            Return Rows(0)
        End Get
    End Property

    ''' <summary>
    ''' After a failed call this may still count an earlier call's rows, because Rows is only
    ''' cleared once a reader has been obtained.
    ''' </summary>
    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' A single row that BeginUpdate fills from the database and Update writes back; callers change
    ''' its fields between those two calls. It is one object reused across calls, not a fresh copy
    ''' each time.
    ''' </summary>
    Public UpdateRow As ViewKonfirmasiSuratJalanAgenRow = New ViewKonfirmasiSuratJalanAgenRow

    ''' <summary>
    ''' Queue of rows for BulkInsert. Callers add to it, and it is emptied only after a bulk write
    ''' completes without an exception.
    ''' </summary>
    Public InsertRow As List(Of ViewKonfirmasiSuratJalanAgenRow) = New List(Of ViewKonfirmasiSuratJalanAgenRow)

    ''' <summary>
    ''' Pairs each view column name with its display label. PrepareNewColName rebuilds it each time
    ''' the DataTable property is read.
    ''' </summary>
    Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)

    ''' <summary>
    ''' Set only by the SqlTrans constructor. When it is Nothing, every method opens and closes its
    ''' own connection; otherwise every method reuses SqlTransObj.SqlCmd and leaves connection and
    ''' transaction handling to the owner.
    ''' </summary>
    Private SqlTransObj As SqlTrans


    ''' <summary>
    ''' Unfiltered select used by GetData. The column order here fixes the ordinals 0 to 14 that
    ''' AssignResult and BeginUpdate read, so any change here must be matched there.
    ''' </summary>
    Private FViewKonfirmasiSuratJalanAgenSA As String = "SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], " & _
                                                  "[TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], " & _
                                                  "[NoPlatKendaraan], [KodeAgen], [NamaAgen], [KodeAgenPembuatSJ], [AgenPembuatSJ], " & _
                                                  "[KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanAgen];" ' Get All Data

    ''' <summary>
    ''' String.Format replaces {0} with the caller's filter text verbatim, so the filter must be a
    ''' complete SQL condition, for example "KodeAgen = 'A1'".
    ''' </summary>
    Private FViewKonfirmasiSuratJalanAgenSAF As String = "SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], " & _
                                                  "[TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], " & _
                                                  "[NoPlatKendaraan], [KodeAgen], [NamaAgen], [KodeAgenPembuatSJ], [AgenPembuatSJ], " & _
                                                  "[KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanAgen] WHERE {0};" ' Get All Data With Filter

    ''' <summary>
    ''' {0} takes the filter and {1} the row count. With no ORDER BY, the server decides which
    ''' matching rows fill the TOP limit.
    ''' </summary>
    Private FViewKonfirmasiSuratJalanAgenSAFTOPN As String = "SELECT TOP {1} [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], " & _
                                                  "[TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], " & _
                                                  "[NoPlatKendaraan], [KodeAgen], [NamaAgen], [KodeAgenPembuatSJ], [AgenPembuatSJ], " & _
                                                  "[KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanAgen] WHERE {0};" ' Get All Data With Filter and Top N

    ''' <summary>
    ''' Shared by GetDataByKey and BeginUpdate, so both read the same column list in the same order.
    ''' </summary>
    Private FViewKonfirmasiSuratJalanAgenSK As String = "SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], " & _
                                                  "[TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], " & _
                                                  "[NoPlatKendaraan], [KodeAgen], [NamaAgen], [KodeAgenPembuatSJ], [AgenPembuatSJ], " & _
                                                  "[KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanAgen] WHERE ;" ' Select By Key


    Private FViewKonfirmasiSuratJalanAgenI As String = "INSERT INTO [ViewKonfirmasiSuratJalanAgen] (" & _
                                                  "[NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], [TglSuratJalan], [QtyPaket], " & _
                                                  "[Catatan], [DestinationPoint], [KodePerjalanan], [NoPlatKendaraan], [KodeAgen], [NamaAgen], " & _
                                                  "[KodeAgenPembuatSJ], [AgenPembuatSJ], [KodeAgenPenerimaSJ], [AgenPenerimaSJ]) VALUES (" & _
                                                  "@pNoKonfirmasiSuratJalan, @pTglKonfirmasi, @pNoSuratJalan, @pTglSuratJalan, @pQtyPaket, " & _
                                                  "@pCatatan, @pDestinationPoint, @pKodePerjalanan, @pNoPlatKendaraan, @pKodeAgen, @pNamaAgen, " & _
                                                  "@pKodeAgenPembuatSJ, @pAgenPembuatSJ, @pKodeAgenPenerimaSJ, @pAgenPenerimaSJ); " & _
                                                  "SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], " & _
                                                  "[TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], " & _
                                                  "[NoPlatKendaraan], [KodeAgen], [NamaAgen], [KodeAgenPembuatSJ], [AgenPembuatSJ], " & _
                                                  "[KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanAgen] " & _
                                                  "WHERE ;" 'Insert


    ''' <summary>
    ''' The SELECT runs before the DELETE in one batch, so the reader's result set holds the rows as
    ''' they stood before deletion, and AssignResult keeps those in Rows.
    ''' </summary>
    Private FViewKonfirmasiSuratJalanAgenD As String = "SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], " & _
                                                  "[TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], " & _
                                                  "[NoPlatKendaraan], [KodeAgen], [NamaAgen], [KodeAgenPembuatSJ], [AgenPembuatSJ], " & _
                                                  "[KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanAgen] WHERE ;" & _
                                                  " DELETE FROM [ViewKonfirmasiSuratJalanAgen] WHERE ;" ' Delete By Key

    ''' <summary>
    ''' Both {0} slots get the same filter, so one condition chooses both the rows returned and the
    ''' rows deleted. For example, filter "QtyPaket = 0" expands to "... WHERE QtyPaket = 0; DELETE
    ''' ... WHERE QtyPaket = 0;".
    ''' </summary>
    Private FViewKonfirmasiSuratJalanAgenDF As String = "SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], " & _
                                                  "[TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], " & _
                                                  "[NoPlatKendaraan], [KodeAgen], [NamaAgen], [KodeAgenPembuatSJ], [AgenPembuatSJ], " & _
                                                  "[KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanAgen] WHERE {0};" & _
                                                  " DELETE FROM [ViewKonfirmasiSuratJalanAgen] WHERE {0};"  ' Delete By Filter

    ''' <summary>
    ''' Takes no filter and returns no rows, so Rows is always left empty after Truncate.
    ''' </summary>
    Private FViewKonfirmasiSuratJalanAgenT As String = "TRUNCATE TABLE [ViewKonfirmasiSuratJalanAgen];" ' Truncate

    Private FViewKonfirmasiSuratJalanAgenU As String = "UPDATE [ViewKonfirmasiSuratJalanAgen] SET [NoKonfirmasiSuratJalan] = @pNoKonfirmasiSuratJalan, " & _
                                                  "[TglKonfirmasi] = @pTglKonfirmasi, [NoSuratJalan] = @pNoSuratJalan, " & _
                                                  "[TglSuratJalan] = @pTglSuratJalan, [QtyPaket] = @pQtyPaket, " & _
                                                  "[Catatan] = @pCatatan, [DestinationPoint] = @pDestinationPoint, " & _
                                                  "[KodePerjalanan] = @pKodePerjalanan, [NoPlatKendaraan] = @pNoPlatKendaraan, " & _
                                                  "[KodeAgen] = @pKodeAgen, [NamaAgen] = @pNamaAgen, " & _
                                                  "[KodeAgenPembuatSJ] = @pKodeAgenPembuatSJ, [AgenPembuatSJ] = @pAgenPembuatSJ, " & _
                                                  "[KodeAgenPenerimaSJ] = @pKodeAgenPenerimaSJ, [AgenPenerimaSJ] = @pAgenPenerimaSJ " & _
                                                  "WHERE ; SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], " & _
                                                  "[TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], " & _
                                                  "[NoPlatKendaraan], [KodeAgen], [NamaAgen], [KodeAgenPembuatSJ], [AgenPembuatSJ], " & _
                                                  "[KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanAgen] WHERE ;" 'Update

    ''' <summary>
    ''' {0} is the filter, used by both statements, and {1} is the caller's SET list. Because the
    ''' SELECT comes first, Rows receives values from before the UPDATE. For example, filter
    ''' "KodeAgen = 'A1'" with set list "[Catatan] = 'ok'" gives "... WHERE KodeAgen = 'A1'; UPDATE
    ''' [ViewKonfirmasiSuratJalanAgen] SET [Catatan] = 'ok' WHERE KodeAgen = 'A1';".
    ''' </summary>
    Private FViewKonfirmasiSuratJalanAgenUF As String = "SELECT [NoKonfirmasiSuratJalan], [TglKonfirmasi], [NoSuratJalan], " & _
                                                  "[TglSuratJalan], [QtyPaket], [Catatan], [DestinationPoint], [KodePerjalanan], " & _
                                                  "[NoPlatKendaraan], [KodeAgen], [NamaAgen], [KodeAgenPembuatSJ], [AgenPembuatSJ], " & _
                                                  "[KodeAgenPenerimaSJ], [AgenPenerimaSJ] FROM [ViewKonfirmasiSuratJalanAgen] WHERE {0}; " & _
                                                  "UPDATE [ViewKonfirmasiSuratJalanAgen] SET {1} WHERE {0};" 'Update With Filter


    ''' <summary>
    ''' Rebuilds the column-to-label list from scratch. The Clear keeps repeated reads of the
    ''' DataTable property from stacking duplicate pairs. Each label is the column name split at
    ''' capitals, e.g. "KodeAgenPembuatSJ" becomes "Kode Agen Pembuat S J".
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("NoKonfirmasiSuratJalan", "No Konfirmasi Surat Jalan"))
        SubColNameList.Add(New SubsColName("TglKonfirmasi", "Tgl Konfirmasi"))
        SubColNameList.Add(New SubsColName("NoSuratJalan", "No Surat Jalan"))
        SubColNameList.Add(New SubsColName("TglSuratJalan", "Tgl Surat Jalan"))
        SubColNameList.Add(New SubsColName("QtyPaket", "Qty Paket"))
        SubColNameList.Add(New SubsColName("Catatan", "Catatan"))
        SubColNameList.Add(New SubsColName("DestinationPoint", "Destination Point"))
        SubColNameList.Add(New SubsColName("KodePerjalanan", "Kode Perjalanan"))
        SubColNameList.Add(New SubsColName("NoPlatKendaraan", "No Plat Kendaraan"))
        SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
        SubColNameList.Add(New SubsColName("NamaAgen", "Nama Agen"))
        SubColNameList.Add(New SubsColName("KodeAgenPembuatSJ", "Kode Agen Pembuat S J"))
        SubColNameList.Add(New SubsColName("AgenPembuatSJ", "Agen Pembuat S J"))
        SubColNameList.Add(New SubsColName("KodeAgenPenerimaSJ", "Kode Agen Penerima S J"))
        SubColNameList.Add(New SubsColName("AgenPenerimaSJ", "Agen Penerima S J"))
    End Sub

    ''' <summary>
    ''' Builds a new DataTable from the current Rows on every read, so a table already returned does
    ''' not follow later changes to Rows. An empty Rows gives a table with columns and no rows.
    ''' </summary>
    Public ReadOnly Property ViewKonfirmasiSuratJalanAgenDataTable() As DataTable
        Get
            Dim Result As DataTable = New DataTable("ViewKonfirmasiSuratJalanAgen")

            ' The column types here decide what Rows.Add accepts below: TglKonfirmasi and
            ' TglSuratJalan as Date, QtyPaket as Integer, and the rest as String.
            Result.Columns.Add("NoKonfirmasiSuratJalan", GetType(String))
            Result.Columns.Add("TglKonfirmasi", GetType(Date))
            Result.Columns.Add("NoSuratJalan", GetType(String))
            Result.Columns.Add("TglSuratJalan", GetType(Date))
            Result.Columns.Add("QtyPaket", GetType(Integer))
            Result.Columns.Add("Catatan", GetType(String))
            Result.Columns.Add("DestinationPoint", GetType(String))
            Result.Columns.Add("KodePerjalanan", GetType(String))
            Result.Columns.Add("NoPlatKendaraan", GetType(String))
            Result.Columns.Add("KodeAgen", GetType(String))
            Result.Columns.Add("NamaAgen", GetType(String))
            Result.Columns.Add("KodeAgenPembuatSJ", GetType(String))
            Result.Columns.Add("AgenPembuatSJ", GetType(String))
            Result.Columns.Add("KodeAgenPenerimaSJ", GetType(String))
            Result.Columns.Add("AgenPenerimaSJ", GetType(String))


            For Each RowItem As ViewKonfirmasiSuratJalanAgenRow In Rows
                ' Values are passed by position, so this argument order must match the column
                ' order added above.
                Result.Rows.Add(RowItem.NoKonfirmasiSuratJalan, _
                        RowItem.TglKonfirmasi, _
                        RowItem.NoSuratJalan, _
                        RowItem.TglSuratJalan, _
                        RowItem.QtyPaket, _
                        RowItem.Catatan, _
                        RowItem.DestinationPoint, _
                        RowItem.KodePerjalanan, _
                        RowItem.NoPlatKendaraan, _
                        RowItem.KodeAgen, _
                        RowItem.NamaAgen, _
                        RowItem.KodeAgenPembuatSJ, _
                        RowItem.AgenPembuatSJ, _
                        RowItem.KodeAgenPenerimaSJ, _
                        RowItem.AgenPenerimaSJ)

            Next
            ' Columns are renamed only after the rows are in, because the Rows.Add call above
            ' matches by position, not by name. The table and the label pairs go to
            ' Common.ReplaceColumnName, and its return value is what callers receive.
            Call PrepareNewColName()
            Return Common.ReplaceColumnName(Result, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Own-connection mode: each call opens a fresh SqlConnection from this string and closes it
    ''' before returning.
    ''' </summary>
    Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode: calls run on the SqlTrans object's command, and the bulk insert also uses
    ''' its connection and transaction. Opening, committing and closing stay with whoever owns that
    ''' object.
    ''' </summary>
    Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Reads every row of the view into Rows. It reports EMPTY when none came back, SUCCESS
    ''' otherwise, or FAILED with the exception message.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult

        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewKonfirmasiSuratJalanAgenSA

            ' Opened outside the Try, so a connection failure escapes to the caller as an
            ' exception instead of becoming a FAILED result.
            Cmd.Connection.Open()
        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewKonfirmasiSuratJalanAgenSA

        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command may still carry parameters from an earlier call in the same
                ' transaction. Clearing them keeps this parameterless query from sending stale
                ' values.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult replaces Rows before the EMPTY or SUCCESS choice below, so that choice
            ' reflects this query's rows.
            Result.IsHasResult = AssignResult(Dr)

            Dr.Close()
            Dr = Nothing

            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            ' Dr is still Nothing if ExecuteReader itself threw, so the check avoids a second
            ' exception inside the handler. In that case Rows keeps whatever the previous call
            ' left.
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' Runs after the Try so the private connection is closed on both success and failure. With
        ' CloseConnection the reader's Close may already have closed it, and closing a
        ' SqlConnection again is harmless.
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Same flow as GetData but with FViewKonfirmasiSuratJalanAgenSK. IsKeyAvailable and the
    ''' own-connection path of Update both call it, and each call replaces Rows and
    ''' LastExecutionResult.
    ''' </summary>
    Public Function GetDataByKey() As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult

        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewKonfirmasiSuratJalanAgenSK

            Cmd.Connection.Open()
        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewKonfirmasiSuratJalanAgenSK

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
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Same flow as GetData with the filter spliced into the WHERE clause. For example, Filter
    ''' "NoSuratJalan = 'SJ1'" yields "... FROM [ViewKonfirmasiSuratJalanAgen] WHERE NoSuratJalan =
    ''' 'SJ1';". An empty filter leaves "WHERE ;", which the server rejects, so the result is
    ''' FAILED.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult

        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FViewKonfirmasiSuratJalanAgenSAF, Filter)

            Cmd.Connection.Open()
        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewKonfirmasiSuratJalanAgenSAF, Filter)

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
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Like GetDataFilter but caps the row count. NumberOfRows 5 with Filter "QtyPaket &gt; 0"
    ''' gives "SELECT TOP 5 ... WHERE QtyPaket &gt; 0;". A count of 0 gives TOP 0 and an EMPTY
    ''' result; a negative count is rejected by the server, giving FAILED.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult

        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FViewKonfirmasiSuratJalanAgenSAFTOPN, Filter, NumberOfRows)

            Cmd.Connection.Open()
        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewKonfirmasiSuratJalanAgenSAFTOPN, Filter, NumberOfRows)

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
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Every argument is Object, so callers may pass Nothing for any column, and it is sent as
    ''' DBNull.Value. The result is SUCCESS whenever no exception occurs, whether or not the
    ''' trailing SELECT finds rows; IsHasResult tells which.
    ''' </summary>
    Public Function Insert(ByVal pNoKonfirmasiSuratJalan As Object, ByVal pTglKonfirmasi As Object, ByVal pNoSuratJalan As Object, _
                            ByVal pTglSuratJalan As Object, ByVal pQtyPaket As Object, ByVal pCatatan As Object, _
                            ByVal pDestinationPoint As Object, ByVal pKodePerjalanan As Object, ByVal pNoPlatKendaraan As Object, _
                            ByVal pKodeAgen As Object, ByVal pNamaAgen As Object, ByVal pKodeAgenPembuatSJ As Object, _
                            ByVal pAgenPembuatSJ As Object, ByVal pKodeAgenPenerimaSJ As Object, ByVal pAgenPenerimaSJ As Object) As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult

        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewKonfirmasiSuratJalanAgenI

            Cmd.Connection.Open()
        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewKonfirmasiSuratJalanAgenI

        End If

        Try
            If SqlTransObj Is Nothing Then

                ' Each parameter is set by index right after its Add, so index n is the (n+1)th
                ' parameter added. Inserting or reordering an Add shifts every later index.
                Cmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                ' IIf evaluates both branches before choosing, which is harmless here because both
                ' are plain values. Nothing becomes DBNull.Value, so the column is stored as NULL.
                Cmd.Parameters(0).Value = IIf(pNoKonfirmasiSuratJalan Is Nothing, DBNull.Value, pNoKonfirmasiSuratJalan)
                Cmd.Parameters.Add("@pTglKonfirmasi", SqlDbType.DateTime)
                Cmd.Parameters(1).Value = IIf(pTglKonfirmasi Is Nothing, DBNull.Value, pTglKonfirmasi)
                Cmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
                Cmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
                Cmd.Parameters(3).Value = IIf(pTglSuratJalan Is Nothing, DBNull.Value, pTglSuratJalan)
                Cmd.Parameters.Add("@pQtyPaket", SqlDbType.Int)
                Cmd.Parameters(4).Value = IIf(pQtyPaket Is Nothing, DBNull.Value, pQtyPaket)
                Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = IIf(pCatatan Is Nothing, DBNull.Value, pCatatan)
                Cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(pNoPlatKendaraan Is Nothing, DBNull.Value, pNoPlatKendaraan)
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                Cmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(pNamaAgen Is Nothing, DBNull.Value, pNamaAgen)
                Cmd.Parameters.Add("@pKodeAgenPembuatSJ", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(pKodeAgenPembuatSJ Is Nothing, DBNull.Value, pKodeAgenPembuatSJ)
                Cmd.Parameters.Add("@pAgenPembuatSJ", SqlDbType.VarChar)
                Cmd.Parameters(12).Value = IIf(pAgenPembuatSJ Is Nothing, DBNull.Value, pAgenPembuatSJ)
                Cmd.Parameters.Add("@pKodeAgenPenerimaSJ", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = IIf(pKodeAgenPenerimaSJ Is Nothing, DBNull.Value, pKodeAgenPenerimaSJ)
                Cmd.Parameters.Add("@pAgenPenerimaSJ", SqlDbType.VarChar)
                Cmd.Parameters(14).Value = IIf(pAgenPenerimaSJ Is Nothing, DBNull.Value, pAgenPenerimaSJ)

                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                ' Clears the shared command's earlier parameters first. Leftovers would sit at the
                ' low indices, so the index-based assignments below would land on the wrong
                ' parameters.
                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pNoKonfirmasiSuratJalan Is Nothing, DBNull.Value, pNoKonfirmasiSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglKonfirmasi", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTglKonfirmasi Is Nothing, DBNull.Value, pTglKonfirmasi)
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
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pNamaAgen Is Nothing, DBNull.Value, pNamaAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPembuatSJ", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pKodeAgenPembuatSJ Is Nothing, DBNull.Value, pKodeAgenPembuatSJ)
                SqlTransObj.SqlCmd.Parameters.Add("@pAgenPembuatSJ", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pAgenPembuatSJ Is Nothing, DBNull.Value, pAgenPembuatSJ)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerimaSJ", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pKodeAgenPenerimaSJ Is Nothing, DBNull.Value, pKodeAgenPenerimaSJ)
                SqlTransObj.SqlCmd.Parameters.Add("@pAgenPenerimaSJ", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pAgenPenerimaSJ Is Nothing, DBNull.Value, pAgenPenerimaSJ)

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If


            ' Rows now holds what the trailing SELECT of the batch returned.
            Result.IsHasResult = AssignResult(Dr)

            Dr.Close()
            Dr = Nothing

            ' Unlike the reads, this makes no EMPTY check: a write that raised no exception counts
            ' as SUCCESS.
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
    ''' Runs the select-then-delete batch with no parameters. Rows ends up with the pre-delete
    ''' snapshot, and IsHasResult says whether that snapshot had rows.
    ''' </summary>
    Public Function DeleteByKey() As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult

        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewKonfirmasiSuratJalanAgenD

            Cmd.Connection.Open()
        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewKonfirmasiSuratJalanAgenD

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
    ''' Reads every row matching the caller's filter into Rows, and the same batch then deletes
    ''' them. For example, Filter "KodeAgen = 'A1'" snapshots and removes all rows with that code,
    ''' and SUCCESS is reported even when nothing matched.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult

        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FViewKonfirmasiSuratJalanAgenDF, Filter)

            Cmd.Connection.Open()
        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewKonfirmasiSuratJalanAgenDF, Filter)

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
    ''' Empties the target through TRUNCATE TABLE. Inside a SqlTrans it runs on that transaction;
    ''' otherwise it runs on its own connection as a single statement.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult

        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewKonfirmasiSuratJalanAgenT

            Cmd.Connection.Open()
        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewKonfirmasiSuratJalanAgenT

        End If

        Try
            If SqlTransObj Is Nothing Then

                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else


                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If


            ' TRUNCATE returns no result set, so AssignResult only clears Rows, and IsHasResult
            ' comes back False even on success.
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
    ''' Loads the row for editing into UpdateRow instead of Rows. Call it before changing UpdateRow
    ''' and calling Update, so the fields left untouched carry their current database values.
    ''' </summary>
    Public Function BeginUpdate() As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult

        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewKonfirmasiSuratJalanAgenSK

            Cmd.Connection.Open()
        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewKonfirmasiSuratJalanAgenSK

        End If

        Try
            If SqlTransObj Is Nothing Then

                Dr = Cmd.ExecuteReader(CommandBehaviour)

            Else


                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()

            End If
            ' Rows is cleared here and not refilled, so after BeginUpdate RowCount is 0 and Row
            ' throws; the data lives only in UpdateRow.
            Rows.Clear()
            ' Each row read overwrites the same UpdateRow, so with several rows the last one wins.
            ' With no rows, UpdateRow keeps its earlier values while the result is still SUCCESS.
            While Dr.Read
                ' Columns 0, 6, 7, 8, 10, 12 and 14 are copied without a DBNull check, so the code
                ' treats them as always present. The other columns map DBNull to Nothing, and
                ' QtyPaket maps it to 0.
                UpdateRow.NoKonfirmasiSuratJalan = Dr(0)
                UpdateRow.TglKonfirmasi = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
                UpdateRow.NoSuratJalan = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
                UpdateRow.TglSuratJalan = IIf(Dr.IsDBNull(3), Nothing, Dr(3))

                ' QtyPaket gets 0 instead of Nothing for a NULL, so a NULL and a real zero look
                ' the same in UpdateRow.
                If Dr.IsDBNull(4) Then
                    UpdateRow.QtyPaket = 0
                Else
                    UpdateRow.QtyPaket = Dr(4)
                End If
                UpdateRow.Catatan = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
                UpdateRow.DestinationPoint = Dr(6)
                UpdateRow.KodePerjalanan = Dr(7)
                UpdateRow.NoPlatKendaraan = Dr(8)
                UpdateRow.KodeAgen = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
                UpdateRow.NamaAgen = Dr(10)
                UpdateRow.KodeAgenPembuatSJ = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
                UpdateRow.AgenPembuatSJ = Dr(12)
                UpdateRow.KodeAgenPenerimaSJ = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
                UpdateRow.AgenPenerimaSJ = Dr(14)

            End While
            Dr.Close()
            Dr = Nothing


            ' There is no EMPTY result here: finding no row still reports SUCCESS, so confirm the
            ' row exists some other way before relying on UpdateRow.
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
    ''' Writes UpdateRow back through the UPDATE batch. Prepare it with BeginUpdate first and then
    ''' change the fields, so columns the caller did not touch are written with their current values
    ''' rather than stale or empty ones.
    ''' </summary>
    Public Function Update() As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult

        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewKonfirmasiSuratJalanAgenU

            Cmd.Connection.Open()
        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewKonfirmasiSuratJalanAgenU

        End If

        Try
            If SqlTransObj Is Nothing Then
                ' Only the own-connection path calls GetDataByKey here. That call uses its own
                ' connection and replaces Rows and LastExecutionResult, and its outcome is not
                ' checked before the update runs.
                Call GetDataByKey()
                Cmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                ' The key, DestinationPoint, KodePerjalanan, NoPlatKendaraan, NamaAgen,
                ' AgenPembuatSJ and AgenPenerimaSJ are bound as they are. They skip the
                ' Nothing-to-DBNull mapping the other fields get, so callers must give them
                ' values.
                Cmd.Parameters(0).Value = UpdateRow.NoKonfirmasiSuratJalan
                Cmd.Parameters.Add("@pTglKonfirmasi", SqlDbType.DateTime)
                Cmd.Parameters(1).Value = IIf(UpdateRow.TglKonfirmasi Is Nothing, DBNull.Value, UpdateRow.TglKonfirmasi)
                Cmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(UpdateRow.NoSuratJalan Is Nothing, DBNull.Value, UpdateRow.NoSuratJalan)
                Cmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
                Cmd.Parameters(3).Value = IIf(UpdateRow.TglSuratJalan Is Nothing, DBNull.Value, UpdateRow.TglSuratJalan)
                Cmd.Parameters.Add("@pQtyPaket", SqlDbType.Int)
                Cmd.Parameters(4).Value = IIf(CObj(UpdateRow.QtyPaket) Is Nothing, DBNull.Value, UpdateRow.QtyPaket)
                Cmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
                Cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = UpdateRow.DestinationPoint
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = UpdateRow.KodePerjalanan
                Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = UpdateRow.NoPlatKendaraan
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                Cmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = UpdateRow.NamaAgen
                Cmd.Parameters.Add("@pKodeAgenPembuatSJ", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(UpdateRow.KodeAgenPembuatSJ Is Nothing, DBNull.Value, UpdateRow.KodeAgenPembuatSJ)
                Cmd.Parameters.Add("@pAgenPembuatSJ", SqlDbType.VarChar)
                Cmd.Parameters(12).Value = UpdateRow.AgenPembuatSJ
                Cmd.Parameters.Add("@pKodeAgenPenerimaSJ", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = IIf(UpdateRow.KodeAgenPenerimaSJ Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerimaSJ)
                Cmd.Parameters.Add("@pAgenPenerimaSJ", SqlDbType.VarChar)
                Cmd.Parameters(14).Value = UpdateRow.AgenPenerimaSJ

                Dr = Cmd.ExecuteReader(CommandBehaviour)

            Else

                ' Same binding as the branch above, in the same index order, on the transaction's
                ' shared command after its old parameters are cleared.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = UpdateRow.NoKonfirmasiSuratJalan
                SqlTransObj.SqlCmd.Parameters.Add("@pTglKonfirmasi", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(UpdateRow.TglKonfirmasi Is Nothing, DBNull.Value, UpdateRow.TglKonfirmasi)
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
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = UpdateRow.NamaAgen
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

            ' Rows receives what the batch's trailing SELECT returns. SUCCESS below is set no
            ' matter how many rows the UPDATE touched.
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
    ''' Set-based update: SetValues is placed after SET as written, and Filter goes into both WHERE
    ''' clauses. No parameters are bound, so any literals must already be quoted in the text, e.g.
    ''' SetValues "[Catatan] = 'ok'".
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Result As ExecutionResult = New ExecutionResult

        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FViewKonfirmasiSuratJalanAgenUF, Filter, SetValues)

            Cmd.Connection.Open()
        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewKonfirmasiSuratJalanAgenUF, Filter, SetValues)

        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' The SELECT precedes the UPDATE in the batch, so these are the matching rows before
            ' SetValues was applied.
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
    ''' Sends every queued InsertRow to the view in one SqlBulkCopy write. Failures are reported as
    ''' FAILED with the message in MessageException rather than thrown.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult
        Try
            Dim DataTable As New DataTable("ViewKonfirmasiSuratJalanAgen")

            ' Columns are added without types, so they hold whatever RowArray supplies; values are
            ' converted to the destination column types when the server write happens.
            DataTable.Columns.Add("NoKonfirmasiSuratJalan")
            DataTable.Columns.Add("TglKonfirmasi")
            DataTable.Columns.Add("NoSuratJalan")
            DataTable.Columns.Add("TglSuratJalan")
            DataTable.Columns.Add("QtyPaket")
            DataTable.Columns.Add("Catatan")
            DataTable.Columns.Add("DestinationPoint")
            DataTable.Columns.Add("KodePerjalanan")
            DataTable.Columns.Add("NoPlatKendaraan")
            DataTable.Columns.Add("KodeAgen")
            DataTable.Columns.Add("NamaAgen")
            DataTable.Columns.Add("KodeAgenPembuatSJ")
            DataTable.Columns.Add("AgenPembuatSJ")
            DataTable.Columns.Add("KodeAgenPenerimaSJ")
            DataTable.Columns.Add("AgenPenerimaSJ")

            ' Without ColumnMappings, SqlBulkCopy matches columns by ordinal. Each RowArray must
            ' therefore list its 15 values in the destination's column order, since names are not
            ' used.
            For Each Row As ViewKonfirmasiSuratJalanAgenRow In InsertRow
                DataTable.Rows.Add(Row.RowArray)
            Next

            If SqlTransObj Is Nothing Then
                ' The Using blocks dispose the bulk copy and close the connection even when
                ' WriteToServer throws.
                Using Connection As New SqlConnection(ConnectionString)
                    Connection.Open()
                    Using BC As SqlBulkCopy = New SqlBulkCopy(Connection)
                        BC.DestinationTableName = "ViewKonfirmasiSuratJalanAgen"

                        BC.WriteToServer(DataTable)
                    End Using

                    DataTable.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Passing the SqlTrans connection and transaction makes the bulk write part of
                ' that transaction, so it commits or rolls back together with the other calls made
                ' through the same SqlTrans.
                Using BC As SqlBulkCopy = New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    BC.DestinationTableName = "ViewKonfirmasiSuratJalanAgen"

                    BC.WriteToServer(DataTable)
                End Using

                DataTable.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only after a write without an exception, so a failed bulk copy leaves
            ' InsertRow filled and the same rows can be retried.
            InsertRow.Clear()

        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Answers whether GetDataByKey returned any row, and as a side effect replaces Rows and
    ''' LastExecutionResult. Query errors are caught inside GetDataByKey and come back as a FAILED
    ''' result, so only exceptions escaping it, such as a failed connection open, reach the rethrow
    ''' below.
    ''' </summary>
    Public Function IsKeyAvailable() As Boolean
        Try
            If GetDataByKey.IsHasResult Then

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Public reader-to-Rows mapper shared by every method that returns data. It clears Rows, reads
    ''' all rows of the reader's current result set, and returns True when at least one row was
    ''' read. The caller keeps ownership of the reader and must close it.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear()
        ' Only the current result set is read and NextResult is never called, which is why each
        ' batch places its SELECT as the first statement that returns rows.
        While Dr.Read()
            ' A new row object per record, unlike BeginUpdate's single UpdateRow, so each entry in
            ' Rows is independent of the others.
            Dim Row As ViewKonfirmasiSuratJalanAgenRow = New ViewKonfirmasiSuratJalanAgenRow

            ' Ordinals follow the SELECT column order. NULL handling matches BeginUpdate: direct
            ' copies for the columns treated as always present, Nothing for the other NULLs, and 0
            ' for QtyPaket.
            Row.NoKonfirmasiSuratJalan = Dr(0)
            Row.TglKonfirmasi = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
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
            Row.KodeAgen = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            Row.NamaAgen = Dr(10)
            Row.KodeAgenPembuatSJ = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
            Row.AgenPembuatSJ = Dr(12)
            Row.KodeAgenPenerimaSJ = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
            Row.AgenPenerimaSJ = Dr(14)


            Rows.Add(Row)
        End While
        ' For example, a GetDataFilter that matches 3 rows gets True here and then SUCCESS, while
        ' 0 rows gives False and EMPTY.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
