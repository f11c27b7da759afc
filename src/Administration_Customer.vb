Imports System.Data.SqlClient
''' <summary>
''' Wraps the Administration_Customer table. Each query or change method builds one command, either
''' on its own connection or on the shared command of a SqlTrans. Any rows the command returns are
''' read into Rows through AssignResult, and the outcome is stored in LastExecutionResult.
''' </summary>
Public Class Administration_Customer
    ''' <summary>
    ''' Used only when the instance is built without a SqlTrans. Each such call opens a new
    ''' connection from this string and disposes it before returning.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the own-connection path. With CloseConnection, closing the
    ''' reader also closes the connection, ahead of the explicit Dispose at the end of each method.
    ''' </summary>
    Public CommandBehaviour As System.Data.CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of every database method, so it only reflects the most recent call.
    ''' Update's early exit, taken when no key is stored, leaves it untouched.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Old-name to display-name pairs handed to ReplaceColumnName; filled by PrepareNewColName each
    ''' time the DataTable property is read.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)


    ''' <summary>
    ''' Indexes Rows directly. When the last query returned nothing, List indexing throws
    ''' ArgumentOutOfRangeException, so check RowCount first.
    ''' </summary>
    Public ReadOnly Property Row As Administration_CustomerRow
        Get
            Return Rows(0)
        End Get
    End Property

    Public ReadOnly Property RowCount As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new DataTable on every read, so changes made to it never flow back into Rows. The
    ''' column order here must match the order of the object array built per row below. CO and MO
    ''' are typed Date and the rest String.
    ''' </summary>
    Public ReadOnly Property Administration_CustomerDataTable As System.Data.DataTable
        Get
            Dim _DataTable As New System.Data.DataTable("Administration_Customer")


            _DataTable.Columns.Add("NoKTP", GetType(String))
            _DataTable.Columns.Add("NamaPenumpang", GetType(String))
            _DataTable.Columns.Add("NoHP", GetType(String))
            _DataTable.Columns.Add("CB", GetType(String))
            _DataTable.Columns.Add("CO", GetType(Date))
            _DataTable.Columns.Add("MB", GetType(String))
            _DataTable.Columns.Add("MO", GetType(Date))

            For Each R As Administration_CustomerRow In Rows
                Dim NewRow As Object() = {R.NoKTP, R.NamaPenumpang, R.NoHP, R.CB, R.CO, R.MB, R.MO}
                _DataTable.Rows.Add(NewRow)
            Next

            ' The rename list is rebuilt just before it is applied, so the table always gets the
            ' full set of seven display names.
            PrepareNewColName()

            Return ReplaceColumnName(_DataTable, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Clearing first keeps repeated calls from adding duplicate pairs to the shared list.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("NoKTP", "No K T P"))
        SubColNameList.Add(New SubsColName("NamaPenumpang", "Nama Penumpang"))
        SubColNameList.Add(New SubsColName("NoHP", "No H P"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub

    ''' <summary>
    ''' When set, every method runs on its SqlCmd, SqlCon and SqlTrn. It neither opens nor disposes
    ''' them, so their lifetime belongs to whoever created the SqlTrans.
    ''' </summary>
    Private SqlTransObj As SqlTrans

    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Leaves ConnectionString empty, so this instance can only work through the given SqlTrans.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Replaced by AssignResult after each reader-based call. After an insert, delete or update it
    ''' holds the rows those statements selected, not a cached copy of the table.
    ''' </summary>
    Public Rows As New List(Of Administration_CustomerRow)
    ''' <summary>
    ''' Filled by BeginUpdate. The caller edits its fields, and Update then writes them back to the
    ''' row found by the stored key.
    ''' </summary>
    Public UpdateRow As New Administration_CustomerRow
    ''' <summary>
    ''' Rows queued for BulkInsert; the list is cleared only after a successful copy.
    ''' </summary>
    Public InsertRow As New List(Of Administration_CustomerRow)
    ''' <summary>
    ''' Key captured by BeginUpdate and used as the WHERE value in Update. Nothing or an empty
    ''' string makes Update return early.
    ''' </summary>
    Private pkNoHP As String = Nothing

    Private FAdministration_CustomerSA As String = "SELECT [NoKTP], [NamaPenumpang], [NoHP], [CB], [CO], [MB], [MO] FROM [Administration_Customer];"
    ''' <summary>
    ''' {0} receives the caller's filter text verbatim as the WHERE condition.
    ''' </summary>
    Private FAdministration_CustomerSAF As String = "SELECT [NoKTP], [NamaPenumpang], [NoHP], [CB], [CO], [MB], [MO] FROM [Administration_Customer] WHERE {0};"
    ''' <summary>
    ''' {0} is the filter and {1} the row count. There is no ORDER BY, so which rows come back is
    ''' left to the server.
    ''' </summary>
    Private FAdministration_CustomerSAFTOPN As String = "SELECT TOP {1} [NoKTP], [NamaPenumpang], [NoHP], [CB], [CO], [MB], [MO] FROM [Administration_Customer] WHERE {0};"
    Private FAdministration_CustomerSK As String = "SELECT [NoKTP], [NamaPenumpang], [NoHP], [CB], [CO], [MB], [MO] FROM [Administration_Customer] WHERE [NoHP] = @pNoHP;"
    ''' <summary>
    ''' The SELECT after the INSERT returns the just-inserted row by its NoHP, so Insert's Rows
    ''' shows the row as stored, including any values the server filled in.
    ''' </summary>
    Private FAdministration_CustomerI As String = "INSERT INTO [Administration_Customer] ([NoKTP], [NamaPenumpang], [NoHP], [CB], [CO], [MB], [MO]) VALUES (@pNoKTP, @pNamaPenumpang, @pNoHP, @pCB, @pCO, @pMB, @pMO); SELECT [NoKTP], [NamaPenumpang], [NoHP], [CB], [CO], [MB], [MO] FROM [Administration_Customer] WHERE [NoHP] = @pNoHP;"
    ''' <summary>
    ''' The SELECT runs before the DELETE, so Rows ends up holding the rows that are about to be
    ''' removed.
    ''' </summary>
    Private FAdministration_CustomerD As String = "SELECT [NoKTP], [NamaPenumpang], [NoHP], [CB], [CO], [MB], [MO] FROM [Administration_Customer] WHERE [NoHP] = @pNoHP; DELETE FROM [Administration_Customer] WHERE [NoHP] = @pNoHP;"
    Private FAdministration_CustomerDF As String = "SELECT [NoKTP], [NamaPenumpang], [NoHP], [CB], [CO], [MB], [MO] FROM [Administration_Customer] WHERE {0}; DELETE FROM [Administration_Customer] WHERE {0};"
    ''' <summary>
    ''' Produces no result set, so AssignResult leaves Rows empty and returns False.
    ''' </summary>
    Private FAdministration_CustomerT As String = "TRUNCATE TABLE [Administration_Customer];"
    Private FAdministration_CustomerU As String = "UPDATE [Administration_Customer] SET [NoKTP] = @pNoKTP, [NamaPenumpang] = @pNamaPenumpang, [NoHP] = @ppkNoHP, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [NoHP] = @pkNoHP; SELECT [NoKTP], [NamaPenumpang], [NoHP], [CB], [CO], [MB], [MO] FROM [Administration_Customer] WHERE [NoHP] = @ppkNoHP;"
    ''' <summary>
    ''' The SELECT precedes the UPDATE, so Rows captures the matching rows as they were before the
    ''' change.
    ''' </summary>
    Private FAdministration_CustomerUF As String = "SELECT [NoKTP], [NamaPenumpang], [NoHP], [CB], [CO], [MB], [MO] FROM [Administration_Customer] WHERE {0}; UPDATE [Administration_Customer] SET {1} WHERE {0};"

    ''' <summary>
    ''' Reads the whole table into Rows. The Result is EMPTY for zero rows, SUCCESS otherwise, or
    ''' FAILED with the exception message.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand()
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FAdministration_CustomerSA
            ' Opening happens before the Try, so a failure to connect is thrown to the caller
            ' instead of being returned as FAILED. The same holds in every method that opens its
            ' own connection.
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_CustomerSA
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared transaction command still carries parameters from whatever method
                ' used it last; they are dropped before running this statement.
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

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

        ' Only the command and connection created here are disposed; the SqlTrans objects stay
        ' open for later calls.
        If SqlTransObj Is Nothing Then cmd.Connection.Dispose() : cmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Same flow as GetData, but restricted by NoHP through a parameter. It also serves
    ''' IsKeyAvailable and Update's refresh step.
    ''' </summary>
    Public Function GetDataByKey(ByVal pNoHP As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand()
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FAdministration_CustomerSK
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_CustomerSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pNoHP
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoHP
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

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

        If SqlTransObj Is Nothing Then cmd.Connection.Dispose() : cmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' The filter is plain SQL text. For example, "[CB] = 'x'" yields "SELECT ... FROM
    ''' [Administration_Customer] WHERE [CB] = 'x';". An empty filter leaves "WHERE ;", which the
    ''' server rejects, so the call returns FAILED.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand()
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = String.Format(FAdministration_CustomerSAF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_CustomerSAF, Filter)
        End If


        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If


            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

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

        If SqlTransObj Is Nothing Then cmd.Connection.Dispose() : cmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand()
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            ' Example: Filter "[MB] IS NULL" and NumberOfRows 5 give "SELECT TOP 5 ... WHERE [MB]
            ' IS NULL;".
            cmd.CommandText = String.Format(FAdministration_CustomerSAFTOPN, Filter, NumberOfRows)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_CustomerSAFTOPN, Filter, NumberOfRows)
        End If


        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If


            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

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

        If SqlTransObj Is Nothing Then cmd.Connection.Dispose() : cmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Each argument is Object so that Nothing can be passed. Nothing becomes DBNull before
    ''' sending, and any other value goes out as given, to be converted by the parameter's declared
    ''' type.
    ''' </summary>
    Public Function Insert(ByVal pNoKTP As Object,
                 ByVal pNamaPenumpang As Object,
                 ByVal pNoHP As Object,
                 ByVal pCB As Object,
                 ByVal pCO As Object,
                 ByVal pMB As Object,
                 ByVal pMO As Object) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand()
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FAdministration_CustomerI
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_CustomerI
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pNoKTP", SqlDbType.VarChar)
                ' Parameter indexes follow the order of Add. SqlClient binds by name, so this
                ' order need not match the order in the SQL text.
                cmd.Parameters(0).Value = IIf(pNoKTP Is Nothing, DBNull.Value, pNoKTP)
                cmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar)
                cmd.Parameters(1).Value = IIf(pNamaPenumpang Is Nothing, DBNull.Value, pNamaPenumpang)
                cmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                cmd.Parameters(2).Value = IIf(pNoHP Is Nothing, DBNull.Value, pNoHP)
                cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                cmd.Parameters(3).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                cmd.Parameters(4).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                cmd.Parameters(5).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                cmd.Parameters(6).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                ' The INSERT yields no result set, so the reader's first result is the trailing
                ' SELECT.
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKTP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pNoKTP Is Nothing, DBNull.Value, pNoKTP)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pNamaPenumpang Is Nothing, DBNull.Value, pNamaPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pNoHP Is Nothing, DBNull.Value, pNoHP)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If


            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

            ' Reported as SUCCESS even if the SELECT found nothing; check IsHasResult to see
            ' whether the row came back.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try


        If SqlTransObj Is Nothing Then cmd.Connection.Dispose() : cmd.Dispose()
        LastExecutionResult = Result

        Return Result
    End Function

    Public Function DeleteByKey(ByVal pNoHP As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand()
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FAdministration_CustomerD
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_CustomerD
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pNoHP
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoHP
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(dr)
            ' The DELETE after the SELECT is carried out as the reader is closed, since Close
            ' reads through the remaining results. An error from the DELETE surfaces here and is
            ' returned as FAILED.
            dr.Close()
            dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Dispose() : cmd.Dispose()
        LastExecutionResult = Result

        Return Result
    End Function

    ''' <summary>
    ''' Like DeleteByKey, but both statements use the same caller-supplied condition text, so the
    ''' rows selected are the rows deleted within one batch.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand()
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = String.Format(FAdministration_CustomerDF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_CustomerDF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Dispose() : cmd.Dispose()
        LastExecutionResult = Result

        Return Result
    End Function

    ''' <summary>
    ''' Runs TRUNCATE TABLE, which removes all rows; on success Rows is empty and IsHasResult is
    ''' False.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand()
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FAdministration_CustomerT
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_CustomerT
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Dispose() : cmd.Dispose()
        LastExecutionResult = Result

        Return Result
    End Function

    ''' <summary>
    ''' The key is stored before the query runs, so it stays set even when no row is found or the
    ''' query fails.
    ''' </summary>
    Public Function BeginUpdate(ByVal pNoHP As String) As ExecutionResult
        pkNoHP = pNoHP
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand()
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FAdministration_CustomerSK
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_CustomerSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pNoHP
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoHP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoHP
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows is emptied but not refilled here; the row read goes only into UpdateRow, which
            ' starts as a new blank row.
            Rows.Clear()
            UpdateRow = New Administration_CustomerRow
            ' Stays EMPTY unless the loop reads at least one row. With several matches, each read
            ' overwrites UpdateRow, so the last one wins.
            Result.Result = RESULTTYPE.EMPTY
            While dr.Read
                UpdateRow.NoKTP = IIf(dr.IsDBNull(0), Nothing, dr(0))
                UpdateRow.NamaPenumpang = IIf(dr.IsDBNull(1), Nothing, dr(1))
                ' NoHP, CB and CO are read without a null check. A database null in any of them
                ' raises a cast error, and the Catch below returns it as FAILED.
                UpdateRow.NoHP = dr(2)
                UpdateRow.CB = dr(3)
                UpdateRow.CO = dr(4)
                UpdateRow.MB = IIf(dr.IsDBNull(5), Nothing, dr(5))
                UpdateRow.MO = IIf(dr.IsDBNull(6), Nothing, dr(6))
                Result.Result = RESULTTYPE.SUCCESS
            End While

            dr.Close()
            dr = Nothing

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Dispose() : cmd.Dispose()
        LastExecutionResult = Result

        Return Result
    End Function

    ''' <summary>
    ''' Writes UpdateRow to the row whose NoHP equals the key stored by BeginUpdate or by the
    ''' previous Update.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' In Visual Basic, comparing a String to Nothing treats Nothing as an empty string, so
        ' both Nothing and "" end the call here with a blank ExecutionResult.
        If pkNoHP = Nothing Then Return New ExecutionResult

        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand()
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = FAdministration_CustomerU
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_CustomerU
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' On the own-connection path, the stored row is first re-read by key on a separate
                ' connection, which also replaces Rows and LastExecutionResult. The transaction
                ' path skips this step.
                GetDataByKey(pkNoHP)
                cmd.Parameters.Add("@pkNoHP", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pkNoHP
                cmd.Parameters.Add("@pNoKTP", SqlDbType.VarChar)
                cmd.Parameters(1).Value = IIf(UpdateRow.NoKTP Is Nothing, DBNull.Value, UpdateRow.NoKTP)
                cmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar)
                cmd.Parameters(2).Value = IIf(UpdateRow.NamaPenumpang Is Nothing, DBNull.Value, UpdateRow.NamaPenumpang)
                cmd.Parameters.Add("@ppkNoHP", SqlDbType.VarChar)
                ' Example: after BeginUpdate("A"), setting UpdateRow.NoHP to "B" runs "SET [NoHP]
                ' = 'B' WHERE [NoHP] = 'A'" and then selects the row by "B".
                cmd.Parameters(3).Value = UpdateRow.NoHP
                cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                ' CB and CO are sent as they are, without the DBNull substitution used for the
                ' nullable fields.
                cmd.Parameters(4).Value = UpdateRow.CB
                cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                cmd.Parameters(5).Value = UpdateRow.CO
                cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                cmd.Parameters(6).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                cmd.Parameters(7).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkNoHP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkNoHP
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKTP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(UpdateRow.NoKTP Is Nothing, DBNull.Value, UpdateRow.NoKTP)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenumpang", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.NamaPenumpang Is Nothing, DBNull.Value, UpdateRow.NamaPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@ppkNoHP", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.NoHP
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(5).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If


            ' Rows receives the row as stored after the update, read by the trailing SELECT on the
            ' new key.
            Result.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            ' After a successful write the stored key follows any change to NoHP, so the next
            ' Update without BeginUpdate targets the renamed row. On failure the old key is kept.
            pkNoHP = UpdateRow.NoHP

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Dispose() : cmd.Dispose()
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' SetValues is a raw SET clause. For example, Filter "[NoHP] = '1'" with SetValues "[MB] =
    ''' 'x'" updates MB on that row, and Rows holds its values from before the change.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand()
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = CommandTimeout
            cmd.CommandText = String.Format(FAdministration_CustomerUF, Filter, SetValues)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_CustomerUF, Filter, SetValues)
        End If


        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(dr)
            ' As in DeleteFilter, the UPDATE after the SELECT runs while the reader is being
            ' closed, so errors from it are raised here.
            dr.Close()
            dr = Nothing

            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Dispose() : cmd.Dispose()
        LastExecutionResult = Result


        Return Result
    End Function

    ''' <summary>
    ''' Sends every queued InsertRow entry in one SqlBulkCopy. None of the filled rows are read back
    ''' into Rows.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult

        Try
            Dim _DataTable As New System.Data.DataTable("Administration_Customer")
            ' These columns are untyped (String by default), and no column mappings are set.
            ' SqlBulkCopy therefore matches them to the table by position, so both this order and
            ' the order of RowArray must follow the table's column order.
            _DataTable.Columns.Add("NoKTP")
            _DataTable.Columns.Add("NamaPenumpang")
            _DataTable.Columns.Add("NoHP")
            _DataTable.Columns.Add("CB")
            _DataTable.Columns.Add("CO")
            _DataTable.Columns.Add("MB")
            _DataTable.Columns.Add("MO")
            For Each R As Administration_CustomerRow In InsertRow
                _DataTable.Rows.Add(R.RowArray)
            Next

            If SqlTransObj Is Nothing Then
                Using SQLConn As New SqlClient.SqlConnection(ConnectionString)
                    SQLConn.Open()

                    Using bulkCopy As New SqlClient.SqlBulkCopy(SQLConn)
                        bulkCopy.DestinationTableName = "Administration_Customer"
                        bulkCopy.WriteToServer(_DataTable)
                    End Using

                    _DataTable.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                    ' The queue is cleared only on success. If the copy fails, InsertRow keeps its
                    ' rows so the call can be repeated.
                    InsertRow.Clear()
                    Exit Try
                End Using
            Else
                ' Passing SqlCon and SqlTrn makes the copy part of the existing transaction, so it
                ' commits or rolls back with the other work on that SqlTrans.
                Using bulkCopy As New SqlClient.SqlBulkCopy(SqlTransObj.SqlCon, SqlClient.SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    bulkCopy.DestinationTableName = "Administration_Customer"
                    bulkCopy.WriteToServer(_DataTable)
                End Using

                _DataTable.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
                InsertRow.Clear()
                Exit Try
            End If
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Returns the IsHasResult of a key lookup, so it also replaces Rows and LastExecutionResult.
    ''' If the query fails inside GetDataByKey, IsHasResult is left as a new ExecutionResult holds
    ''' it.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pNoHP As String) As Boolean
        Try
            Dim Hasil As ExecutionResult = GetDataByKey(pNoHP)
            If Hasil.IsHasResult Then Return True Else Return False
        Catch ex As Exception
            ' Rethrows as is, which mainly passes on a connection-open failure that GetDataByKey
            ' does not catch.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Public so every query method shares one mapping. It always clears Rows first, so each call
    ''' shows only the current result set.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read
            Dim NewRow As New Administration_CustomerRow()
            ' Ordinals 0 to 6 follow the column order used by every SELECT in this class: NoKTP,
            ' NamaPenumpang, NoHP, CB, CO, MB, MO. Changing a SELECT list breaks this mapping.
            NewRow.NoKTP = IIf(Dr.IsDBNull(0), Nothing, Dr(0))
            NewRow.NamaPenumpang = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            NewRow.NoHP = Dr(2)
            NewRow.CB = Dr(3)
            NewRow.CO = Dr(4)
            NewRow.MB = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            NewRow.MO = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            Rows.Add(NewRow)
        End While
        ' True when at least one row was read; this is the value returned through IsHasResult.
        If Rows.Count > 0 Then Return True Else Return False
    End Function
End Class
