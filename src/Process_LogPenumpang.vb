Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Collections.Generic

''' <summary>
''' Reads and writes rows of the Process_LogPenumpang table. It works either on a connection it
''' opens and closes on each call, or on a shared SqlTrans command and transaction chosen at
''' construction. Each query method sets the command text on that command, binds parameters by
''' index, runs a reader and passes it to AssignResult, which refills the shared Rows list; the
''' outcome is returned and also kept in LastExecutionResult. Updating by key takes two calls in
''' order: BeginUpdate loads the row into UpdateRow and remembers its key, the caller edits
''' UpdateRow, then Update writes it back. BulkInsert writes the rows staged in InsertRow in one
''' pass.
''' </summary>
Public Class Process_LogPenumpang
    ''' <summary>
    ''' Used only when SqlTransObj is Nothing; each call then opens a new SqlConnection built from
    ''' it.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader on the own-connection path only. With CloseConnection, closing the
    ''' reader also closes its connection. The transaction path ignores this value, so the shared
    ''' connection stays open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Replaced at the end of every database method with the same object that method returns.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Shared result buffer. AssignResult clears and refills it on each query, insert, delete,
    ''' update and truncate, so a later call discards the rows of an earlier one. BeginUpdate clears
    ''' it without refilling it.
    ''' </summary>
    Public Rows As New List(Of Process_LogPenumpangRow)
    ''' <summary>
    ''' Filled by BeginUpdate and read by Update; the caller edits its fields between the two calls.
    ''' </summary>
    Public UpdateRow As New Process_LogPenumpangRow
    ''' <summary>
    ''' Staging list for BulkInsert, emptied only after a successful bulk write.
    ''' </summary>
    Public InsertRow As New List(Of Process_LogPenumpangRow)
    ''' <summary>
    ''' Column name to display name pairs, rebuilt by PrepareNewColName before each table export.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' When set, every method runs on this object's shared SqlCmd instead of opening its own
    ''' connection, and closes or disposes nothing belonging to it.
    ''' </summary>
    Private SqlTransObj As SqlTrans

    ''' <summary>
    ''' Key of the row loaded by BeginUpdate. Update uses it in its WHERE clause and then moves it
    ''' to the row's new key.
    ''' </summary>
    Private pkKodeLog As String = Nothing

    ''' <summary>
    ''' Precondition: Rows must hold at least one row, since an empty list makes the index throw
    ''' ArgumentOutOfRangeException. After BeginUpdate, Rows is empty.
    ''' </summary>
    Public ReadOnly Property Row() As Process_LogPenumpangRow
        Get
            Return Rows(0)
        End Get
    End Property

    ''' <summary>
    ''' Reflects only the most recent call that filled Rows; BeginUpdate leaves it at zero.
    ''' </summary>
    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new typed DataTable from Rows on every read. Columns are added in the same order as
    ''' the SELECT lists, so each slot of r lines up with its column.
    ''' </summary>
    Public ReadOnly Property Process_LogPenumpangDataTable() As DataTable
        Get
            Dim Tbl As New Data.DataTable("Process_LogPenumpang")

            Tbl.Columns.Add("KodeLog", GetType(String))
            Tbl.Columns.Add("TanggalLog", GetType(DateTime))
            Tbl.Columns.Add("KodeAgen", GetType(String))
            Tbl.Columns.Add("KodeBus", GetType(String))
            Tbl.Columns.Add("KodePerjalanan", GetType(String))
            Tbl.Columns.Add("JumlahPenumpang", GetType(Integer))
            Tbl.Columns.Add("Asal", GetType(String))
            Tbl.Columns.Add("Tujuan", GetType(String))
            Tbl.Columns.Add("Note", GetType(String))
            Tbl.Columns.Add("Lintang", GetType(String))
            Tbl.Columns.Add("Bujur", GetType(String))
            Tbl.Columns.Add("CB", GetType(String))
            Tbl.Columns.Add("CO", GetType(DateTime))
            Tbl.Columns.Add("MB", GetType(String))
            Tbl.Columns.Add("MO", GetType(DateTime))

            For Each Row As Process_LogPenumpangRow In Rows
                ' An upper bound of 14 gives 15 slots, one per column added above.
                Dim r(14) As Object

                r(0) = Row.KodeLog
                r(1) = Row.TanggalLog
                r(2) = Row.KodeAgen
                r(3) = Row.KodeBus
                r(4) = Row.KodePerjalanan
                r(5) = Row.JumlahPenumpang
                r(6) = Row.Asal
                r(7) = Row.Tujuan
                r(8) = Row.Note
                r(9) = Row.Lintang
                r(10) = Row.Bujur
                r(11) = Row.CB
                r(12) = Row.CO
                r(13) = Row.MB
                r(14) = Row.MO

                Tbl.Rows.Add(r)
            Next

            ' Rebuilding the pairs here keeps the list filled even if PrepareNewColName was never
            ' called directly. The Clear inside it stops duplicates on repeated reads.
            PrepareNewColName()

            ' The table and the pair list are both handed to Common.ReplaceColumnName, and callers
            ' receive its return value rather than Tbl itself.
            Return Common.ReplaceColumnName(Tbl, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Pairs each column name with a spaced display name, for example "KodePerjalanan" with "Kode
    ''' Perjalanan". It clears the list first, so repeated calls leave exactly one pair per column.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()

        SubColNameList.Add(New SubsColName("KodeLog", "Kode Log"))
        SubColNameList.Add(New SubsColName("TanggalLog", "Tanggal Log"))
        SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
        SubColNameList.Add(New SubsColName("KodeBus", "Kode Bus"))
        SubColNameList.Add(New SubsColName("KodePerjalanan", "Kode Perjalanan"))
        SubColNameList.Add(New SubsColName("JumlahPenumpang", "Jumlah Penumpang"))
        SubColNameList.Add(New SubsColName("Asal", "Asal"))
        SubColNameList.Add(New SubsColName("Tujuan", "Tujuan"))
        SubColNameList.Add(New SubsColName("Note", "Note"))
        SubColNameList.Add(New SubsColName("Lintang", "Lintang"))
        SubColNameList.Add(New SubsColName("Bujur", "Bujur"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub

    ''' <summary>
    ''' Own-connection mode: SqlTransObj stays Nothing, so each method opens and closes a connection
    ''' built from this string.
    ''' </summary>
    Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode: commands reuse the SqlCmd of pSqlTransaction and so take part in whatever
    ''' transaction that object holds. The caller commits or rolls back.
    ''' </summary>
    Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' The column order here fixes the ordinals AssignResult reads (0 = KodeLog through 14 = MO);
    ''' every SELECT in this class keeps the same order.
    ''' </summary>
    Private FProcess_LogPenumpangSA As String = "SELECT [KodeLog], [TanggalLog], [KodeAgen], [KodeBus], [KodePerjalanan], [JumlahPenumpang], [Asal], [Tujuan], [Note], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_LogPenumpang];"

    ''' <summary>
    ''' Loads every row of the table into Rows. The result is EMPTY when nothing is read, SUCCESS
    ''' otherwise, and FAILED with the exception message if the read throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        ' Open sits outside the Try, so a failure to connect propagates to the caller and
        ' LastExecutionResult is left unchanged.
        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = Data.CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_LogPenumpangSA

            Cmd.Connection.Open()
        Else
            ' The shared command keeps the connection and transaction of SqlTransObj. Only text,
            ' type and timeout are replaced, overwriting whatever the previous call left there.
            With SqlTransObj
                .SqlCmd.CommandType = Data.CommandType.Text
                .SqlCmd.CommandTimeout = Common.CommandTimeout
                .SqlCmd.CommandText = FProcess_LogPenumpangSA
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clears parameters left on the shared command by an earlier method, so none of
                ' them is sent along with this parameterless text.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(Dr)

            ' The reader must be closed before another command runs on the same connection, which
            ' matters most on the shared transaction connection.
            Dr.Close()
            Dr = Nothing

            ' Status is decided from Rows rather than from the reader, so it matches what
            ' AssignResult stored.
            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' On failure, Rows may still hold the rows read before the exception, because
            ' AssignResult adds them one by one.
            If Dr IsNot Nothing Then Dr.Close()
            ' error here
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' Runs after both success and failure. In transaction mode the connection belongs to
        ' SqlTransObj and is left open.
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Also reused by BeginUpdate, which reads the same columns by the same ordinals.
    ''' </summary>
    Private FProcess_LogPenumpangSK As String = "SELECT [KodeLog], [TanggalLog], [KodeAgen], [KodeBus], [KodePerjalanan], [JumlahPenumpang], [Asal], [Tujuan], [Note], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_LogPenumpang] WHERE [KodeLog] = @pKodeLog;"

    ''' <summary>
    ''' Same flow as GetData with one VarChar parameter. IsHasResult tells whether the key matched
    ''' any row.
    ''' </summary>
    Public Function GetDataByKey(ByVal pKodeLog As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = Data.CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_LogPenumpangSK

            Cmd.Connection.Open()
        Else
            With SqlTransObj
                .SqlCmd.CommandType = Data.CommandType.Text
                .SqlCmd.CommandTimeout = Common.CommandTimeout
                .SqlCmd.CommandText = FProcess_LogPenumpangSK
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' Parameters are addressed by index, so index 0 is the one just added. The same
                ' pattern in the other methods relies on the Add order matching the indexes used.
                Cmd.Parameters.Add("@pKodeLog", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeLog

                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLog", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeLog

                Dr = SqlTransObj.SqlCmd.ExecuteReader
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
            ' error here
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
    ''' {0} receives the caller's condition as raw SQL text without a WHERE prefix, for example
    ''' "JumlahPenumpang &gt; 10".
    ''' </summary>
    Private FProcess_LogPenumpangSAF As String = "SELECT [KodeLog], [TanggalLog], [KodeAgen], [KodeBus], [KodePerjalanan], [JumlahPenumpang], [Asal], [Tujuan], [Note], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_LogPenumpang] WHERE {0};"

    ''' <summary>
    ''' Filter must be a complete T-SQL condition. It is inserted into the statement as is, so it
    ''' must use the table's column names.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = Data.CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FProcess_LogPenumpangSAF, Filter)

            Cmd.Connection.Open()
        Else
            With SqlTransObj
                .SqlCmd.CommandType = Data.CommandType.Text
                .SqlCmd.CommandTimeout = Common.CommandTimeout
                .SqlCmd.CommandText = String.Format(FProcess_LogPenumpangSAF, Filter)
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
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
            ' error here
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
    ''' {0} is the condition and {1} the row count, matching the argument order of String.Format
    ''' below.
    ''' </summary>
    Private FProcess_LogPenumpangSAFTOPN As String = "SELECT TOP {1} [KodeLog], [TanggalLog], [KodeAgen], [KodeBus], [KodePerjalanan], [JumlahPenumpang], [Asal], [Tujuan], [Note], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_LogPenumpang] WHERE {0};"

    ''' <summary>
    ''' Example: ("JumlahPenumpang &gt; 10", 5) produces "SELECT TOP 5 [KodeLog], ... WHERE
    ''' JumlahPenumpang &gt; 10;". No ORDER BY is added, so the server decides which rows make up
    ''' the top N.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = Data.CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FProcess_LogPenumpangSAFTOPN, Filter, NumberOfRows)

            Cmd.Connection.Open()
        Else
            With SqlTransObj
                .SqlCmd.CommandType = Data.CommandType.Text
                .SqlCmd.CommandTimeout = Common.CommandTimeout
                .SqlCmd.CommandText = String.Format(FProcess_LogPenumpangSAFTOPN, Filter, NumberOfRows)
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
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
            ' error here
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
    ''' The trailing SELECT reads the new row back by its key in the same batch, so after success
    ''' Rows holds the stored values.
    ''' </summary>
    Private FProcess_LogPenumpangI As String = "INSERT INTO [Process_LogPenumpang] ([KodeLog], [TanggalLog], [KodeAgen], [KodeBus], [KodePerjalanan], [JumlahPenumpang], [Asal], [Tujuan], [Note], [Lintang], [Bujur], [CB], [CO], [MB], [MO]) VALUES (@pKodeLog, @pTanggalLog, @pKodeAgen, @pKodeBus, @pKodePerjalanan, @pJumlahPenumpang, @pAsal, @pTujuan, @pNote, @pLintang, @pBujur, @pCB, @pCO, @pMB, @pMO); SELECT [KodeLog], [TanggalLog], [KodeAgen], [KodeBus], [KodePerjalanan], [JumlahPenumpang], [Asal], [Tujuan], [Note], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_LogPenumpang] WHERE [KodeLog] = @pKodeLog;"

    ''' <summary>
    ''' Every argument is Object so callers can pass Nothing, which becomes DBNull.Value and is
    ''' stored as NULL. The result is SUCCESS whenever no exception occurs, whether or not the
    ''' read-back found the row.
    ''' </summary>
    Public Function Insert(ByVal pKodeLog As Object, ByVal pTanggalLog As Object, ByVal pKodeAgen As Object, ByVal pKodeBus As Object, ByVal pKodePerjalanan As Object, ByVal pJumlahPenumpang As Object, ByVal pAsal As Object, ByVal pTujuan As Object, ByVal pNote As Object, ByVal pLintang As Object, ByVal pBujur As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = Data.CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_LogPenumpangI

            Cmd.Connection.Open()
        Else
            With SqlTransObj
                .SqlCmd.CommandType = Data.CommandType.Text
                .SqlCmd.CommandTimeout = Common.CommandTimeout
                .SqlCmd.CommandText = FProcess_LogPenumpangI
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pKodeLog", SqlDbType.VarChar)
                ' IIf evaluates both branches and returns Object, which SqlParameter.Value accepts
                ' in either case.
                Cmd.Parameters(0).Value = IIf(pKodeLog Is Nothing, DBNull.Value, pKodeLog)
                Cmd.Parameters.Add("@pTanggalLog", SqlDbType.DateTime)
                Cmd.Parameters(1).Value = IIf(pTanggalLog Is Nothing, DBNull.Value, pTanggalLog)
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                Cmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(pKodeBus Is Nothing, DBNull.Value, pKodeBus)
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                Cmd.Parameters.Add("@pJumlahPenumpang", SqlDbType.Int)
                Cmd.Parameters(5).Value = IIf(pJumlahPenumpang Is Nothing, DBNull.Value, pJumlahPenumpang)
                Cmd.Parameters.Add("@pAsal", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(pAsal Is Nothing, DBNull.Value, pAsal)
                Cmd.Parameters.Add("@pTujuan", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(pTujuan Is Nothing, DBNull.Value, pTujuan)
                Cmd.Parameters.Add("@pNote", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(pNote Is Nothing, DBNull.Value, pNote)
                Cmd.Parameters.Add("@pLintang", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(pLintang Is Nothing, DBNull.Value, pLintang)
                Cmd.Parameters.Add("@pBujur", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(pBujur Is Nothing, DBNull.Value, pBujur)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(12).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(14).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)

                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLog", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeLog Is Nothing, DBNull.Value, pKodeLog)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalLog", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTanggalLog Is Nothing, DBNull.Value, pTanggalLog)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pKodeBus Is Nothing, DBNull.Value, pKodeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pJumlahPenumpang", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pJumlahPenumpang Is Nothing, DBNull.Value, pJumlahPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pAsal", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pAsal Is Nothing, DBNull.Value, pAsal)
                SqlTransObj.SqlCmd.Parameters.Add("@pTujuan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pTujuan Is Nothing, DBNull.Value, pTujuan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNote", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pNote Is Nothing, DBNull.Value, pNote)
                SqlTransObj.SqlCmd.Parameters.Add("@pLintang", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pLintang Is Nothing, DBNull.Value, pLintang)
                SqlTransObj.SqlCmd.Parameters.Add("@pBujur", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pBujur Is Nothing, DBNull.Value, pBujur)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)

                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Rows receives the inserted row read back by key, and IsHasResult is True when that
            ' read found it.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ' error here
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
    ''' The SELECT comes first so that Rows captures the matching rows as they were before the
    ''' DELETE removes them.
    ''' </summary>
    Private FProcess_LogPenumpangD As String = "SELECT [KodeLog], [TanggalLog], [KodeAgen], [KodeBus], [KodePerjalanan], [JumlahPenumpang], [Asal], [Tujuan], [Note], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_LogPenumpang] WHERE [KodeLog] = @pKodeLog; DELETE FROM [Process_LogPenumpang] WHERE [KodeLog] = @pKodeLog;"

    ''' <summary>
    ''' SUCCESS does not mean a row was removed. IsHasResult and RowCount reflect the rows that
    ''' matched the key before deletion.
    ''' </summary>
    Public Function DeleteByKey(ByVal pKodeLog As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = Data.CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_LogPenumpangD

            Cmd.Connection.Open()
        Else
            With SqlTransObj
                .SqlCmd.CommandType = Data.CommandType.Text
                .SqlCmd.CommandTimeout = Common.CommandTimeout
                .SqlCmd.CommandText = FProcess_LogPenumpangD
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pKodeLog", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeLog

                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLog", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeLog

                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ' error here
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
    ''' {0} appears twice, so the same condition drives both the snapshot and the deletion.
    ''' </summary>
    Private FProcess_LogPenumpangDF As String = "SELECT [KodeLog], [TanggalLog], [KodeAgen], [KodeBus], [KodePerjalanan], [JumlahPenumpang], [Asal], [Tujuan], [Note], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_LogPenumpang] WHERE {0}; DELETE FROM [Process_LogPenumpang] WHERE {0};"

    ''' <summary>
    ''' Example: DeleteFilter("[KodeBus] = 'B1'") puts the rows for that bus into Rows and then
    ''' deletes them. A condition true for every row empties the table.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = Data.CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FProcess_LogPenumpangDF, Filter)

            Cmd.Connection.Open()
        Else
            With SqlTransObj
                .SqlCmd.CommandType = Data.CommandType.Text
                .SqlCmd.CommandTimeout = Common.CommandTimeout
                .SqlCmd.CommandText = String.Format(FProcess_LogPenumpangDF, Filter)
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ' error here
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
    ''' This statement produces no result set, so AssignResult reads nothing, Rows ends empty and
    ''' IsHasResult is False even on SUCCESS.
    ''' </summary>
    Private FProcess_LogPenumpangT As String = "TRUNCATE TABLE [Process_LogPenumpang];"

    ''' <summary>
    ''' Removes all rows of the table. In transaction mode it runs inside the transaction of
    ''' SqlTransObj.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = Data.CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_LogPenumpangT

            Cmd.Connection.Open()
        Else
            With SqlTransObj
                .SqlCmd.CommandType = Data.CommandType.Text
                .SqlCmd.CommandTimeout = Common.CommandTimeout
                .SqlCmd.CommandText = FProcess_LogPenumpangT
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ' error here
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

    Private FProcess_LogPenumpangU As String = "UPDATE [Process_LogPenumpang] SET [KodeLog] = @ppkKodeLog, [TanggalLog] = @pTanggalLog, [KodeAgen] = @pKodeAgen, [KodeBus] = @pKodeBus, [KodePerjalanan] = @pKodePerjalanan, [JumlahPenumpang] = @pJumlahPenumpang, [Asal] = @pAsal, [Tujuan] = @pTujuan, [Note] = @pNote, [Lintang] = @pLintang, [Bujur] = @pBujur, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [KodeLog] = @pkKodeLog; SELECT [KodeLog], [TanggalLog], [KodeAgen], [KodeBus], [KodePerjalanan], [JumlahPenumpang], [Asal], [Tujuan], [Note], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_LogPenumpang] WHERE [KodeLog] = @ppkKodeLog;"

    ''' <summary>
    ''' First half of the edit cycle: stores the key, then reads the row into a fresh UpdateRow. The
    ''' result is EMPTY when nothing matched and SUCCESS when a row was read; IsHasResult is not set
    ''' here.
    ''' </summary>
    Public Function BeginUpdate(ByVal pKodeLog As String) As ExecutionResult
        ' Stored before the lookup, so the key is kept even when the row is not found or the read
        ' fails.
        pkKodeLog = pKodeLog
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = Data.CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_LogPenumpangSK

            Cmd.Connection.Open()
        Else
            With SqlTransObj
                .SqlCmd.CommandType = Data.CommandType.Text
                .SqlCmd.CommandTimeout = Common.CommandTimeout
                .SqlCmd.CommandText = FProcess_LogPenumpangSK
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pKodeLog", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeLog

                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLog", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeLog

                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Rows is cleared and not refilled, so Row and RowCount report nothing until another
            ' query runs.
            Rows.Clear()
            UpdateRow = New Process_LogPenumpangRow
            Result.Result = RESULTTYPE.EMPTY

            ' The same UpdateRow object is overwritten on each pass, so if several rows matched,
            ' the last one read wins.
            While Dr.Read()
                ' KodeLog, TanggalLog, KodeAgen, KodeBus, CB and CO are cast without an IsDBNull
                ' check, so a NULL in any of them throws and the call ends as FAILED.
                UpdateRow.KodeLog = CType(Dr(0), String)
                UpdateRow.TanggalLog = CType(Dr(1), DateTime?)
                UpdateRow.KodeAgen = CType(Dr(2), String)
                UpdateRow.KodeBus = CType(Dr(3), String)
                UpdateRow.KodePerjalanan = CStr(IIf(Dr.IsDBNull(4), Nothing, Dr(4)))
                ' Tested separately because the Integer cast needs the DBNull check before it.
                If Dr.IsDBNull(5) Then
                    UpdateRow.JumlahPenumpang = Nothing
                Else
                    UpdateRow.JumlahPenumpang = CType(Dr(5), Integer)
                End If
                UpdateRow.Asal = CStr(IIf(Dr.IsDBNull(6), Nothing, Dr(6)))
                UpdateRow.Tujuan = CStr(IIf(Dr.IsDBNull(7), Nothing, Dr(7)))
                UpdateRow.Note = CStr(IIf(Dr.IsDBNull(8), Nothing, Dr(8)))
                UpdateRow.Lintang = CStr(IIf(Dr.IsDBNull(9), Nothing, Dr(9)))
                UpdateRow.Bujur = CStr(IIf(Dr.IsDBNull(10), Nothing, Dr(10)))
                UpdateRow.CB = CType(Dr(11), String)
                UpdateRow.CO = CType(Dr(12), DateTime?)
                UpdateRow.MB = CStr(IIf(Dr.IsDBNull(13), Nothing, Dr(13)))
                ' IIf returns Object, so the null case becomes Nothing before the cast to
                ' DateTime?.
                UpdateRow.MO = CType(IIf(Dr.IsDBNull(14), Nothing, Dr(14)), DateTime?)
                Result.Result = RESULTTYPE.SUCCESS

            End While

            Dr.Close()
            Dr = Nothing

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ' error here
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
    ''' Second half of the edit cycle: writes every field of UpdateRow back to the row keyed by
    ''' pkKodeLog, then reads that row back into Rows.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' With no stored key it returns a new ExecutionResult without touching the database, and
        ' LastExecutionResult is not updated.
        If pkKodeLog = Nothing Then Return New ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = Data.CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_LogPenumpangU

            Cmd.Connection.Open()
        Else
            With SqlTransObj
                .SqlCmd.CommandType = Data.CommandType.Text
                .SqlCmd.CommandTimeout = Common.CommandTimeout
                .SqlCmd.CommandText = FProcess_LogPenumpangU
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' Runs a separate read on its own connection. It replaces Rows and
                ' LastExecutionResult but not UpdateRow, and its outcome does not change this
                ' call. The transaction branch makes no such call.
                GetDataByKey(pkKodeLog)

                ' Index 0 holds the original key and index 1 the new one. The remaining fields
                ' follow in SELECT order up to index 15 for MO.
                Cmd.Parameters.Add("@pkKodeLog", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pkKodeLog
                Cmd.Parameters.Add("@ppkKodeLog", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = UpdateRow.KodeLog
                Cmd.Parameters.Add("@pTanggalLog", SqlDbType.DateTime)
                ' TanggalLog, KodeAgen, KodeBus, CB and CO are passed without a DBNull mapping,
                ' matching the columns BeginUpdate reads without a null check.
                Cmd.Parameters(2).Value = UpdateRow.TanggalLog
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = UpdateRow.KodeAgen
                Cmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = UpdateRow.KodeBus
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = IIf(UpdateRow.KodePerjalanan Is Nothing, DBNull.Value, UpdateRow.KodePerjalanan)
                Cmd.Parameters.Add("@pJumlahPenumpang", SqlDbType.Int)
                Cmd.Parameters(6).Value = IIf(UpdateRow.JumlahPenumpang Is Nothing, DBNull.Value, UpdateRow.JumlahPenumpang)
                Cmd.Parameters.Add("@pAsal", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(UpdateRow.Asal Is Nothing, DBNull.Value, UpdateRow.Asal)
                Cmd.Parameters.Add("@pTujuan", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(UpdateRow.Tujuan Is Nothing, DBNull.Value, UpdateRow.Tujuan)
                Cmd.Parameters.Add("@pNote", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(UpdateRow.Note Is Nothing, DBNull.Value, UpdateRow.Note)
                Cmd.Parameters.Add("@pLintang", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(UpdateRow.Lintang Is Nothing, DBNull.Value, UpdateRow.Lintang)
                Cmd.Parameters.Add("@pBujur", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(UpdateRow.Bujur Is Nothing, DBNull.Value, UpdateRow.Bujur)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(12).Value = UpdateRow.CB
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(13).Value = UpdateRow.CO
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(14).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(15).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)

                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeLog", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeLog
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeLog", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeLog
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalLog", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.TanggalLog
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.KodeAgen
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.KodeBus
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.KodePerjalanan Is Nothing, DBNull.Value, UpdateRow.KodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pJumlahPenumpang", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.JumlahPenumpang Is Nothing, DBNull.Value, UpdateRow.JumlahPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pAsal", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Asal Is Nothing, DBNull.Value, UpdateRow.Asal)
                SqlTransObj.SqlCmd.Parameters.Add("@pTujuan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.Tujuan Is Nothing, DBNull.Value, UpdateRow.Tujuan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNote", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.Note Is Nothing, DBNull.Value, UpdateRow.Note)
                SqlTransObj.SqlCmd.Parameters.Add("@pLintang", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.Lintang Is Nothing, DBNull.Value, UpdateRow.Lintang)
                SqlTransObj.SqlCmd.Parameters.Add("@pBujur", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.Bujur Is Nothing, DBNull.Value, UpdateRow.Bujur)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(13).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)

                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' The trailing SELECT runs under the new key, so Rows holds the row as it now stands.
            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' Moves the stored key to the new one, so a further Update after renaming still
            ' targets the same row. Example: BeginUpdate("L1"), then UpdateRow.KodeLog = "L2";
            ' Update matches 'L1', writes 'L2', reads 'L2' back and stores "L2".
            pkKodeLog = UpdateRow.KodeLog

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ' error here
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
    ''' The SELECT runs before the UPDATE, so Rows holds the matching rows with their old values.
    ''' {1} is a raw SET list such as "[Note] = 'x'".
    ''' </summary>
    Private FProcess_LogPenumpangUF As String = "SELECT [KodeLog], [TanggalLog], [KodeAgen], [KodeBus], [KodePerjalanan], [JumlahPenumpang], [Asal], [Tujuan], [Note], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_LogPenumpang] WHERE {0}; UPDATE [Process_LogPenumpang] SET {1} WHERE {0};"

    ''' <summary>
    ''' Example: UpdateFilter("[KodeBus] = 'B1'", "[Note] = 'x'") selects and then updates the rows
    ''' for that bus. SUCCESS does not say how many rows changed; RowCount gives how many matched
    ''' before the change.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = Data.CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FProcess_LogPenumpangUF, Filter, SetValues)

            Cmd.Connection.Open()
        Else
            With SqlTransObj
                .SqlCmd.CommandType = Data.CommandType.Text
                .SqlCmd.CommandTimeout = Common.CommandTimeout
                .SqlCmd.CommandText = String.Format(FProcess_LogPenumpangUF, Filter, SetValues)
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            Result.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ' error here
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
    ''' Unlike the other methods, it neither reads back nor touches Rows; it writes every row staged
    ''' in InsertRow.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult

        Try
            Dim Tbl As New DataTable("Process_LogPenumpang")

            ' Added without a type, so each column takes the default String type.
            Tbl.Columns.Add("KodeLog")
            Tbl.Columns.Add("TanggalLog")
            Tbl.Columns.Add("KodeAgen")
            Tbl.Columns.Add("KodeBus")
            Tbl.Columns.Add("KodePerjalanan")
            Tbl.Columns.Add("JumlahPenumpang")
            Tbl.Columns.Add("Asal")
            Tbl.Columns.Add("Tujuan")
            Tbl.Columns.Add("Note")
            Tbl.Columns.Add("Lintang")
            Tbl.Columns.Add("Bujur")
            Tbl.Columns.Add("CB")
            Tbl.Columns.Add("CO")
            Tbl.Columns.Add("MB")
            Tbl.Columns.Add("MO")

            ' Row.RowArray must list its values in this same column order.
            For Each Row As Process_LogPenumpangRow In InsertRow
                Tbl.Rows.Add(Row.RowArray)
            Next

            If SqlTransObj Is Nothing Then
                Using SqlConn As New SqlConnection(ConnectionString)
                    SqlConn.Open()
                    ' With no column mappings, SqlBulkCopy matches columns by ordinal, so this
                    ' column order must match the destination table's column order.
                    Using s As New SqlClient.SqlBulkCopy(SqlConn)
                        s.DestinationTableName = "Process_LogPenumpang"
                        s.WriteToServer(Tbl)
                    End Using
                    Tbl.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Passing SqlTrn makes the copy part of the caller's transaction on SqlCon.
                Using s = New SqlClient.SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    s.DestinationTableName = "Process_LogPenumpang"
                    s.WriteToServer(Tbl)
                End Using
                Tbl.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only after the write succeeds. On failure, InsertRow keeps its rows.
            InsertRow.Clear()

        Catch ex As Exception
            ' BulkInsert opens its connection inside the Try, so unlike the other methods,
            ' connection failures are reported as FAILED rather than thrown.
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Returns True when the key already exists in the table, that is, when GetDataByKey found a
    ''' row. As a side effect it replaces Rows and LastExecutionResult.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pKodeLog As String) As Boolean
        Try
            If GetDataByKey(pKodeLog).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Rethrows unchanged. GetDataByKey catches its own query errors, so what reaches this
            ' point comes from outside its Try, such as a failed connection Open.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shared by every reading method: clears Rows, then adds one row object per reader row using
    ''' the fixed ordinals 0 to 14, which must match the SELECT column order. Only the first result
    ''' set is read. Returns True when at least one row was read.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read
            Dim Process_LogPenumpang As New Process_LogPenumpangRow

            ' Columns read with plain casts here (0 to 3, 11 and 12) must not be NULL; a NULL
            ' throws, and the calling method records FAILED.
            Process_LogPenumpang.KodeLog = CType(Dr(0), String)
            Process_LogPenumpang.TanggalLog = CType(Dr(1), DateTime?)
            Process_LogPenumpang.KodeAgen = CType(Dr(2), String)
            Process_LogPenumpang.KodeBus = CType(Dr(3), String)
            ' Nullable text columns go through IIf, so NULL becomes Nothing instead of failing the
            ' cast.
            Process_LogPenumpang.KodePerjalanan = CStr(IIf(Dr.IsDBNull(4), Nothing, Dr(4)))
            If Dr.IsDBNull(5) Then
                Process_LogPenumpang.JumlahPenumpang = Nothing
            Else
                Process_LogPenumpang.JumlahPenumpang = CType(Dr(5), Integer)
            End If
            Process_LogPenumpang.Asal = CStr(IIf(Dr.IsDBNull(6), Nothing, Dr(6)))
            Process_LogPenumpang.Tujuan = CStr(IIf(Dr.IsDBNull(7), Nothing, Dr(7)))
            Process_LogPenumpang.Note = CStr(IIf(Dr.IsDBNull(8), Nothing, Dr(8)))
            Process_LogPenumpang.Lintang = CStr(IIf(Dr.IsDBNull(9), Nothing, Dr(9)))
            Process_LogPenumpang.Bujur = CStr(IIf(Dr.IsDBNull(10), Nothing, Dr(10)))
            Process_LogPenumpang.CB = CType(Dr(11), String)
            Process_LogPenumpang.CO = CType(Dr(12), DateTime?)
            Process_LogPenumpang.MB = CStr(IIf(Dr.IsDBNull(13), Nothing, Dr(13)))
            Process_LogPenumpang.MO = CType(IIf(Dr.IsDBNull(14), Nothing, Dr(14)), DateTime?)

            Rows.Add(Process_LogPenumpang)
        End While

        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
