''' <summary>
''' Reads and writes the Security_Branch SQL Server table, keeping fetched records in Rows, one
''' record under edit in UpdateRow, and records queued for bulk loading in InsertRow. Each operation
''' builds its command in one of two ways: on a fresh connection from ConnectionString, or on the
''' shared command of the SqlTrans given to the second constructor. It then runs one SQL text from
''' the private query fields and passes any returned result set through AssignResult into Rows. The
''' operations store the ExecutionResult they return in LastExecutionResult. Editing one record
''' takes two calls in order: BeginUpdate loads the record and remembers its key, then Update writes
''' UpdateRow back under that key.
''' </summary>
Public Class Security_Branch
    ''' <summary>
    ''' Used only when no SqlTrans was supplied, where each call opens and closes its own
    ''' SqlConnection from it; the SqlTrans constructor leaves it empty.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the non-transaction path; with the default CloseConnection,
    ''' closing the reader also closes the command's connection. Transaction calls use
    ''' ExecuteReader() without a behaviour, so the shared connection stays open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of each operation with the value it returns, so it reflects the
    ''' latest call, including nested ones such as the GetDataByKey run by IsKeyAvailable.
    ''' </summary>
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    ''' <summary>
    ''' First fetched record; the List indexer throws ArgumentOutOfRangeException when Rows is
    ''' empty, so check RowCount or an EMPTY result first.
    ''' </summary>
    Public ReadOnly Property Row As Security_BranchRow
        Get
            Return Rows(0)
        End Get
    End Property
    ''' <summary>
    ''' Cleared and refilled by AssignResult on each read, insert, delete, truncate, update and
    ''' filtered update, while BeginUpdate leaves it empty. After a write it holds only the rows
    ''' that the batch's SELECT returned, not a view of the whole table.
    ''' </summary>
    Public Rows As List(Of Security_BranchRow) = New List(Of Security_BranchRow)
    Public ReadOnly Property RowCount As Integer
        Get
            Return Rows.Count
        End Get
    End Property
    ''' <summary>
    ''' Builds a new DataTable from Rows on every access, then passes it with the caption pairs from
    ''' PrepareNewColName, such as BranchCode and Branch Code, to ReplaceColumnName and returns that
    ''' result.
    ''' </summary>
    Public ReadOnly Property Security_BranchDataTable As DataTable
        Get
            Dim lRet As DataTable = New DataTable("Security_Branch")
            lRet.Columns.Add("BranchCode", GetType(String))
            lRet.Columns.Add("BranchName", GetType(String))
            lRet.Columns.Add("CompanyCode", GetType(String))
            lRet.Columns.Add("Address1", GetType(String))
            lRet.Columns.Add("Address2", GetType(String))
            lRet.Columns.Add("Phone1", GetType(String))
            lRet.Columns.Add("Phone2", GetType(String))
            lRet.Columns.Add("Info1", GetType(String))
            lRet.Columns.Add("Info2", GetType(String))
            lRet.Columns.Add("HeadOffice", GetType(String))
            lRet.Columns.Add("CB", GetType(String))
            ' CO and MO are the only Date columns here; all others are String, matching the
            ' DateTime parameters used for @pCO and @pMO.
            lRet.Columns.Add("CO", GetType(Date))
            lRet.Columns.Add("MB", GetType(String))
            lRet.Columns.Add("MO", GetType(Date))
            ' The value order in Rows.Add must match the column order above, since
            ' DataRowCollection.Add assigns values by position.
            For Each lItem As Security_BranchRow In Rows
                lRet.Rows.Add(lItem.BranchCode, lItem.BranchName, lItem.CompanyCode, lItem.Address1, lItem.Address2, lItem.Phone1, lItem.Phone2, lItem.Info1, lItem.Info2, lItem.HeadOffice, lItem.CB, lItem.CO, lItem.MB, lItem.MO)
            Next
            ' Refilled before each use so that SubColNameList holds exactly the 14 pairs when
            ' ReplaceColumnName runs.
            PrepareNewColName()
            Return ReplaceColumnName(lRet, SubColNameList)
        End Get
    End Property
    ''' <summary>
    ''' Record edited between BeginUpdate and Update: BeginUpdate replaces it with a new instance
    ''' filled from the database, and Update sends its fields as the new column values.
    ''' </summary>
    Public UpdateRow As Security_BranchRow = New Security_BranchRow
    ''' <summary>
    ''' Queue consumed by BulkInsert; callers add rows here, and BulkInsert clears the list only
    ''' after a successful copy.
    ''' </summary>
    Public InsertRow As List(Of Security_BranchRow) = New List(Of Security_BranchRow)

    ''' <summary>
    ''' Pairs of stored column name and display caption, rebuilt by PrepareNewColName.
    ''' </summary>
    Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
    Public Sub PrepareNewColName()
        ' Clearing first keeps repeated calls from appending duplicates; the same 14 pairs are
        ' then added in table column order.
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("BranchCode", "Branch Code"))
        SubColNameList.Add(New SubsColName("BranchName", "Branch Name"))
        SubColNameList.Add(New SubsColName("CompanyCode", "Company Code"))
        SubColNameList.Add(New SubsColName("Address1", "Address1"))
        SubColNameList.Add(New SubsColName("Address2", "Address2"))
        SubColNameList.Add(New SubsColName("Phone1", "Phone1"))
        SubColNameList.Add(New SubsColName("Phone2", "Phone2"))
        SubColNameList.Add(New SubsColName("Info1", "Info1"))
        SubColNameList.Add(New SubsColName("Info2", "Info2"))
        SubColNameList.Add(New SubsColName("HeadOffice", "Head Office"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub


    ''' <summary>
    ''' Non-transaction mode: each operation opens its own connection, runs a single batch and
    ''' closes the connection again.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub
    ''' <summary>
    ''' When set, the operations run through its SqlCmd, and BulkInsert through its SqlCon and
    ''' SqlTrn, instead of opening a connection; no method here closes or disposes it.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Transaction mode: ConnectionString stays empty, and the caller owns the lifetime of the
    ''' shared command, connection and transaction.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub
    ''' <summary>
    ''' Loads every row of the table into Rows. Result is EMPTY for zero rows and SUCCESS otherwise;
    ''' it is FAILED, with the exception message, if executing or reading throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim lRet As ExecutionResult = New ExecutionResult
        Dim sqlCmd As SqlClient.SqlCommand = Nothing
        Dim sqlDr As SqlClient.SqlDataReader = Nothing
        ' Connection setup and Open sit outside the Try, so a failure to open the connection
        ' propagates to the caller rather than becoming a FAILED result.
        If SqlTransObj Is Nothing Then
            sqlCmd = New SqlClient.SqlCommand
            sqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.CommandTimeout = CommandTimeout
            sqlCmd.CommandText = FSecurity_BranchSA
            sqlCmd.Connection.Open()
        Else
            ' The shared command is reused across calls, so its type, timeout and text are set
            ' again on every call.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_BranchSA
        End If

        Try
            If SqlTransObj Is Nothing Then
                sqlDr = sqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clears parameters left on the shared command by an earlier call such as Insert
                ' or Update, so they are not sent with this query.
                SqlTransObj.SqlCmd.Parameters.Clear()
                sqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult replaces Rows with the returned rows and reports whether at least one
            ' was read.
            lRet.IsHasResult = AssignResult(sqlDr)
            sqlDr.Close() : sqlDr = Nothing
            If Rows.Count = 0 Then
                lRet.Result = RESULTTYPE.EMPTY
            Else
                lRet.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' The reader can still be open if AssignResult threw part-way; closing it releases the
            ' connection for the cleanup below, and Rows keeps the rows read before the error.
            If sqlDr IsNot Nothing Then sqlDr.Close()
            lRet.MessageException = ex.Message
            lRet.Result = RESULTTYPE.FAILED
        End Try
        ' Only a connection created by this call is closed and its command disposed; in
        ' transaction mode the shared objects stay open for the caller's later calls.
        If SqlTransObj Is Nothing Then
            sqlCmd.Connection.Close()
            sqlCmd.Dispose()
        End If
        LastExecutionResult = lRet
        Return lRet
    End Function

    ''' <summary>
    ''' Loads the rows whose BranchCode equals pBranchCode. The key goes in as a VarChar parameter
    ''' rather than into the SQL text, and Result is EMPTY when no row matches.
    ''' </summary>
    Public Function GetDataByKey(ByVal pBranchCode As String) As ExecutionResult
        Dim lRet As ExecutionResult = New ExecutionResult
        Dim sqlCmd As SqlClient.SqlCommand = Nothing
        Dim sqlDr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            sqlCmd = New SqlClient.SqlCommand
            sqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.CommandTimeout = CommandTimeout
            sqlCmd.CommandText = FSecurity_BranchSK
            sqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_BranchSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' Parameters(0) is the parameter just added, because the fresh command has no
                ' others.
                sqlCmd.Parameters.Add("@pBranchCode", SqlDbType.VarChar) : sqlCmd.Parameters(0).Value = pBranchCode
                sqlDr = sqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clearing before adding keeps @pBranchCode at index 0 on the shared command.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pBranchCode", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(0).Value = pBranchCode
                sqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            lRet.IsHasResult = AssignResult(sqlDr)
            sqlDr.Close() : sqlDr = Nothing
            If Rows.Count = 0 Then
                lRet.Result = RESULTTYPE.EMPTY
            Else
                lRet.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If sqlDr IsNot Nothing Then sqlDr.Close()
            lRet.MessageException = ex.Message
            lRet.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            sqlCmd.Connection.Close()
            sqlCmd.Dispose()
        End If
        LastExecutionResult = lRet
        Return lRet
    End Function

    ''' <summary>
    ''' Loads rows matching Filter. String.Format places Filter as raw SQL text after WHERE, so it
    ''' must be a complete condition, for example [CompanyCode] = 'C1', including any quotes its
    ''' literals need.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim lRet As ExecutionResult = New ExecutionResult
        Dim sqlCmd As SqlClient.SqlCommand = Nothing
        Dim sqlDr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            sqlCmd = New SqlClient.SqlCommand
            sqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.CommandTimeout = CommandTimeout
            ' An empty Filter leaves WHERE with no condition; the server then rejects the
            ' statement inside the Try, and the call ends as FAILED.
            sqlCmd.CommandText = String.Format(FSecurity_BranchSAF, Filter)
            sqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_BranchSAF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                sqlDr = sqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                sqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            lRet.IsHasResult = AssignResult(sqlDr)
            sqlDr.Close() : sqlDr = Nothing
            If Rows.Count = 0 Then
                lRet.Result = RESULTTYPE.EMPTY
            Else
                lRet.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If sqlDr IsNot Nothing Then sqlDr.Close()
            lRet.MessageException = ex.Message
            lRet.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            sqlCmd.Connection.Close()
            sqlCmd.Dispose()
        End If
        LastExecutionResult = lRet
        Return lRet
    End Function
    ''' <summary>
    ''' Works like GetDataFilter but returns at most NumberOfRows rows. Filter fills {0} and
    ''' NumberOfRows fills {1}, so [CompanyCode] = 'C1' with 5 gives SELECT TOP 5 ... WHERE
    ''' [CompanyCode] = 'C1';.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim lRet As ExecutionResult = New ExecutionResult
        Dim sqlCmd As SqlClient.SqlCommand = Nothing
        Dim sqlDr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            sqlCmd = New SqlClient.SqlCommand
            sqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.CommandTimeout = CommandTimeout
            sqlCmd.CommandText = String.Format(FSecurity_BranchSAFTOPN, Filter, NumberOfRows)
            sqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_BranchSAFTOPN, Filter, NumberOfRows)
        End If

        Try
            If SqlTransObj Is Nothing Then
                sqlDr = sqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                sqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            lRet.IsHasResult = AssignResult(sqlDr)
            sqlDr.Close() : sqlDr = Nothing
            If Rows.Count = 0 Then
                lRet.Result = RESULTTYPE.EMPTY
            Else
                lRet.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If sqlDr IsNot Nothing Then sqlDr.Close()
            lRet.MessageException = ex.Message
            lRet.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            sqlCmd.Connection.Close()
            sqlCmd.Dispose()
        End If
        LastExecutionResult = lRet
        Return lRet
    End Function
    ''' <summary>
    ''' Inserts one record from 14 loosely typed values and reloads it into Rows through the batch's
    ''' trailing SELECT. An argument passed as Nothing is sent as DBNull.Value, that is SQL NULL.
    ''' </summary>
    Public Function Insert(ByVal pBranchCode As Object, ByVal pBranchName As Object, ByVal pCompanyCode As Object, ByVal pAddress1 As Object, ByVal pAddress2 As Object, ByVal pPhone1 As Object, ByVal pPhone2 As Object, ByVal pInfo1 As Object, ByVal pInfo2 As Object, ByVal pHeadOffice As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
        Dim lRet As ExecutionResult = New ExecutionResult
        Dim sqlCmd As SqlClient.SqlCommand = Nothing
        Dim sqlDr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            sqlCmd = New SqlClient.SqlCommand
            sqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.CommandTimeout = CommandTimeout
            sqlCmd.CommandText = FSecurity_BranchI
            sqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_BranchI
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' Parameter indexes 0 to 13 follow the Add order, so adding a parameter in the
                ' middle means renumbering every index after it, in both branches.
                sqlCmd.Parameters.Add("@pBranchCode", SqlDbType.VarChar) : sqlCmd.Parameters(0).Value = IIf(pBranchCode Is Nothing, DBNull.Value, pBranchCode)
                sqlCmd.Parameters.Add("@pBranchName", SqlDbType.VarChar) : sqlCmd.Parameters(1).Value = IIf(pBranchName Is Nothing, DBNull.Value, pBranchName)
                sqlCmd.Parameters.Add("@pCompanyCode", SqlDbType.VarChar) : sqlCmd.Parameters(2).Value = IIf(pCompanyCode Is Nothing, DBNull.Value, pCompanyCode)
                sqlCmd.Parameters.Add("@pAddress1", SqlDbType.VarChar) : sqlCmd.Parameters(3).Value = IIf(pAddress1 Is Nothing, DBNull.Value, pAddress1)
                sqlCmd.Parameters.Add("@pAddress2", SqlDbType.VarChar) : sqlCmd.Parameters(4).Value = IIf(pAddress2 Is Nothing, DBNull.Value, pAddress2)
                sqlCmd.Parameters.Add("@pPhone1", SqlDbType.VarChar) : sqlCmd.Parameters(5).Value = IIf(pPhone1 Is Nothing, DBNull.Value, pPhone1)
                sqlCmd.Parameters.Add("@pPhone2", SqlDbType.VarChar) : sqlCmd.Parameters(6).Value = IIf(pPhone2 Is Nothing, DBNull.Value, pPhone2)
                sqlCmd.Parameters.Add("@pInfo1", SqlDbType.VarChar) : sqlCmd.Parameters(7).Value = IIf(pInfo1 Is Nothing, DBNull.Value, pInfo1)
                sqlCmd.Parameters.Add("@pInfo2", SqlDbType.VarChar) : sqlCmd.Parameters(8).Value = IIf(pInfo2 Is Nothing, DBNull.Value, pInfo2)
                sqlCmd.Parameters.Add("@pHeadOffice", SqlDbType.VarChar) : sqlCmd.Parameters(9).Value = IIf(pHeadOffice Is Nothing, DBNull.Value, pHeadOffice)
                sqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar) : sqlCmd.Parameters(10).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                ' @pCO and @pMO are DateTime parameters; a value that cannot be converted to a
                ' date fails when the command executes, inside the Try, giving FAILED.
                sqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime) : sqlCmd.Parameters(11).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                sqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar) : sqlCmd.Parameters(12).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                sqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime) : sqlCmd.Parameters(13).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                sqlDr = sqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pBranchCode", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pBranchCode Is Nothing, DBNull.Value, pBranchCode)
                SqlTransObj.SqlCmd.Parameters.Add("@pBranchName", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pBranchName Is Nothing, DBNull.Value, pBranchName)
                SqlTransObj.SqlCmd.Parameters.Add("@pCompanyCode", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pCompanyCode Is Nothing, DBNull.Value, pCompanyCode)
                SqlTransObj.SqlCmd.Parameters.Add("@pAddress1", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pAddress1 Is Nothing, DBNull.Value, pAddress1)
                SqlTransObj.SqlCmd.Parameters.Add("@pAddress2", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pAddress2 Is Nothing, DBNull.Value, pAddress2)
                SqlTransObj.SqlCmd.Parameters.Add("@pPhone1", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pPhone1 Is Nothing, DBNull.Value, pPhone1)
                SqlTransObj.SqlCmd.Parameters.Add("@pPhone2", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pPhone2 Is Nothing, DBNull.Value, pPhone2)
                SqlTransObj.SqlCmd.Parameters.Add("@pInfo1", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pInfo1 Is Nothing, DBNull.Value, pInfo1)
                SqlTransObj.SqlCmd.Parameters.Add("@pInfo2", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pInfo2 Is Nothing, DBNull.Value, pInfo2)
                SqlTransObj.SqlCmd.Parameters.Add("@pHeadOffice", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pHeadOffice Is Nothing, DBNull.Value, pHeadOffice)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                sqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' IsHasResult is True when the SELECT after the INSERT found the key, confirming that
            ' the new row reads back.
            lRet.IsHasResult = AssignResult(sqlDr)
            sqlDr.Close() : sqlDr = Nothing
            ' SUCCESS is set whenever no exception occurred, however many rows the SELECT
            ' returned; a constraint violation raised by the server arrives as an exception and so
            ' as FAILED.
            lRet.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If sqlDr IsNot Nothing Then sqlDr.Close()
            lRet.MessageException = ex.Message
            lRet.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            sqlCmd.Connection.Close()
            sqlCmd.Dispose()
        End If
        LastExecutionResult = lRet
        Return lRet
    End Function
    ''' <summary>
    ''' Deletes the rows with the given BranchCode. The batch selects them first, so afterwards Rows
    ''' holds the deleted records and IsHasResult tells whether any existed. A missing key still
    ''' yields SUCCESS with IsHasResult False.
    ''' </summary>
    Public Function DeleteByKey(ByVal pBranchCode As String) As ExecutionResult
        Dim lRet As ExecutionResult = New ExecutionResult
        Dim sqlCmd As SqlClient.SqlCommand = Nothing
        Dim sqlDr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            sqlCmd = New SqlClient.SqlCommand
            sqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.CommandTimeout = CommandTimeout
            sqlCmd.CommandText = FSecurity_BranchD
            sqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_BranchD
        End If

        Try
            If SqlTransObj Is Nothing Then
                sqlCmd.Parameters.Add("@pBranchCode", SqlDbType.VarChar) : sqlCmd.Parameters(0).Value = pBranchCode
                sqlDr = sqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pBranchCode", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(0).Value = pBranchCode
                sqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            lRet.IsHasResult = AssignResult(sqlDr)
            sqlDr.Close() : sqlDr = Nothing
            lRet.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If sqlDr IsNot Nothing Then sqlDr.Close()
            lRet.MessageException = ex.Message
            lRet.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            sqlCmd.Connection.Close()
            sqlCmd.Dispose()
        End If
        LastExecutionResult = lRet
        Return lRet
    End Function
    ''' <summary>
    ''' Deletes the rows matching Filter. {0} appears twice in the template, so the same condition
    ''' drives both the SELECT that captures the rows into Rows and the DELETE.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim lRet As ExecutionResult = New ExecutionResult
        Dim sqlCmd As SqlClient.SqlCommand = Nothing
        Dim sqlDr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            sqlCmd = New SqlClient.SqlCommand
            sqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.CommandTimeout = CommandTimeout
            sqlCmd.CommandText = String.Format(FSecurity_BranchDF, Filter)
            sqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_BranchDF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                sqlDr = sqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                sqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            lRet.IsHasResult = AssignResult(sqlDr)
            sqlDr.Close() : sqlDr = Nothing
            lRet.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If sqlDr IsNot Nothing Then sqlDr.Close()
            lRet.MessageException = ex.Message
            lRet.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            sqlCmd.Connection.Close()
            sqlCmd.Dispose()
        End If
        LastExecutionResult = lRet
        Return lRet
    End Function

    ''' <summary>
    ''' Empties the table with TRUNCATE TABLE; no result set comes back, so AssignResult leaves Rows
    ''' empty and IsHasResult False.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim lRet As ExecutionResult = New ExecutionResult
        Dim sqlCmd As SqlClient.SqlCommand = Nothing
        Dim sqlDr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            sqlCmd = New SqlClient.SqlCommand
            sqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.CommandTimeout = CommandTimeout
            sqlCmd.CommandText = FSecurity_BranchT
            sqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_BranchT
        End If

        Try
            If SqlTransObj Is Nothing Then
                sqlDr = sqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                sqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            lRet.IsHasResult = AssignResult(sqlDr)
            sqlDr.Close() : sqlDr = Nothing
            lRet.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If sqlDr IsNot Nothing Then sqlDr.Close()
            lRet.MessageException = ex.Message
            lRet.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            sqlCmd.Connection.Close()
            sqlCmd.Dispose()
        End If
        LastExecutionResult = lRet
        Return lRet
    End Function

    ''' <summary>
    ''' Key of the record opened by BeginUpdate. Update uses it in its WHERE clause and moves it to
    ''' the new BranchCode after a successful write.
    ''' </summary>
    Private pkBranchCode As String = Nothing
    ''' <summary>
    ''' Stores pBranchCode before querying, so the key stays set even when no row matches or the
    ''' query fails, and Update will still run against it.
    ''' </summary>
    Public Function BeginUpdate(ByVal pBranchCode As String) As ExecutionResult
        pkBranchCode = pBranchCode
        Dim lRet As ExecutionResult = New ExecutionResult
        Dim sqlCmd As SqlClient.SqlCommand = Nothing
        Dim sqlDr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            sqlCmd = New SqlClient.SqlCommand
            sqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.CommandTimeout = CommandTimeout
            sqlCmd.CommandText = FSecurity_BranchSK
            sqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_BranchSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                sqlCmd.Parameters.Add("@pBranchCode", SqlDbType.VarChar) : sqlCmd.Parameters(0).Value = pBranchCode
                sqlDr = sqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pBranchCode", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(0).Value = pBranchCode
                sqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Unlike the other reads, this one leaves Rows empty and loads the record into
            ' UpdateRow. UpdateRow is first replaced by a new instance so that no field from an
            ' earlier edit carries over.
            Rows.Clear()
            UpdateRow = New Security_BranchRow
            ' Starts as EMPTY and becomes SUCCESS once a row is read. If no row matches, UpdateRow
            ' stays a blank new record; if several match, the last one read remains.
            lRet.Result = RESULTTYPE.EMPTY
            Do While sqlDr.Read()
                ' BranchCode, BranchName, CB and CO are read without a DBNull check, so they are
                ' expected to hold values; the other columns map NULL to Nothing.
                UpdateRow.BranchCode = sqlDr(0)
                UpdateRow.BranchName = sqlDr(1)
                UpdateRow.CompanyCode = IIf(sqlDr.IsDBNull(2), Nothing, sqlDr(2))
                UpdateRow.Address1 = IIf(sqlDr.IsDBNull(3), Nothing, sqlDr(3))
                UpdateRow.Address2 = IIf(sqlDr.IsDBNull(4), Nothing, sqlDr(4))
                UpdateRow.Phone1 = IIf(sqlDr.IsDBNull(5), Nothing, sqlDr(5))
                UpdateRow.Phone2 = IIf(sqlDr.IsDBNull(6), Nothing, sqlDr(6))
                UpdateRow.Info1 = IIf(sqlDr.IsDBNull(7), Nothing, sqlDr(7))
                UpdateRow.Info2 = IIf(sqlDr.IsDBNull(8), Nothing, sqlDr(8))
                UpdateRow.HeadOffice = IIf(sqlDr.IsDBNull(9), Nothing, sqlDr(9))
                UpdateRow.CB = sqlDr(10)
                UpdateRow.CO = sqlDr(11)
                UpdateRow.MB = IIf(sqlDr.IsDBNull(12), Nothing, sqlDr(12))
                UpdateRow.MO = IIf(sqlDr.IsDBNull(13), Nothing, sqlDr(13))
                lRet.Result = RESULTTYPE.SUCCESS
            Loop
            sqlDr.Close() : sqlDr = Nothing
        Catch ex As Exception
            If sqlDr IsNot Nothing Then sqlDr.Close()
            lRet.MessageException = ex.Message
            lRet.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            sqlCmd.Connection.Close()
            sqlCmd.Dispose()
        End If
        LastExecutionResult = lRet
        Return lRet
    End Function

    Public Function Update() As ExecutionResult
        ' With String operands VB treats Nothing and an empty string as equal. So an unset or
        ' empty key makes this return a new ExecutionResult at once, without touching the database
        ' or LastExecutionResult.
        If pkBranchCode = Nothing Then
            Return New ExecutionResult
        End If
        Dim lRet As ExecutionResult = New ExecutionResult
        Dim sqlCmd As SqlClient.SqlCommand = Nothing
        Dim sqlDr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            sqlCmd = New SqlClient.SqlCommand
            sqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.CommandTimeout = CommandTimeout
            sqlCmd.CommandText = FSecurity_BranchU
            sqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_BranchU
        End If

        Try
            If SqlTransObj Is Nothing Then
                GetDataByKey(pkBranchCode)
                ' @pkBranchCode is the key remembered by BeginUpdate and picks the row to change.
                ' @ppkBranchCode is UpdateRow.BranchCode and becomes the stored key, so a key can
                ' be renamed. For example, BeginUpdate(B01), then UpdateRow.BranchCode set to B02,
                ' then Update rewrites the B01 row as B02.
                sqlCmd.Parameters.Add("@pkBranchCode", SqlDbType.VarChar) : sqlCmd.Parameters(0).Value = pkBranchCode
                sqlCmd.Parameters.Add("@ppkBranchCode", SqlDbType.VarChar) : sqlCmd.Parameters(1).Value = UpdateRow.BranchCode
                ' BranchName, CB and CO are sent as they are, while the other nullable fields map
                ' Nothing to DBNull.Value as Insert does.
                sqlCmd.Parameters.Add("@pBranchName", SqlDbType.VarChar) : sqlCmd.Parameters(2).Value = UpdateRow.BranchName
                sqlCmd.Parameters.Add("@pCompanyCode", SqlDbType.VarChar) : sqlCmd.Parameters(3).Value = IIf(UpdateRow.CompanyCode Is Nothing, DBNull.Value, UpdateRow.CompanyCode)
                sqlCmd.Parameters.Add("@pAddress1", SqlDbType.VarChar) : sqlCmd.Parameters(4).Value = IIf(UpdateRow.Address1 Is Nothing, DBNull.Value, UpdateRow.Address1)
                sqlCmd.Parameters.Add("@pAddress2", SqlDbType.VarChar) : sqlCmd.Parameters(5).Value = IIf(UpdateRow.Address2 Is Nothing, DBNull.Value, UpdateRow.Address2)
                sqlCmd.Parameters.Add("@pPhone1", SqlDbType.VarChar) : sqlCmd.Parameters(6).Value = IIf(UpdateRow.Phone1 Is Nothing, DBNull.Value, UpdateRow.Phone1)
                sqlCmd.Parameters.Add("@pPhone2", SqlDbType.VarChar) : sqlCmd.Parameters(7).Value = IIf(UpdateRow.Phone2 Is Nothing, DBNull.Value, UpdateRow.Phone2)
                sqlCmd.Parameters.Add("@pInfo1", SqlDbType.VarChar) : sqlCmd.Parameters(8).Value = IIf(UpdateRow.Info1 Is Nothing, DBNull.Value, UpdateRow.Info1)
                sqlCmd.Parameters.Add("@pInfo2", SqlDbType.VarChar) : sqlCmd.Parameters(9).Value = IIf(UpdateRow.Info2 Is Nothing, DBNull.Value, UpdateRow.Info2)
                sqlCmd.Parameters.Add("@pHeadOffice", SqlDbType.VarChar) : sqlCmd.Parameters(10).Value = IIf(UpdateRow.HeadOffice Is Nothing, DBNull.Value, UpdateRow.HeadOffice)
                sqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar) : sqlCmd.Parameters(11).Value = UpdateRow.CB
                sqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime) : sqlCmd.Parameters(12).Value = UpdateRow.CO
                sqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar) : sqlCmd.Parameters(13).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                sqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime) : sqlCmd.Parameters(14).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                sqlDr = sqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                ' The transaction branch binds the same 15 parameters in the same order, after
                ' clearing any left by an earlier call.
                SqlTransObj.SqlCmd.Parameters.Add("@pkBranchCode", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(0).Value = pkBranchCode
                SqlTransObj.SqlCmd.Parameters.Add("@ppkBranchCode", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.BranchCode
                SqlTransObj.SqlCmd.Parameters.Add("@pBranchName", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.BranchName
                SqlTransObj.SqlCmd.Parameters.Add("@pCompanyCode", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.CompanyCode Is Nothing, DBNull.Value, UpdateRow.CompanyCode)
                SqlTransObj.SqlCmd.Parameters.Add("@pAddress1", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.Address1 Is Nothing, DBNull.Value, UpdateRow.Address1)
                SqlTransObj.SqlCmd.Parameters.Add("@pAddress2", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.Address2 Is Nothing, DBNull.Value, UpdateRow.Address2)
                SqlTransObj.SqlCmd.Parameters.Add("@pPhone1", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.Phone1 Is Nothing, DBNull.Value, UpdateRow.Phone1)
                SqlTransObj.SqlCmd.Parameters.Add("@pPhone2", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Phone2 Is Nothing, DBNull.Value, UpdateRow.Phone2)
                SqlTransObj.SqlCmd.Parameters.Add("@pInfo1", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.Info1 Is Nothing, DBNull.Value, UpdateRow.Info1)
                SqlTransObj.SqlCmd.Parameters.Add("@pInfo2", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.Info2 Is Nothing, DBNull.Value, UpdateRow.Info2)
                SqlTransObj.SqlCmd.Parameters.Add("@pHeadOffice", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.HeadOffice Is Nothing, DBNull.Value, UpdateRow.HeadOffice)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(11).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(12).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                sqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' The batch's SELECT reads the row back by its new key, so Rows receives the updated
            ' record.
            lRet.IsHasResult = AssignResult(sqlDr)
            sqlDr.Close() : sqlDr = Nothing
            ' Runs only when the batch succeeded. Moving the remembered key to the new BranchCode
            ' keeps a second Update, made without BeginUpdate, aimed at the same row; in the
            ' example, pkBranchCode becomes B02.
            pkBranchCode = UpdateRow.BranchCode
            lRet.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If sqlDr IsNot Nothing Then sqlDr.Close()
            lRet.MessageException = ex.Message
            lRet.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            sqlCmd.Connection.Close()
            sqlCmd.Dispose()
        End If
        LastExecutionResult = lRet
        Return lRet
    End Function
    ''' <summary>
    ''' Applies SetValues, raw SQL assignments such as [Phone1] = '123', to the rows matching
    ''' Filter; Filter fills both {0} slots and SetValues fills {1}.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim lRet As ExecutionResult = New ExecutionResult
        Dim sqlCmd As SqlClient.SqlCommand = Nothing
        Dim sqlDr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            sqlCmd = New SqlClient.SqlCommand
            sqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.CommandTimeout = CommandTimeout
            sqlCmd.CommandText = String.Format(FSecurity_BranchUF, Filter, SetValues)
            sqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_BranchUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                sqlDr = sqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                sqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' The SELECT runs before the UPDATE in the batch, so Rows holds the matching rows with
            ' their values from before the change.
            lRet.IsHasResult = AssignResult(sqlDr)
            sqlDr.Close() : sqlDr = Nothing
            lRet.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If sqlDr IsNot Nothing Then sqlDr.Close()
            lRet.MessageException = ex.Message
            lRet.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            sqlCmd.Connection.Close()
            sqlCmd.Dispose()
        End If
        LastExecutionResult = lRet
        Return lRet
    End Function

    ''' <summary>
    ''' Writes every row queued in InsertRow to the table with SqlBulkCopy, building an in-memory
    ''' DataTable first. Nothing is read back, so Rows is left as it was.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim lRet As ExecutionResult = New ExecutionResult
        Try
            Dim lTbl As DataTable = New DataTable("Security_Branch")
            ' Without ColumnMappings, SqlBulkCopy maps source to destination columns by ordinal,
            ' so this column order must match the table's column order.
            lTbl.Columns.Add("BranchCode")
            lTbl.Columns.Add("BranchName")
            lTbl.Columns.Add("CompanyCode")
            lTbl.Columns.Add("Address1")
            lTbl.Columns.Add("Address2")
            lTbl.Columns.Add("Phone1")
            lTbl.Columns.Add("Phone2")
            lTbl.Columns.Add("Info1")
            lTbl.Columns.Add("Info2")
            lTbl.Columns.Add("HeadOffice")
            lTbl.Columns.Add("CB")
            lTbl.Columns.Add("CO")
            lTbl.Columns.Add("MB")
            lTbl.Columns.Add("MO")
            ' RowArray must supply 14 values in the same order as the columns above, since
            ' DataRowCollection.Add assigns them by position.
            For Each lItem As Security_BranchRow In InsertRow
                lTbl.Rows.Add(lItem.RowArray)
            Next
            ' Without a transaction, the copy gets its own connection, opened here and disposed by
            ' the Using blocks. With one, it joins the caller's connection and transaction, so the
            ' rows commit or roll back with the caller's other work.
            If SqlTransObj Is Nothing Then
                Using lConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(ConnectionString)
                    lConn.Open()
                    Using sqlBulk As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(lConn)
                        sqlBulk.DestinationTableName = "Security_Branch"
                        sqlBulk.WriteToServer(lTbl)
                    End Using
                    lTbl.Dispose()
                    lRet.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                Using sqlBulk As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(SqlTransObj.SqlCon, SqlClient.SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    sqlBulk.DestinationTableName = "Security_Branch"
                    sqlBulk.WriteToServer(lTbl)
                End Using
                lTbl.Dispose()
                lRet.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only after a successful copy, so on failure the queued rows stay in
            ' InsertRow for another attempt.
            InsertRow.Clear()
        Catch ex As Exception
            lRet.MessageException = ex.Message
            lRet.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = lRet
        Return lRet
    End Function

    ''' <summary>
    ''' Returns True when a row with this BranchCode already exists, found by running GetDataByKey.
    ''' As a side effect, Rows and LastExecutionResult are replaced with that lookup's outcome.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pBranchCode As String) As Boolean
        Try
            Dim lRet As ExecutionResult = GetDataByKey(pBranchCode)
            If lRet.IsHasResult Then
                Return True
            End If
            Return False
        Catch ex As Exception
            ' Only exceptions that escape GetDataByKey reach here, such as a failure to open the
            ' connection, and they are rethrown unchanged.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Turns a reader into Rows for the read, insert, delete, truncate and update methods. It reads
    ''' columns by ordinal, so every SELECT in the query fields must list the 14 columns in exactly
    ''' this order.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlClient.SqlDataReader) As Boolean
        ' Clearing first means Rows reflects only the latest result set, and an empty result
        ' leaves it empty.
        Rows.Clear()
        Do While Dr.Read()
            Dim lRow As Security_BranchRow = New Security_BranchRow
            lRow.BranchCode = Dr(0)
            lRow.BranchName = Dr(1)
            ' Nullable columns map DBNull to Nothing; ordinals 0, 1, 10 and 11 are read directly
            ' and are expected to be non-null.
            lRow.CompanyCode = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            lRow.Address1 = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            lRow.Address2 = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            lRow.Phone1 = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            lRow.Phone2 = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            lRow.Info1 = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            lRow.Info2 = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            lRow.HeadOffice = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            lRow.CB = Dr(10)
            lRow.CO = Dr(11)
            lRow.MB = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
            lRow.MO = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
            Rows.Add(lRow)
        Loop
        ' True when at least one row was read; callers store this as IsHasResult.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Each SELECT in these templates lists the same 14 columns in the order AssignResult reads
    ''' them; {0} and {1} are String.Format slots, and @-names are command parameters.
    ''' </summary>
    Private FSecurity_BranchSA As String = "SELECT [BranchCode], [BranchName], [CompanyCode], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HeadOffice], [CB], [CO], [MB], [MO] FROM [Security_Branch];"
    Private FSecurity_BranchSAF As String = "SELECT [BranchCode], [BranchName], [CompanyCode], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HeadOffice], [CB], [CO], [MB], [MO] FROM [Security_Branch] WHERE {0};"
    ''' <summary>
    ''' TOP without ORDER BY leaves the choice of which rows come back to the server.
    ''' </summary>
    Private FSecurity_BranchSAFTOPN As String = "SELECT TOP {1} [BranchCode], [BranchName], [CompanyCode], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HeadOffice], [CB], [CO], [MB], [MO] FROM [Security_Branch] WHERE {0};"
    Private FSecurity_BranchSK As String = "SELECT [BranchCode], [BranchName], [CompanyCode], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HeadOffice], [CB], [CO], [MB], [MO] FROM [Security_Branch] WHERE [BranchCode] = @pBranchCode;"
    ''' <summary>
    ''' The INSERT is followed by a SELECT of the new key, which is what gives Insert a result set
    ''' to read.
    ''' </summary>
    Private FSecurity_BranchI As String = "INSERT INTO [Security_Branch] ([BranchCode], [BranchName], [CompanyCode], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HeadOffice], [CB], [CO], [MB], [MO]) VALUES (@pBranchCode, @pBranchName, @pCompanyCode, @pAddress1, @pAddress2, @pPhone1, @pPhone2, @pInfo1, @pInfo2, @pHeadOffice, @pCB, @pCO, @pMB, @pMO); SELECT [BranchCode], [BranchName], [CompanyCode], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HeadOffice], [CB], [CO], [MB], [MO] FROM [Security_Branch] WHERE [BranchCode] = @pBranchCode;"
    ''' <summary>
    ''' The SELECT precedes the DELETE, so the reader carries the rows as they were just before
    ''' removal.
    ''' </summary>
    Private FSecurity_BranchD As String = "SELECT [BranchCode], [BranchName], [CompanyCode], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HeadOffice], [CB], [CO], [MB], [MO] FROM [Security_Branch] WHERE [BranchCode] = @pBranchCode; DELETE FROM [Security_Branch] WHERE [BranchCode] = @pBranchCode;"
    Private FSecurity_BranchDF As String = "SELECT [BranchCode], [BranchName], [CompanyCode], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HeadOffice], [CB], [CO], [MB], [MO] FROM [Security_Branch] WHERE {0}; DELETE FROM [Security_Branch] WHERE {0};"
    Private FSecurity_BranchT As String = "TRUNCATE TABLE [Security_Branch];"
    Private FSecurity_BranchU As String = "UPDATE [Security_Branch] SET [BranchCode] = @ppkBranchCode, [BranchName] = @pBranchName, [CompanyCode] = @pCompanyCode, [Address1] = @pAddress1, [Address2] = @pAddress2, [Phone1] = @pPhone1, [Phone2] = @pPhone2, [Info1] = @pInfo1, [Info2] = @pInfo2, [HeadOffice] = @pHeadOffice, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [BranchCode] = @pkBranchCode; SELECT [BranchCode], [BranchName], [CompanyCode], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HeadOffice], [CB], [CO], [MB], [MO] FROM [Security_Branch] WHERE [BranchCode] = @ppkBranchCode;"
    ''' <summary>
    ''' The filtered SELECT comes before the UPDATE, so it returns the values from before the
    ''' change.
    ''' </summary>
    Private FSecurity_BranchUF As String = "SELECT [BranchCode], [BranchName], [CompanyCode], [Address1], [Address2], [Phone1], [Phone2], [Info1], [Info2], [HeadOffice], [CB], [CO], [MB], [MO] FROM [Security_Branch] WHERE {0}; UPDATE [Security_Branch] SET {1} WHERE {0};"
End Class
