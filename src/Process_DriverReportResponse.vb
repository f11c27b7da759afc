Imports System.Data.SqlClient

''' <summary>
''' Reads and writes rows of the Process_DriverReportResponse SQL Server table and keeps the results
''' in memory as Process_DriverReportResponseRow objects. Each operation builds its command in one
''' of two ways: on a new connection from ConnectionString, or on the shared command of the SqlTrans
''' passed to the constructor. It runs the command through ExecuteReader and hands the reader to
''' AssignResult, which refills Rows from the first result set, then stores the outcome in
''' LastExecutionResult and returns it. Because Insert, Update, DeleteByKey, DeleteFilter and
''' UpdateFilter each include a SELECT, the affected rows are left in Rows afterwards. A single-row
''' edit is a two-step sequence: BeginUpdate records the key and loads UpdateRow for the caller to
''' change, then Update writes it back. BulkInsert sends the rows staged in InsertRow in one
''' SqlBulkCopy pass.
''' </summary>
Public Class Process_DriverReportResponse

    ''' <summary>
    ''' Used only when no SqlTrans was supplied; every method then opens its own SqlConnection with
    ''' this string and closes it before returning.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Applied only to readers on a per-call connection. With CloseConnection, closing the reader
    ''' also closes that connection, before the explicit Close and Dispose at the end of each method
    ''' run. Readers on the SqlTrans command ignore this value.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Each database method replaces this with the ExecutionResult it returns, so the outcome of
    ''' the latest call can be read again later. IsKeyAvailable updates it indirectly through
    ''' GetDataByKey.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    Public ReadOnly Property Row() As Process_DriverReportResponseRow
        Get
            ' Returns the first loaded row. If Rows is empty, for example after an EMPTY or FAILED
            ' result or right after BeginUpdate, List indexing throws ArgumentOutOfRangeException.
            Return Rows(0)
        End Get
    End Property

    ''' <summary>
    ''' Holds the result of the most recent call that went through AssignResult. Each such call
    ''' clears it first, so results never accumulate across calls.
    ''' </summary>
    Public Rows As New List(Of Process_DriverReportResponseRow)
    ''' <summary>
    ''' The row being edited. BeginUpdate replaces it with the stored values, the caller changes its
    ''' fields, and Update sends every field back, including KodeRespon, which may become a new key.
    ''' </summary>
    Public UpdateRow As New Process_DriverReportResponseRow
    ''' <summary>
    ''' Rows staged for BulkInsert. The list is cleared only after a successful copy, so after a
    ''' failure the same rows are still present for a retry.
    ''' </summary>
    Public InsertRow As New List(Of Process_DriverReportResponseRow)
    ''' <summary>
    ''' Pairs of column name and display header, rebuilt by PrepareNewColName each time the
    ''' DataTable property is read.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' When set, every command runs on SqlTransObj.SqlCmd and is never closed or disposed here; the
    ''' owner of the SqlTrans controls the connection and its transaction.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Key of the row loaded by BeginUpdate. Update uses it in its WHERE clause and moves it to the
    ''' new KodeRespon after a successful write.
    ''' </summary>
    Private pkKodeRespon As String = Nothing

    Public ReadOnly Property RowCount() As Int32
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new typed table on every read, one DataRow per entry in Rows. Column order must
    ''' match the NewRow indexes below. The result then passes through Common.ReplaceColumnName with
    ''' the header pairs, so a column named "KodeRespon" is paired with the header "Kode Respon".
    ''' </summary>
    Public ReadOnly Property Process_DriverReportResponseDataTable() As DataTable
        Get
            Dim Dt As New DataTable("Process_DriverReportResponse")
            Dt.Columns.Add("KodeRespon", GetType(String))
            Dt.Columns.Add("TanggalRespon", GetType(Date))
            Dt.Columns.Add("KodeLaporan", GetType(String))
            Dt.Columns.Add("UraianRespon", GetType(String))
            Dt.Columns.Add("Biaya", GetType(Decimal))
            Dt.Columns.Add("CB", GetType(String))
            Dt.Columns.Add("CO", GetType(Date))
            Dt.Columns.Add("MB", GetType(String))
            Dt.Columns.Add("MO", GetType(Date))
            For Each R As Process_DriverReportResponseRow In Rows
                ' Dim NewRow(8) creates nine slots, indexes 0 to 8, one per column added above, in
                ' the same order.
                Dim NewRow(8) As Object
                NewRow(0) = R.KodeRespon
                NewRow(1) = R.TanggalRespon
                NewRow(2) = R.KodeLaporan
                NewRow(3) = R.UraianRespon
                NewRow(4) = R.Biaya
                NewRow(5) = R.CB
                NewRow(6) = R.CO
                NewRow(7) = R.MB
                NewRow(8) = R.MO
                Dt.Rows.Add(NewRow)
            Next
            ' The header list is refilled here rather than once in the constructor, so each read
            ' starts from the same nine pairs.
            PrepareNewColName()
            Return Common.ReplaceColumnName(Dt, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Clears the list first, so repeated calls keep exactly nine pairs instead of adding
    ''' duplicates.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodeRespon", "Kode Respon"))
        SubColNameList.Add(New SubsColName("TanggalRespon", "Tanggal Respon"))
        SubColNameList.Add(New SubsColName("KodeLaporan", "Kode Laporan"))
        SubColNameList.Add(New SubsColName("UraianRespon", "Uraian Respon"))
        SubColNameList.Add(New SubsColName("Biaya", "Biaya"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub

    ''' <summary>
    ''' Per-call connection mode: SqlTransObj stays Nothing, which sends every method down its
    ''' own-connection branch.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode: ConnectionString stays empty, and every command reuses
    ''' pSqlTransaction.SqlCmd, so all calls share its connection and transaction.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Returns the whole table. GetData sets Result to EMPTY when no rows come back and to SUCCESS
    ''' otherwise.
    ''' </summary>
    Private FProcess_DriverReportResponseSA As String = "SELECT [KodeRespon], [TanggalRespon], [KodeLaporan], [UraianRespon], [Biaya], [CB], [CO], [MB], [MO] FROM [Process_DriverReportResponse];"
    Public Function GetData() As ExecutionResult
        Dim ReturnData As New ExecutionResult
        Dim ReadCommand As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        ' On a per-call connection, Open runs before the Try block, so a connection failure
        ' reaches the caller as an exception instead of a FAILED result.
        If SqlTransObj Is Nothing Then
            ReadCommand = New SqlCommand
            ReadCommand.Connection = New SqlConnection(ConnectionString)
            ReadCommand.CommandType = CommandType.Text
            ReadCommand.CommandTimeout = Common.CommandTimeout
            ReadCommand.CommandText = FProcess_DriverReportResponseSA
            ReadCommand.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DriverReportResponseSA
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = ReadCommand.ExecuteReader(CommandBehaviour)
            Else
                ' The SqlTrans command is shared between calls, so parameters left by an earlier
                ' keyed call are removed before this query runs.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult refills Rows and returns True when at least one row was read; that
            ' value becomes IsHasResult.
            ReturnData.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ReturnData.Result = RESULTTYPE.EMPTY
            Else
                ReturnData.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ReturnData.MessageException = ex.Message
            ReturnData.Result = RESULTTYPE.FAILED
        End Try
        ' Only the per-call connection is closed here; in transaction mode the connection must
        ' stay open for the owner's later commands.
        If SqlTransObj Is Nothing Then
            ReadCommand.Connection.Close()
            ReadCommand.Dispose()
        End If
        LastExecutionResult = ReturnData
        Return ReturnData
    End Function

    ''' <summary>
    ''' Key lookup. The same statement is reused by BeginUpdate, and GetDataByKey is called from
    ''' Update and IsKeyAvailable.
    ''' </summary>
    Private FProcess_DriverReportResponseSK As String = "SELECT [KodeRespon], [TanggalRespon], [KodeLaporan], [UraianRespon], [Biaya], [CB], [CO], [MB], [MO] FROM [Process_DriverReportResponse] WHERE [KodeRespon] = @pKodeRespon;"
    Public Function GetDataByKey(ByVal pKodeRespon As String) As ExecutionResult
        Dim ReturnData As New ExecutionResult
        Dim ReadCommand As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            ReadCommand = New SqlCommand
            ReadCommand.Connection = New SqlConnection(ConnectionString)
            ReadCommand.CommandType = CommandType.Text
            ReadCommand.CommandTimeout = Common.CommandTimeout
            ReadCommand.CommandText = FProcess_DriverReportResponseSK
            ReadCommand.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DriverReportResponseSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' The key is bound as a VarChar parameter rather than written into the SQL text.
                ReadCommand.Parameters.Add("@pKodeRespon", SqlDbType.VarChar)
                ReadCommand.Parameters(0).Value = pKodeRespon
                Dr = ReadCommand.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRespon", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRespon
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ReturnData.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ReturnData.Result = RESULTTYPE.EMPTY
            Else
                ReturnData.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ReturnData.MessageException = ex.Message
            ReturnData.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            ReadCommand.Connection.Close()
            ReadCommand.Dispose()
        End If
        LastExecutionResult = ReturnData
        Return ReturnData
    End Function

    ''' <summary>
    ''' {0} is filled verbatim with the caller's Filter, so the filter must be a complete T-SQL
    ''' condition, such as "[KodeLaporan] = 'A1'", with any quoting done by the caller.
    ''' </summary>
    Private FProcess_DriverReportResponseSAF As String = "SELECT [KodeRespon], [TanggalRespon], [KodeLaporan], [UraianRespon], [Biaya], [CB], [CO], [MB], [MO] FROM [Process_DriverReportResponse] WHERE {0};"
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim ReturnData As New ExecutionResult
        Dim ReadCommand As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            ReadCommand = New SqlCommand
            ReadCommand.Connection = New SqlConnection(ConnectionString)
            ReadCommand.CommandType = CommandType.Text
            ReadCommand.CommandTimeout = Common.CommandTimeout
            ' String.Format inserts Filter as text, so braces inside the filter are kept as they
            ' are.
            ReadCommand.CommandText = String.Format(FProcess_DriverReportResponseSAF, Filter)
            ReadCommand.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DriverReportResponseSAF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = ReadCommand.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ReturnData.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ReturnData.Result = RESULTTYPE.EMPTY
            Else
                ReturnData.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ReturnData.MessageException = ex.Message
            ReturnData.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            ReadCommand.Connection.Close()
            ReadCommand.Dispose()
        End If
        LastExecutionResult = ReturnData
        Return ReturnData
    End Function

    ''' <summary>
    ''' {1} receives the row count and {0} the filter. For example, Filter "[Biaya] &gt; 0" with
    ''' NumberOfRows 5 yields "SELECT TOP 5 ... WHERE [Biaya] &gt; 0;". Without an ORDER BY, SQL
    ''' Server does not define which rows are picked.
    ''' </summary>
    Private FProcess_DriverReportResponseSAFTOPN As String = "SELECT TOP {1} [KodeRespon], [TanggalRespon], [KodeLaporan], [UraianRespon], [Biaya], [CB], [CO], [MB], [MO] FROM [Process_DriverReportResponse] WHERE {0};"
    Public Function GetDataFilterTopN(ByVal Filter As String, NumberOfRows As Integer) As ExecutionResult
        Dim ReturnData As New ExecutionResult
        Dim ReadCommand As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            ReadCommand = New SqlCommand
            ReadCommand.Connection = New SqlConnection(ConnectionString)
            ReadCommand.CommandType = CommandType.Text
            ReadCommand.CommandTimeout = Common.CommandTimeout
            ' Filter fills {0} and NumberOfRows fills {1}, even though {1} appears first in the
            ' template.
            ReadCommand.CommandText = String.Format(FProcess_DriverReportResponseSAFTOPN, Filter, NumberOfRows)
            ReadCommand.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DriverReportResponseSAFTOPN, Filter, NumberOfRows)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = ReadCommand.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ReturnData.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ReturnData.Result = RESULTTYPE.EMPTY
            Else
                ReturnData.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ReturnData.MessageException = ex.Message
            ReturnData.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            ReadCommand.Connection.Close()
            ReadCommand.Dispose()
        End If
        LastExecutionResult = ReturnData
        Return ReturnData
    End Function

    ''' <summary>
    ''' The trailing SELECT reads back the row just inserted by its key, so AssignResult leaves it
    ''' in Rows with the values the server stored.
    ''' </summary>
    Private FProcess_DriverReportResponseI As String = "INSERT INTO [Process_DriverReportResponse] ([KodeRespon], [TanggalRespon], [KodeLaporan], [UraianRespon], [Biaya], [CB], [CO], [MB], [MO]) VALUES (@pKodeRespon, @pTanggalRespon, @pKodeLaporan, @pUraianRespon, @pBiaya, @pCB, @pCO, @pMB, @pMO); SELECT [KodeRespon], [TanggalRespon], [KodeLaporan], [UraianRespon], [Biaya], [CB], [CO], [MB], [MO] FROM [Process_DriverReportResponse] WHERE [KodeRespon] = @pKodeRespon;"
    Public Function Insert(ByVal pKodeRespon As Object, ByVal pTanggalRespon As Object, ByVal pKodeLaporan As Object, ByVal pUraianRespon As Object, ByVal pBiaya As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
        Dim ReturnData As New ExecutionResult
        Dim InsertCommand As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            InsertCommand = New SqlCommand
            InsertCommand.Connection = New SqlConnection(ConnectionString)
            InsertCommand.CommandType = CommandType.Text
            InsertCommand.CommandTimeout = Common.CommandTimeout
            InsertCommand.CommandText = FProcess_DriverReportResponseI
            InsertCommand.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DriverReportResponseI
        End If
        Try
            If SqlTransObj Is Nothing Then
                InsertCommand.Parameters.Add("@pKodeRespon", SqlDbType.VarChar)
                ' IIf turns a Nothing argument into DBNull.Value, so a column is written as SQL
                ' NULL; any other object is passed as given and converted to the parameter's
                ' SqlDbType.
                InsertCommand.Parameters(0).Value = IIf(pKodeRespon Is Nothing, DBNull.Value, pKodeRespon)
                InsertCommand.Parameters.Add("@pTanggalRespon", SqlDbType.DateTime)
                InsertCommand.Parameters(1).Value = IIf(pTanggalRespon Is Nothing, DBNull.Value, pTanggalRespon)
                InsertCommand.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                InsertCommand.Parameters(2).Value = IIf(pKodeLaporan Is Nothing, DBNull.Value, pKodeLaporan)
                InsertCommand.Parameters.Add("@pUraianRespon", SqlDbType.VarChar)
                InsertCommand.Parameters(3).Value = IIf(pUraianRespon Is Nothing, DBNull.Value, pUraianRespon)
                InsertCommand.Parameters.Add("@pBiaya", SqlDbType.Decimal)
                InsertCommand.Parameters(4).Value = IIf(pBiaya Is Nothing, DBNull.Value, pBiaya)
                InsertCommand.Parameters.Add("@pCB", SqlDbType.VarChar)
                InsertCommand.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                InsertCommand.Parameters.Add("@pCO", SqlDbType.DateTime)
                InsertCommand.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                InsertCommand.Parameters.Add("@pMB", SqlDbType.VarChar)
                InsertCommand.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                InsertCommand.Parameters.Add("@pMO", SqlDbType.DateTime)
                InsertCommand.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                ' The INSERT produces no result set, so the reader starts at the SELECT that
                ' follows it.
                Dr = InsertCommand.ExecuteReader(CommandBehaviour)
            Else
                ' Parameters from the previous use of the shared command are cleared before the
                ' nine are added, so the index-based assignments below refer to the right
                ' parameters.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRespon", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeRespon Is Nothing, DBNull.Value, pKodeRespon)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalRespon", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTanggalRespon Is Nothing, DBNull.Value, pTanggalRespon)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeLaporan Is Nothing, DBNull.Value, pKodeLaporan)
                SqlTransObj.SqlCmd.Parameters.Add("@pUraianRespon", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pUraianRespon Is Nothing, DBNull.Value, pUraianRespon)
                SqlTransObj.SqlCmd.Parameters.Add("@pBiaya", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pBiaya Is Nothing, DBNull.Value, pBiaya)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ReturnData.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' SUCCESS here means the batch ran without error; IsHasResult shows whether the
            ' read-back found the row.
            ReturnData.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ReturnData.MessageException = ex.Message
            ReturnData.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            InsertCommand.Connection.Close()
            InsertCommand.Dispose()
        End If
        LastExecutionResult = ReturnData
        Return ReturnData
    End Function

    ''' <summary>
    ''' The SELECT runs before the DELETE, so Rows receives the row about to be removed; after the
    ''' call, Rows and IsHasResult show what was deleted.
    ''' </summary>
    Private FProcess_DriverReportResponseD As String = "SELECT [KodeRespon], [TanggalRespon], [KodeLaporan], [UraianRespon], [Biaya], [CB], [CO], [MB], [MO] FROM [Process_DriverReportResponse] WHERE [KodeRespon] = @pKodeRespon; DELETE FROM [Process_DriverReportResponse] WHERE [KodeRespon] = @pKodeRespon;"
    Public Function DeleteByKey(ByVal pKodeRespon As String) As ExecutionResult
        Dim ReturnData As New ExecutionResult
        Dim DeleteCommand As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            DeleteCommand = New SqlCommand
            DeleteCommand.Connection = New SqlConnection(ConnectionString)
            DeleteCommand.CommandType = CommandType.Text
            DeleteCommand.CommandTimeout = Common.CommandTimeout
            DeleteCommand.CommandText = FProcess_DriverReportResponseD
            DeleteCommand.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DriverReportResponseD
        End If
        Try
            If SqlTransObj Is Nothing Then
                DeleteCommand.Parameters.Add("@pKodeRespon", SqlDbType.VarChar)
                DeleteCommand.Parameters(0).Value = pKodeRespon
                Dr = DeleteCommand.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRespon", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRespon
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' If no row had the key, Rows is left empty and IsHasResult is False, but Result is
            ' still SUCCESS.
            ReturnData.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ReturnData.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ReturnData.MessageException = ex.Message
            ReturnData.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            DeleteCommand.Connection.Close()
            DeleteCommand.Dispose()
        End If
        LastExecutionResult = ReturnData
        Return ReturnData
    End Function

    ''' <summary>
    ''' {0} appears twice, so one filter string drives both the capture SELECT and the DELETE, and
    ''' the rows returned are those the DELETE then removes.
    ''' </summary>
    Private FProcess_DriverReportResponseDF As String = "SELECT [KodeRespon], [TanggalRespon], [KodeLaporan], [UraianRespon], [Biaya], [CB], [CO], [MB], [MO] FROM [Process_DriverReportResponse] WHERE {0}; DELETE FROM [Process_DriverReportResponse] WHERE {0};"
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim ReturnData As New ExecutionResult
        Dim DeleteCommand As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            DeleteCommand = New SqlCommand
            DeleteCommand.Connection = New SqlConnection(ConnectionString)
            DeleteCommand.CommandType = CommandType.Text
            DeleteCommand.CommandTimeout = Common.CommandTimeout
            ' The same Filter text fills both {0} placeholders in the template.
            DeleteCommand.CommandText = String.Format(FProcess_DriverReportResponseDF, Filter)
            DeleteCommand.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DriverReportResponseDF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = DeleteCommand.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ReturnData.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ReturnData.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ReturnData.MessageException = ex.Message
            ReturnData.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            DeleteCommand.Connection.Close()
            DeleteCommand.Dispose()
        End If
        LastExecutionResult = ReturnData
        Return ReturnData
    End Function

    ''' <summary>
    ''' TRUNCATE returns no result set, so AssignResult clears Rows and reports no rows. Result is
    ''' SUCCESS whenever the statement runs without error.
    ''' </summary>
    Private FProcess_DriverReportResponseT As String = "TRUNCATE TABLE [Process_DriverReportResponse];"
    Public Function Truncate() As ExecutionResult
        Dim ReturnData As New ExecutionResult
        Dim ReadCommand As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            ReadCommand = New SqlCommand
            ReadCommand.Connection = New SqlConnection(ConnectionString)
            ReadCommand.CommandType = CommandType.Text
            ReadCommand.CommandTimeout = Common.CommandTimeout
            ReadCommand.CommandText = FProcess_DriverReportResponseT
            ReadCommand.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DriverReportResponseT
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = ReadCommand.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ReturnData.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ReturnData.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ReturnData.MessageException = ex.Message
            ReturnData.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            ReadCommand.Connection.Close()
            ReadCommand.Dispose()
        End If
        LastExecutionResult = ReturnData
        Return ReturnData
    End Function

    ''' <summary>
    ''' First step of a single-row edit. It stores the key for Update and loads the current values
    ''' into UpdateRow without filling Rows.
    ''' </summary>
    Public Function BeginUpdate(ByVal pKodeRespon As String) As ExecutionResult
        ' The key is stored before the query runs, so Update will target this key even when no row
        ' was found.
        pkKodeRespon = pKodeRespon
        Dim ReturnData As New ExecutionResult
        Dim ReadCommand As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            ReadCommand = New SqlCommand
            ReadCommand.Connection = New SqlConnection(ConnectionString)
            ReadCommand.CommandType = CommandType.Text
            ReadCommand.CommandTimeout = Common.CommandTimeout
            ReadCommand.CommandText = FProcess_DriverReportResponseSK
            ReadCommand.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DriverReportResponseSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                ReadCommand.Parameters.Add("@pKodeRespon", SqlDbType.VarChar)
                ReadCommand.Parameters(0).Value = pKodeRespon
                Dr = ReadCommand.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRespon", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRespon
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is emptied, so Row and RowCount reflect no loaded rows until the next read.
            Rows.Clear()
            ' A new object replaces any edits left from an earlier BeginUpdate. If the key is
            ' missing, UpdateRow stays an empty row and the result is EMPTY.
            UpdateRow = New Process_DriverReportResponseRow
            Dim Found As Boolean = False
            ' If more than one row matched, each pass overwrites UpdateRow, so the values of the
            ' last row read remain.
            While Dr.Read
                Found = True
                UpdateRow.KodeRespon = Dr(0)
                UpdateRow.TanggalRespon = Dr(1)
                UpdateRow.KodeLaporan = Dr(2)
                UpdateRow.UraianRespon = Dr(3)
                ' Biaya goes through CDbl, so a stored decimal becomes a Double in the row object.
                ' SQL NULL becomes Nothing, which Update turns back into DBNull.
                If Dr.IsDBNull(4) Then
                    UpdateRow.Biaya = Nothing
                Else
                    UpdateRow.Biaya = CDbl(Dr(4))
                End If
                UpdateRow.CB = Dr(5)
                UpdateRow.CO = Dr(6)
                ' IIf evaluates both branches, but reading a NULL column through Dr(7) returns
                ' DBNull.Value without throwing, so a NULL MB or MO becomes Nothing.
                UpdateRow.MB = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
                UpdateRow.MO = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            End While
            Dr.Close()
            Dr = Nothing
            ' Found only records whether the loop ran at least once, which chooses between SUCCESS
            ' and EMPTY.
            If Found Then
                ReturnData.Result = RESULTTYPE.SUCCESS
            Else
                ReturnData.Result = RESULTTYPE.EMPTY
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ReturnData.MessageException = ex.Message
            ReturnData.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            ReadCommand.Connection.Close()
            ReadCommand.Dispose()
        End If
        LastExecutionResult = ReturnData
        Return ReturnData
    End Function

    Private FProcess_DriverReportResponseU As String = "UPDATE [Process_DriverReportResponse] SET [KodeRespon] = @ppkKodeRespon, [TanggalRespon] = @pTanggalRespon, [KodeLaporan] = @pKodeLaporan, [UraianRespon] = @pUraianRespon, [Biaya] = @pBiaya, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [KodeRespon] = @pkKodeRespon; SELECT [KodeRespon], [TanggalRespon], [KodeLaporan], [UraianRespon], [Biaya], [CB], [CO], [MB], [MO] FROM [Process_DriverReportResponse] WHERE [KodeRespon] = @ppkKodeRespon;"
    Public Function Update() As ExecutionResult
        ' Without a prior BeginUpdate there is no key, so a fresh ExecutionResult is returned
        ' without touching the database or LastExecutionResult.
        If pkKodeRespon = Nothing Then
            Return New ExecutionResult
        End If
        Dim ReturnData As New ExecutionResult
        Dim UpdateCommand As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            UpdateCommand = New SqlCommand
            UpdateCommand.Connection = New SqlConnection(ConnectionString)
            UpdateCommand.CommandType = CommandType.Text
            UpdateCommand.CommandTimeout = Common.CommandTimeout
            UpdateCommand.CommandText = FProcess_DriverReportResponseU
            UpdateCommand.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_DriverReportResponseU
        End If
        Try
            If SqlTransObj Is Nothing Then
                Me.GetDataByKey(pkKodeRespon)
                UpdateCommand.Parameters.Add("@pkKodeRespon", SqlDbType.VarChar)
                ' Parameter 0 holds the stored original key and parameter 1 the new one. For
                ' example, after BeginUpdate("R1"), setting UpdateRow.KodeRespon to "R2" moves the
                ' row from R1 to R2.
                UpdateCommand.Parameters(0).Value = pkKodeRespon
                UpdateCommand.Parameters.Add("@ppkKodeRespon", SqlDbType.VarChar)
                UpdateCommand.Parameters(1).Value = UpdateRow.KodeRespon
                UpdateCommand.Parameters.Add("@pTanggalRespon", SqlDbType.DateTime)
                UpdateCommand.Parameters(2).Value = UpdateRow.TanggalRespon
                UpdateCommand.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                UpdateCommand.Parameters(3).Value = UpdateRow.KodeLaporan
                UpdateCommand.Parameters.Add("@pUraianRespon", SqlDbType.VarChar)
                UpdateCommand.Parameters(4).Value = UpdateRow.UraianRespon
                UpdateCommand.Parameters.Add("@pBiaya", SqlDbType.Decimal)
                ' Biaya, MB and MO may be Nothing and are sent as DBNull. The other fields are
                ' passed as they stand in UpdateRow.
                UpdateCommand.Parameters(5).Value = IIf(UpdateRow.Biaya Is Nothing, DBNull.Value, UpdateRow.Biaya)
                UpdateCommand.Parameters.Add("@pCB", SqlDbType.VarChar)
                UpdateCommand.Parameters(6).Value = UpdateRow.CB
                UpdateCommand.Parameters.Add("@pCO", SqlDbType.DateTime)
                UpdateCommand.Parameters(7).Value = UpdateRow.CO
                UpdateCommand.Parameters.Add("@pMB", SqlDbType.VarChar)
                UpdateCommand.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                UpdateCommand.Parameters.Add("@pMO", SqlDbType.DateTime)
                UpdateCommand.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                Dr = UpdateCommand.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command is reset before the ten parameters are added, so parameters 0
                ' to 9 line up with the adds below.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeRespon", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeRespon
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeRespon", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeRespon
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalRespon", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.TanggalRespon
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLaporan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.KodeLaporan
                SqlTransObj.SqlCmd.Parameters.Add("@pUraianRespon", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.UraianRespon
                SqlTransObj.SqlCmd.Parameters.Add("@pBiaya", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.Biaya Is Nothing, DBNull.Value, UpdateRow.Biaya)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ReturnData.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' The stored key follows the row to its new KodeRespon. A second Update without a new
            ' BeginUpdate then finds the row under the key it now has.
            pkKodeRespon = UpdateRow.KodeRespon
            ReturnData.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ReturnData.MessageException = ex.Message
            ReturnData.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            UpdateCommand.Connection.Close()
            UpdateCommand.Dispose()
        End If
        LastExecutionResult = ReturnData
        Return ReturnData
    End Function

    ''' <summary>
    ''' The SELECT comes before the UPDATE, so Rows receives the matching rows with their values
    ''' from before the change. {1} must be a complete SET list such as "[Biaya] = 0".
    ''' </summary>
    Private FProcess_DriverReportResponseUF As String = "SELECT [KodeRespon], [TanggalRespon], [KodeLaporan], [UraianRespon], [Biaya], [CB], [CO], [MB], [MO] FROM [Process_DriverReportResponse] WHERE {0}; UPDATE [Process_DriverReportResponse] SET {1} WHERE {0};"
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim ReturnData As New ExecutionResult
        Dim UpdateCommand As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            UpdateCommand = New SqlCommand
            UpdateCommand.Connection = New SqlConnection(ConnectionString)
            UpdateCommand.CommandType = CommandType.Text
            UpdateCommand.CommandTimeout = Common.CommandTimeout
            ' Filter fills both WHERE clauses and SetValues fills the SET clause, all as raw SQL
            ' text.
            UpdateCommand.CommandText = String.Format(FProcess_DriverReportResponseUF, Filter, SetValues)
            UpdateCommand.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_DriverReportResponseUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = UpdateCommand.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' IsHasResult tells whether any row matched the filter; Result is SUCCESS even when
            ' none did.
            ReturnData.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ReturnData.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ReturnData.MessageException = ex.Message
            ReturnData.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            UpdateCommand.Connection.Close()
            UpdateCommand.Dispose()
        End If
        LastExecutionResult = ReturnData
        Return ReturnData
    End Function

    ''' <summary>
    ''' Copies every row staged in InsertRow to the table in one SqlBulkCopy pass. No result set is
    ''' read, so Rows and IsHasResult are left unchanged.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim ReturnData As New ExecutionResult
        Try
            Dim Dt As New DataTable("Process_DriverReportResponse")
            ' Columns are added without types, so DataTable makes them String columns, and
            ' SqlBulkCopy converts the values to the server column types while writing.
            Dt.Columns.Add("KodeRespon")
            Dt.Columns.Add("TanggalRespon")
            Dt.Columns.Add("KodeLaporan")
            Dt.Columns.Add("UraianRespon")
            Dt.Columns.Add("Biaya")
            Dt.Columns.Add("CB")
            Dt.Columns.Add("CO")
            Dt.Columns.Add("MB")
            Dt.Columns.Add("MO")
            For Each R As Process_DriverReportResponseRow In InsertRow
                ' Each RowArray must list its nine values in the column order above. With no
                ' column mappings set, SqlBulkCopy maps by position, so this order must also match
                ' the table's column order.
                Dt.Rows.Add(R.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                ' A separate connection is opened and disposed by the Using blocks. The rows are
                ' not part of any SqlTrans transaction in this branch.
                Using SqlConBulk As New SqlConnection(ConnectionString)
                    SqlConBulk.Open()
                    Using SqlBulk As New SqlBulkCopy(SqlConBulk)
                        SqlBulk.DestinationTableName = "Process_DriverReportResponse"
                        SqlBulk.WriteToServer(Dt)
                    End Using
                    Dt.Dispose()
                    ReturnData.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Passing SqlTransObj.SqlTrn makes the bulk copy part of the caller's transaction,
                ' so it commits or rolls back with the other commands on that connection.
                Using SqlBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    SqlBulk.DestinationTableName = "Process_DriverReportResponse"
                    SqlBulk.WriteToServer(Dt)
                End Using
                Dt.Dispose()
                ReturnData.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only when WriteToServer returns without error. On failure the Catch skips
            ' this line and the staged rows stay in InsertRow.
            InsertRow.Clear()
        Catch ex As Exception
            ReturnData.MessageException = ex.Message
            ReturnData.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = ReturnData
        Return ReturnData
    End Function

    ''' <summary>
    ''' Returns True when a row with this key exists. As a side effect, the lookup replaces Rows and
    ''' LastExecutionResult.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pKodeRespon As String) As Boolean
        Dim Result As Boolean = False
        Try
            ' The answer depends only on IsHasResult. If the lookup fails, it returns FAILED
            ' instead of throwing, and IsHasResult is whatever that result object holds, since
            ' GetDataByKey does not set it on that path.
            If Me.GetDataByKey(pKodeRespon).IsHasResult Then
                Result = True
            Else
                Result = False
            End If
        Catch ex As Exception
            Throw
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Shared by every reading method. It consumes only the current result set of the reader, so in
    ''' statements with several result sets only the first one fills Rows.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        ' Clearing first makes Rows mirror exactly this reader's rows, or be empty when it has
        ' none.
        Rows.Clear()
        ' Columns are read by position 0 to 8, which matches the column order written in every
        ' SELECT text above. Reordering a SELECT list would mis-assign fields.
        While Dr.Read
            Dim NewRow As New Process_DriverReportResponseRow
            NewRow.KodeRespon = Dr(0)
            NewRow.TanggalRespon = Dr(1)
            NewRow.KodeLaporan = Dr(2)
            NewRow.UraianRespon = Dr(3)
            ' A NULL Biaya becomes Nothing, and other values are converted with CDbl. Update and
            ' Insert later map Nothing back to DBNull.
            If Dr.IsDBNull(4) Then
                NewRow.Biaya = Nothing
            Else
                NewRow.Biaya = CDbl(Dr(4))
            End If
            NewRow.CB = Dr(5)
            NewRow.CO = Dr(6)
            ' MB and MO are the only text and date fields given the same NULL-to-Nothing mapping
            ' as Biaya.
            NewRow.MB = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            NewRow.MO = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            Rows.Add(NewRow)
        End While
        ' The row count, not the read loop itself, decides the Boolean that callers store in
        ' IsHasResult.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
