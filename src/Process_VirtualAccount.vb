Imports System.Data.SqlClient
''' <summary>
''' Gateway for the Process_VirtualAccount table. Each public operation builds one SQL batch and
''' runs it either over a fresh connection made from ConnectionString or over the shared command of
''' a SqlTrans. It copies any returned rows into Rows and records the outcome in LastExecutionResult
''' as well as returning it. Editing takes two steps: BeginUpdate loads a row into UpdateRow and
''' remembers its key, the caller edits UpdateRow, and then Update or UpdateNoSelect writes it back.
''' </summary>
Public Class Process_VirtualAccount

    ''' <summary>
    ''' Used only when the instance was built with the connection-string constructor. In transaction
    ''' mode it stays empty and every method takes SqlTransObj's path instead.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the standalone path. With the default CloseConnection,
    ''' closing the reader also closes the connection it opened, so the later explicit Close on that
    ''' connection finds it already closed.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of every database method, so it reflects only the most recent call.
    ''' This includes calls a method makes internally to GetDataByKey, such as those in Update and
    ''' IsKeyAvailable.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult

    ''' <summary>
    ''' Filled by AssignResult from the first result set of each query. It is cleared at the start
    ''' of every AssignResult call and by BeginUpdate, so rows never accumulate across calls.
    ''' </summary>
    Public Rows As New List(Of Process_VirtualAccountRow)
    Public ReadOnly Property Row As Process_VirtualAccountRow
        Get
            ' Shortcut for the first loaded row. Reading it when RowCount is 0 throws
            ' ArgumentOutOfRangeException, so check RowCount or an EMPTY result first.
            Return Rows(0)
        End Get
    End Property
    Public ReadOnly Property RowCount As Integer
        Get
            Return Rows.Count
        End Get
    End Property
    ''' <summary>
    ''' Builds a fresh DataTable on every read, so edits to the returned table never flow back into
    ''' Rows. Columns are created under the raw column names and then renamed to display captions
    ''' through SubColNameList.
    ''' </summary>
    Public ReadOnly Property Process_VirtualAccountDataTable As DataTable
        Get
            Dim output As DataTable = New DataTable("Process_VirtualAccount")
            output.Columns.Add("VACode", GetType(String))
            output.Columns.Add("Bank", GetType(String))
            output.Columns.Add("VAStatus", GetType(String))
            output.Columns.Add("VACompany", GetType(String))
            ' Typed as DateTime here, unlike BulkInsert, whose table uses untyped columns.
            output.Columns.Add("ExpiredDate", GetType(DateTime))

            output.Columns.Add("KodeBooking", GetType(String))
            ' Each loaded row becomes one DataTable row, with values in the same order as the
            ' columns declared above.
            For Each rowItem As Process_VirtualAccountRow In Rows

                ' VB array bounds are inclusive, so v(5) holds six slots, indexes 0 to 5, one for
                ' each column added above.
                Dim v(5) As Object
                v(0) = rowItem.VACode
                v(1) = rowItem.Bank
                v(2) = rowItem.VAStatus
                v(3) = rowItem.VACompany
                v(4) = rowItem.ExpiredDate

                v(5) = rowItem.KodeBooking
                output.Rows.Add(v)

            Next
            ' Rebuilt right before use, so the rename pairs are present even if the caller never
            ' called PrepareNewColName.
            PrepareNewColName()
            ' Renames columns by the pairs in SubColNameList. For example, VACode becomes "V A
            ' Code" and ExpiredDate becomes "Expired Date", while Bank maps to itself.
            Return Common.ReplaceColumnName(output, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Old-to-new column name pairs consumed by Common.ReplaceColumnName. Only PrepareNewColName
    ''' fills it.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)

    Public Sub PrepareNewColName()
        ' Clearing first stops repeated reads of the DataTable property from appending the same
        ' six pairs again.
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("VACode", "V A Code"))
        SubColNameList.Add(New SubsColName("Bank", "Bank"))
        SubColNameList.Add(New SubsColName("VAStatus", "V A Status"))
        SubColNameList.Add(New SubsColName("VACompany", "V A Company"))
        SubColNameList.Add(New SubsColName("ExpiredDate", "Expired Date"))

        SubColNameList.Add(New SubsColName("KodeBooking", "Kode Booking"))

    End Sub
    ''' <summary>
    ''' Working copy for the BeginUpdate/Update cycle. BeginUpdate replaces it with the row read
    ''' from the database and the caller edits its properties. Update and UpdateNoSelect then send
    ''' every field as the new values, key fields included.
    ''' </summary>
    Public UpdateRow As New Process_VirtualAccountRow
    ''' <summary>
    ''' Rows staged by the caller for BulkInsert. The list is emptied only after a successful bulk
    ''' write, so after a failure the same rows are still there for another attempt.
    ''' </summary>
    Public InsertRow As New List(Of Process_VirtualAccountRow)
    ''' <summary>
    ''' When set, every method runs on SqlTransObj.SqlCmd, and BulkInsert uses its SqlCon and
    ''' SqlTrn. No method then opens, closes or disposes a connection itself; whoever owns the
    ''' SqlTrans controls the connection and the transaction.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Standalone mode: each call opens its own SqlConnection from this string, then closes and
    ''' disposes it before returning.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode: all calls share the given SqlTrans command. Several instances built on the
    ''' same SqlTrans therefore run their statements inside one transaction, in the order they are
    ''' called.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Key of the row being edited. BeginUpdate captures it and Update uses it as the WHERE values;
    ''' after a successful update it moves to the row's new key. If any of the three parts is
    ''' Nothing, Update returns without touching the database.
    ''' </summary>
    Private pkVACode As String = Nothing
    Private pkBank As String = Nothing
    Private pkVAStatus As String = Nothing
    ''' <summary>
    ''' Every SELECT text lists the six columns in the same order, because AssignResult and
    ''' BeginUpdate read them by ordinal 0 to 5.
    ''' </summary>
    Private FProcess_VirtualAccountSA As String = "SELECT [VACode], [Bank], [VAStatus], [VACompany], [ExpiredDate], [KodeBooking] FROM [Process_VirtualAccount];"
    ''' <summary>
    ''' String.Format fills {0} with the caller's filter text exactly as given. It must be a
    ''' complete SQL condition, such as [Bank] = 'B1', including its own quoting.
    ''' </summary>
    Private FProcess_VirtualAccountSAF As String = "SELECT [VACode], [Bank], [VAStatus], [VACompany], [ExpiredDate], [KodeBooking] FROM [Process_VirtualAccount] WHERE {0};"
    ''' <summary>
    ''' {1} is the row limit. For example, Filter "[VAStatus] = 'OPEN'" with NumberOfRows 10 gives
    ''' SELECT TOP 10 ... WHERE [VAStatus] = 'OPEN';.
    ''' </summary>
    Private FProcess_VirtualAccountSAFTOPN As String = "SELECT TOP {1} [VACode], [Bank], [VAStatus], [VACompany], [ExpiredDate], [KodeBooking] FROM [Process_VirtualAccount] WHERE {0};"
    Private FProcess_VirtualAccountSK As String = "SELECT [VACode], [Bank], [VAStatus], [VACompany], [ExpiredDate], [KodeBooking] FROM [Process_VirtualAccount] WHERE [VACode] = @pVACode AND [Bank] = @pBank AND [VAStatus] = @pVAStatus;"
    ''' <summary>
    ''' The trailing SELECT by the inserted key makes the reader return the stored row, so after
    ''' Insert, Rows holds what the database actually saved.
    ''' </summary>
    Private FProcess_VirtualAccountI As String = "INSERT INTO [Process_VirtualAccount] ([VACode], [Bank], [VAStatus], [VACompany], [ExpiredDate], [KodeBooking]) VALUES (@pVACode, @pBank, @pVAStatus, @pVACompany, @pExpiredDate, @pKodeBooking); SELECT [VACode], [Bank], [VAStatus], [VACompany], [ExpiredDate], [KodeBooking] FROM [Process_VirtualAccount] WHERE [VACode] = @pVACode AND [Bank] = @pBank AND [VAStatus] = @pVAStatus;"
    ''' <summary>
    ''' With no SELECT the reader yields no rows, so InsertNoSelect reports IsHasResult false even
    ''' when the insert succeeded.
    ''' </summary>
    Private FProcess_VirtualAccountI_NS As String = "INSERT INTO [Process_VirtualAccount] ([VACode], [Bank], [VAStatus], [VACompany], [ExpiredDate], [KodeBooking]) VALUES (@pVACode, @pBank, @pVAStatus, @pVACompany, @pExpiredDate, @pKodeBooking);"

    ''' <summary>
    ''' The SELECT runs before the DELETE with the same key, so the reader returns the row as it was
    ''' just before removal, and Rows then holds the deleted row.
    ''' </summary>
    Private FProcess_VirtualAccountD As String = "SELECT [VACode], [Bank], [VAStatus], [VACompany], [ExpiredDate], [KodeBooking] FROM [Process_VirtualAccount] WHERE [VACode] = @pVACode AND [Bank] = @pBank AND [VAStatus] = @pVAStatus; DELETE FROM [Process_VirtualAccount] WHERE [VACode] = @pVACode AND [Bank] = @pBank AND [VAStatus] = @pVAStatus;"
    ''' <summary>
    ''' {0} appears twice, so one filter both selects and then deletes the same set of rows.
    ''' </summary>
    Private FProcess_VirtualAccountDF As String = "SELECT [VACode], [Bank], [VAStatus], [VACompany], [ExpiredDate], [KodeBooking] FROM [Process_VirtualAccount] WHERE {0}; DELETE FROM [Process_VirtualAccount] WHERE {0};"

    ''' <summary>
    ''' TRUNCATE produces no result set, so Truncate leaves Rows empty.
    ''' </summary>
    Private FProcess_VirtualAccountT As String = "TRUNCATE TABLE [Process_VirtualAccount];"
    Private FProcess_VirtualAccountU As String = "UPDATE [Process_VirtualAccount] SET [VACode] = @ppkVACode, [Bank] = @ppkBank, [VAStatus] = @ppkVAStatus, [VACompany] = @pVACompany, [ExpiredDate] = @pExpiredDate, [KodeBooking] = @pKodeBooking WHERE [VACode] = @pkVACode AND [Bank] = @pkBank AND [VAStatus] = @pkVAStatus; SELECT [VACode], [Bank], [VAStatus], [VACompany], [ExpiredDate], [KodeBooking] FROM [Process_VirtualAccount] WHERE [VACode] = @ppkVACode AND [Bank] = @ppkBank AND [VAStatus] = @ppkVAStatus;"
    Private FProcess_VirtualAccountU_NS As String = "UPDATE [Process_VirtualAccount] SET [VACode] = @ppkVACode, [Bank] = @ppkBank, [VAStatus] = @ppkVAStatus, [VACompany] = @pVACompany, [ExpiredDate] = @pExpiredDate, [KodeBooking] = @pKodeBooking WHERE [VACode] = @pkVACode AND [Bank] = @pkBank AND [VAStatus] = @pkVAStatus;"
    ''' <summary>
    ''' The SELECT comes before the UPDATE, so the returned rows hold the values from before the
    ''' change. {1} is a raw SET list, such as [VAStatus] = 'PAID'.
    ''' </summary>
    Private FProcess_VirtualAccountUF As String = "SELECT [VACode], [Bank], [VAStatus], [VACompany], [ExpiredDate], [KodeBooking] FROM [Process_VirtualAccount] WHERE {0}; UPDATE [Process_VirtualAccount] SET {1} WHERE {0};"

    ''' <summary>
    ''' Loads every row of the table into Rows. Result is EMPTY for an empty table and SUCCESS
    ''' otherwise; it is FAILED, with MessageException set, when the query throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim output As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            With cmd
                ' The connection is created and opened before the Try. A malformed connection
                ' string or an unreachable server therefore escapes as an exception rather than
                ' becoming a FAILED result.
                .Connection = New SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountSA
                .Connection.Open()
            End With
        Else
            ' The shared command keeps whatever parameters the previous call left on it, which is
            ' why each transaction-path branch clears them before executing.
            With SqlTransObj.SqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountSA
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' This query has no parameters; clearing removes any left over from an earlier
                ' keyed call on the shared command.
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult replaces Rows with the rows read and reports whether any came back.
            output.IsHasResult = AssignResult(dr)
            ' The reader is closed before the connection is closed below. Under CloseConnection
            ' this close also releases the standalone connection.
            dr.Close()
            dr = Nothing
            ' An empty table is not treated as an error: it comes back as EMPTY with no
            ' MessageException.
            If Rows.Count = 0 Then
                output.Result = RESULTTYPE.EMPTY
            Else
                output.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' The reader may still be open if the failure happened while reading. Closing it frees
            ' the shared command for the next call in transaction mode.
            If dr IsNot Nothing Then dr.Close()
            output.MessageException = ex.Message
            output.Result = RESULTTYPE.FAILED

        End Try

        ' Only the standalone path owns cmd. In transaction mode cmd stays Nothing and the shared
        ' connection is left open.
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = output
        Return output
    End Function


    ''' <summary>
    ''' Reads the row whose three key columns equal all three arguments. Result is EMPTY when no
    ''' such row exists, and IsHasResult tells the same thing as a Boolean.
    ''' </summary>
    Public Function GetDataByKey(ByVal pVACode As String, ByVal pBank As String, ByVal pVAStatus As String) As ExecutionResult
        Dim output As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            With cmd
                .Connection = New SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountSK
                .Connection.Open()
            End With
        Else
            With SqlTransObj.SqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountSK
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' Each parameter is addressed by index right after its Add, so the Add order must
                ' stay VACode, Bank, VAStatus. A key passed as Nothing leaves its parameter
                ' without a value, which SqlClient reports as not supplied; the Catch turns that
                ' into FAILED.
                cmd.Parameters.Add("@pVACode", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pVACode
                cmd.Parameters.Add("@pBank", SqlDbType.VarChar)
                cmd.Parameters(1).Value = pBank
                cmd.Parameters.Add("@pVAStatus", SqlDbType.VarChar)
                cmd.Parameters(2).Value = pVAStatus

                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Same parameters as the standalone branch, added to the shared command after
                ' clearing whatever an earlier call left there.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pVACode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pVACode
                SqlTransObj.SqlCmd.Parameters.Add("@pBank", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = pBank
                SqlTransObj.SqlCmd.Parameters.Add("@pVAStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = pVAStatus

                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            output.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            If Rows.Count = 0 Then
                output.Result = RESULTTYPE.EMPTY
            Else
                output.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            output.MessageException = ex.Message
            output.Result = RESULTTYPE.FAILED

        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = output
        Return output
    End Function


    ''' <summary>
    ''' Filter becomes the WHERE clause word for word. A filter that matches nothing gives EMPTY,
    ''' and malformed SQL surfaces as FAILED with the server's message.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim output As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            With cmd
                .Connection = New SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = String.Format(FProcess_VirtualAccountSAF, Filter)
                .Connection.Open()
            End With
        Else
            With SqlTransObj.SqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = String.Format(FProcess_VirtualAccountSAF, Filter)
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            output.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            If Rows.Count = 0 Then
                output.Result = RESULTTYPE.EMPTY
            Else
                output.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            output.MessageException = ex.Message
            output.Result = RESULTTYPE.FAILED

        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = output
        Return output
    End Function

    ''' <summary>
    ''' NumberOfRows is written into the text as TOP n. No ORDER BY is added, so the server decides
    ''' which n rows return; TOP 0 returns none and gives EMPTY.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim output As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            With cmd
                .Connection = New SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                ' String.Format fills {0} with Filter and {1} with the decimal text of
                ' NumberOfRows.
                .CommandText = String.Format(FProcess_VirtualAccountSAFTOPN, Filter, NumberOfRows)
                .Connection.Open()
            End With
        Else
            With SqlTransObj.SqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = String.Format(FProcess_VirtualAccountSAFTOPN, Filter, NumberOfRows)
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            output.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            If Rows.Count = 0 Then
                output.Result = RESULTTYPE.EMPTY
            Else
                output.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            output.MessageException = ex.Message
            output.Result = RESULTTYPE.FAILED

        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = output
        Return output
    End Function
    ''' <summary>
    ''' The parameters are Object so that callers can pass Nothing for any column. Result is SUCCESS
    ''' whenever the batch runs, and Rows then holds the inserted row as read back by its key.
    ''' </summary>
    Public Function Insert(ByVal pVACode As Object, ByVal pBank As Object, ByVal pVAStatus As Object, ByVal pVACompany As Object, ByVal pExpiredDate As Object, ByVal pKodeBooking As Object) As ExecutionResult

        Dim output As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            With cmd
                .Connection = New SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountI
                .Connection.Open()
            End With
        Else
            With SqlTransObj.SqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountI
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pVACode", SqlDbType.VarChar)
                ' IIf maps Nothing to DBNull.Value because SqlClient treats a parameter whose
                ' Value is Nothing as not supplied rather than as SQL NULL.
                cmd.Parameters(0).Value = IIf(pVACode Is Nothing, System.DBNull.Value, pVACode)
                cmd.Parameters.Add("@pBank", SqlDbType.VarChar)
                cmd.Parameters(1).Value = IIf(pBank Is Nothing, System.DBNull.Value, pBank)
                cmd.Parameters.Add("@pVAStatus", SqlDbType.VarChar)
                cmd.Parameters(2).Value = IIf(pVAStatus Is Nothing, System.DBNull.Value, pVAStatus)
                cmd.Parameters.Add("@pVACompany", SqlDbType.VarChar)
                cmd.Parameters(3).Value = IIf(pVACompany Is Nothing, System.DBNull.Value, pVACompany)
                ' ExpiredDate is the only DateTime parameter. The object passed must convert to a
                ' date, otherwise execution throws and the call returns FAILED.
                cmd.Parameters.Add("@pExpiredDate", SqlDbType.DateTime)
                cmd.Parameters(4).Value = IIf(pExpiredDate Is Nothing, System.DBNull.Value, pExpiredDate)

                cmd.Parameters.Add("@pKodeBooking", SqlDbType.VarChar)
                cmd.Parameters(5).Value = IIf(pKodeBooking Is Nothing, System.DBNull.Value, pKodeBooking)

                ' The INSERT itself yields no result set, so the first result the reader sees is
                ' the batch's SELECT by key.
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clearing must come before re-adding, because the indexes 0 to 5 used below
                ' assume an empty collection.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pVACode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pVACode Is Nothing, System.DBNull.Value, pVACode)
                SqlTransObj.SqlCmd.Parameters.Add("@pBank", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pBank Is Nothing, System.DBNull.Value, pBank)
                SqlTransObj.SqlCmd.Parameters.Add("@pVAStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pVAStatus Is Nothing, System.DBNull.Value, pVAStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pVACompany", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pVACompany Is Nothing, System.DBNull.Value, pVACompany)
                SqlTransObj.SqlCmd.Parameters.Add("@pExpiredDate", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pExpiredDate Is Nothing, System.DBNull.Value, pExpiredDate)

                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBooking", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pKodeBooking Is Nothing, System.DBNull.Value, pKodeBooking)

                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' A duplicate key or other constraint error is raised during execution and lands in
            ' the Catch as FAILED. SUCCESS does not depend on IsHasResult.
            output.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            output.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            output.MessageException = ex.Message
            output.Result = RESULTTYPE.FAILED

        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = output
        Return output
    End Function


    ''' <summary>
    ''' Same insert as Insert but without reading the row back. On success Rows ends up empty and
    ''' IsHasResult false, so Result alone tells whether it worked.
    ''' </summary>
    Public Function InsertNoSelect(ByVal pVACode As Object, ByVal pBank As Object, ByVal pVAStatus As Object, ByVal pVACompany As Object, ByVal pExpiredDate As Object, ByVal pKodeBooking As Object) As ExecutionResult

        Dim output As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            With cmd
                .Connection = New SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountI_NS
                .Connection.Open()
            End With
        Else
            With SqlTransObj.SqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountI_NS
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pVACode", SqlDbType.VarChar)
                cmd.Parameters(0).Value = IIf(pVACode Is Nothing, System.DBNull.Value, pVACode)
                cmd.Parameters.Add("@pBank", SqlDbType.VarChar)
                cmd.Parameters(1).Value = IIf(pBank Is Nothing, System.DBNull.Value, pBank)
                cmd.Parameters.Add("@pVAStatus", SqlDbType.VarChar)
                cmd.Parameters(2).Value = IIf(pVAStatus Is Nothing, System.DBNull.Value, pVAStatus)
                cmd.Parameters.Add("@pVACompany", SqlDbType.VarChar)
                cmd.Parameters(3).Value = IIf(pVACompany Is Nothing, System.DBNull.Value, pVACompany)
                cmd.Parameters.Add("@pExpiredDate", SqlDbType.DateTime)
                cmd.Parameters(4).Value = IIf(pExpiredDate Is Nothing, System.DBNull.Value, pExpiredDate)

                cmd.Parameters.Add("@pKodeBooking", SqlDbType.VarChar)
                cmd.Parameters(5).Value = IIf(pKodeBooking Is Nothing, System.DBNull.Value, pKodeBooking)

                ' The reader is still used as in the other methods; AssignResult then finds no
                ' rows and leaves Rows empty.
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pVACode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pVACode Is Nothing, System.DBNull.Value, pVACode)
                SqlTransObj.SqlCmd.Parameters.Add("@pBank", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pBank Is Nothing, System.DBNull.Value, pBank)
                SqlTransObj.SqlCmd.Parameters.Add("@pVAStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pVAStatus Is Nothing, System.DBNull.Value, pVAStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pVACompany", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pVACompany Is Nothing, System.DBNull.Value, pVACompany)
                SqlTransObj.SqlCmd.Parameters.Add("@pExpiredDate", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pExpiredDate Is Nothing, System.DBNull.Value, pExpiredDate)

                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBooking", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pKodeBooking Is Nothing, System.DBNull.Value, pKodeBooking)

                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            output.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            output.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            output.MessageException = ex.Message
            output.Result = RESULTTYPE.FAILED

        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = output
        Return output
    End Function


    ''' <summary>
    ''' Deletes the row with the given key and returns it in Rows. Result is SUCCESS even when no
    ''' row matched, so check IsHasResult or RowCount to learn whether anything was deleted.
    ''' </summary>
    Public Function DeleteByKey(ByVal pVACode As String, ByVal pBank As String, ByVal pVAStatus As String) As ExecutionResult

        Dim output As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            With cmd
                .Connection = New SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountD
                .Connection.Open()
            End With
        Else
            With SqlTransObj.SqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountD
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pVACode", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pVACode
                cmd.Parameters.Add("@pBank", SqlDbType.VarChar)
                cmd.Parameters(1).Value = pBank
                cmd.Parameters.Add("@pVAStatus", SqlDbType.VarChar)
                cmd.Parameters(2).Value = pVAStatus
                ' The batch's SELECT runs first, so the reader returns the row before the DELETE
                ' removes it.
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pVACode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pVACode
                SqlTransObj.SqlCmd.Parameters.Add("@pBank", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = pBank
                SqlTransObj.SqlCmd.Parameters.Add("@pVAStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = pVAStatus
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult consumes only the SELECT's rows. Closing the reader afterwards lets the
            ' rest of the batch, including the DELETE, complete.
            output.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            output.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            output.MessageException = ex.Message
            output.Result = RESULTTYPE.FAILED

        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = output
        Return output
    End Function

    ''' <summary>
    ''' Removes every row matching Filter and returns those rows in Rows. An always-true filter such
    ''' as 1=1 empties the table through DELETE rather than TRUNCATE.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim output As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            With cmd
                .Connection = New SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                ' Both {0} placeholders receive the same Filter, so the rows reported and the rows
                ' deleted share one condition.
                .CommandText = String.Format(FProcess_VirtualAccountDF, Filter)
                .Connection.Open()
            End With
        Else
            With SqlTransObj.SqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = String.Format(FProcess_VirtualAccountDF, Filter)
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            output.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            output.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            output.MessageException = ex.Message
            output.Result = RESULTTYPE.FAILED

        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = output
        Return output
    End Function

    ''' <summary>
    ''' Empties the table. TRUNCATE returns no rows, so IsHasResult is false and Result is SUCCESS
    ''' unless the server refuses the statement.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim output As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            With cmd
                .Connection = New SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountT
                .Connection.Open()
            End With
        Else
            With SqlTransObj.SqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountT
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult still runs, clearing Rows to match the now empty table.
            output.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            output.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            output.MessageException = ex.Message
            output.Result = RESULTTYPE.FAILED

        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = output
        Return output
    End Function


    ''' <summary>
    ''' Starts an edit by storing the key, then reads that row into UpdateRow instead of Rows. EMPTY
    ''' means no row matched and UpdateRow stays a blank new row; IsHasResult is not set here.
    ''' </summary>
    Public Function BeginUpdate(ByVal pVACode As String, ByVal pBank As String, ByVal pVAStatus As String) As ExecutionResult

        ' The key is stored before the query runs. It is kept even if the read fails or finds
        ' nothing, and a later Update would target that key.
        pkVACode = pVACode
        pkBank = pBank
        pkVAStatus = pVAStatus
        Dim output As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            With cmd
                .Connection = New SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountSK
                .Connection.Open()
            End With
        Else
            With SqlTransObj.SqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountSK
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pVACode", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pVACode
                cmd.Parameters.Add("@pBank", SqlDbType.VarChar)
                cmd.Parameters(1).Value = pBank
                cmd.Parameters.Add("@pVAStatus", SqlDbType.VarChar)
                cmd.Parameters(2).Value = pVAStatus
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pVACode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pVACode
                SqlTransObj.SqlCmd.Parameters.Add("@pBank", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = pBank
                SqlTransObj.SqlCmd.Parameters.Add("@pVAStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = pVAStatus
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is emptied because this method loads its row into UpdateRow only.
            Rows.Clear()
            ' A fresh UpdateRow keeps fields from an earlier edit from carrying over when the key
            ' is not found.
            UpdateRow = New Process_VirtualAccountRow
            ' Starts as EMPTY and becomes SUCCESS only if the loop reads at least one row.
            output.Result = RESULTTYPE.EMPTY
            While dr.Read
                ' The key columns are copied without a DBNull check. The nullable columns below
                ' map DBNull to Nothing, and Update later sends Nothing back as NULL.
                UpdateRow.VACode = dr(0)
                UpdateRow.Bank = dr(1)
                UpdateRow.VAStatus = dr(2)
                UpdateRow.VACompany = IIf(dr.IsDBNull(3), Nothing, dr(3))
                UpdateRow.ExpiredDate = IIf(dr.IsDBNull(4), Nothing, dr(4))

                UpdateRow.KodeBooking = IIf(dr.IsDBNull(5), Nothing, dr(5))
                output.Result = RESULTTYPE.SUCCESS
            End While
            dr.Close()
            dr = Nothing
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            output.MessageException = ex.Message
            output.Result = RESULTTYPE.FAILED

        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = output
        Return output
    End Function
    ''' <summary>
    ''' Writes UpdateRow back to the row whose key BeginUpdate stored. If any stored key part is
    ''' Nothing, it returns a new ExecutionResult at once, without touching the database or
    ''' LastExecutionResult.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' A key part that is Nothing means BeginUpdate was never called or was called with Nothing
        ' for that part.
        If pkVACode = Nothing Then
            Return New ExecutionResult
        End If
        If pkBank = Nothing Then
            Return New ExecutionResult
        End If
        If pkVAStatus = Nothing Then
            Return New ExecutionResult
        End If

        Dim output As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            With cmd
                .Connection = New SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountU
                .Connection.Open()
            End With
        Else
            With SqlTransObj.SqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountU
            End With
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                ' On the standalone path the stored key is first read through GetDataByKey, over
                ' its own connection. That call refreshes Rows and LastExecutionResult, and both
                ' are replaced again further down.
                GetDataByKey(pkVACode, pkBank, pkVAStatus)
            End If
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pkVACode", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pkVACode
                cmd.Parameters.Add("@pkBank", SqlDbType.VarChar)
                cmd.Parameters(1).Value = pkBank
                cmd.Parameters.Add("@pkVAStatus", SqlDbType.VarChar)
                cmd.Parameters(2).Value = pkVAStatus
                cmd.Parameters.Add("@ppkVACode", SqlDbType.VarChar)
                ' New key values come from UpdateRow and old ones from the pk fields. Leaving
                ' UpdateRow's key fields unchanged sets the key columns to their current values.
                cmd.Parameters(3).Value = UpdateRow.VACode
                cmd.Parameters.Add("@ppkBank", SqlDbType.VarChar)
                cmd.Parameters(4).Value = UpdateRow.Bank
                cmd.Parameters.Add("@ppkVAStatus", SqlDbType.VarChar)
                cmd.Parameters(5).Value = UpdateRow.VAStatus

                cmd.Parameters.Add("@pVACompany", SqlDbType.VarChar)
                ' Nothing becomes DBNull.Value, so clearing a field in UpdateRow stores NULL in
                ' that column.
                cmd.Parameters(6).Value = IIf(UpdateRow.VACompany Is Nothing, DBNull.Value, UpdateRow.VACompany)
                cmd.Parameters.Add("@pExpiredDate", SqlDbType.DateTime)
                cmd.Parameters(7).Value = IIf(UpdateRow.ExpiredDate Is Nothing, DBNull.Value, UpdateRow.ExpiredDate)

                cmd.Parameters.Add("@pKodeBooking", SqlDbType.VarChar)
                cmd.Parameters(8).Value = IIf(UpdateRow.KodeBooking Is Nothing, DBNull.Value, UpdateRow.KodeBooking)

                ' The UPDATE touches the row matching the old key, and the trailing SELECT then
                ' returns that row under its new key.
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkVACode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkVACode
                SqlTransObj.SqlCmd.Parameters.Add("@pkBank", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = pkBank
                SqlTransObj.SqlCmd.Parameters.Add("@pkVAStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = pkVAStatus
                SqlTransObj.SqlCmd.Parameters.Add("@ppkVACode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.VACode
                SqlTransObj.SqlCmd.Parameters.Add("@ppkBank", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.Bank
                SqlTransObj.SqlCmd.Parameters.Add("@ppkVAStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = UpdateRow.VAStatus
                SqlTransObj.SqlCmd.Parameters.Add("@pVACompany", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.VACompany Is Nothing, DBNull.Value, UpdateRow.VACompany)
                SqlTransObj.SqlCmd.Parameters.Add("@pExpiredDate", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.ExpiredDate Is Nothing, DBNull.Value, UpdateRow.ExpiredDate)

                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBooking", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.KodeBooking Is Nothing, DBNull.Value, UpdateRow.KodeBooking)

                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Result is SUCCESS even when no row had the old key. IsHasResult shows whether a row
            ' exists under the new key.
            output.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            ' Moving the stored key to the new values lets a second Update target the same record.
            ' Example: BeginUpdate("V1", "B1", "OPEN"), then set UpdateRow.VAStatus to "PAID" and
            ' call Update. The WHERE clause uses OPEN, the SET uses PAID, and pkVAStatus becomes
            ' "PAID" for the next call.
            pkVACode = UpdateRow.VACode
            pkBank = UpdateRow.Bank
            pkVAStatus = UpdateRow.VAStatus
            output.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            output.MessageException = ex.Message
            output.Result = RESULTTYPE.FAILED

        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = output
        Return output
    End Function
    ''' <summary>
    ''' Same write as Update without reading the row back. On success Rows ends empty and
    ''' IsHasResult false, while the stored key still moves to UpdateRow's key.
    ''' </summary>
    Public Function UpdateNoSelect() As ExecutionResult
        If pkVACode = Nothing Then
            Return New ExecutionResult
        End If
        If pkBank = Nothing Then
            Return New ExecutionResult
        End If
        If pkVAStatus = Nothing Then
            Return New ExecutionResult
        End If

        Dim output As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            With cmd
                .Connection = New SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountU_NS
                .Connection.Open()
            End With
        Else
            With SqlTransObj.SqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = FProcess_VirtualAccountU_NS
            End With
        End If

        Try
            If (SqlTransObj Is Nothing) Then
                ' As in Update, the standalone path first reads the current row through
                ' GetDataByKey on its own connection.
                GetDataByKey(pkVACode, pkBank, pkVAStatus)
            End If
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pkVACode", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pkVACode
                cmd.Parameters.Add("@pkBank", SqlDbType.VarChar)
                cmd.Parameters(1).Value = pkBank
                cmd.Parameters.Add("@pkVAStatus", SqlDbType.VarChar)
                cmd.Parameters(2).Value = pkVAStatus
                cmd.Parameters.Add("@ppkVACode", SqlDbType.VarChar)
                cmd.Parameters(3).Value = UpdateRow.VACode
                cmd.Parameters.Add("@ppkBank", SqlDbType.VarChar)
                cmd.Parameters(4).Value = UpdateRow.Bank
                cmd.Parameters.Add("@ppkVAStatus", SqlDbType.VarChar)
                cmd.Parameters(5).Value = UpdateRow.VAStatus

                cmd.Parameters.Add("@pVACompany", SqlDbType.VarChar)
                cmd.Parameters(6).Value = IIf(UpdateRow.VACompany Is Nothing, DBNull.Value, UpdateRow.VACompany)
                cmd.Parameters.Add("@pExpiredDate", SqlDbType.DateTime)
                cmd.Parameters(7).Value = IIf(UpdateRow.ExpiredDate Is Nothing, DBNull.Value, UpdateRow.ExpiredDate)

                cmd.Parameters.Add("@pKodeBooking", SqlDbType.VarChar)
                cmd.Parameters(8).Value = IIf(UpdateRow.KodeBooking Is Nothing, DBNull.Value, UpdateRow.KodeBooking)

                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkVACode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkVACode
                SqlTransObj.SqlCmd.Parameters.Add("@pkBank", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = pkBank
                SqlTransObj.SqlCmd.Parameters.Add("@pkVAStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = pkVAStatus
                SqlTransObj.SqlCmd.Parameters.Add("@ppkVACode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.VACode
                SqlTransObj.SqlCmd.Parameters.Add("@ppkBank", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.Bank
                SqlTransObj.SqlCmd.Parameters.Add("@ppkVAStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = UpdateRow.VAStatus
                SqlTransObj.SqlCmd.Parameters.Add("@pVACompany", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.VACompany Is Nothing, DBNull.Value, UpdateRow.VACompany)
                SqlTransObj.SqlCmd.Parameters.Add("@pExpiredDate", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.ExpiredDate Is Nothing, DBNull.Value, UpdateRow.ExpiredDate)

                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBooking", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.KodeBooking Is Nothing, DBNull.Value, UpdateRow.KodeBooking)

                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            output.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            ' Reached only when the UPDATE did not throw, so after a failure the stored key still
            ' points at the old row.
            pkVACode = UpdateRow.VACode
            pkBank = UpdateRow.Bank
            pkVAStatus = UpdateRow.VAStatus
            output.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            output.MessageException = ex.Message
            output.Result = RESULTTYPE.FAILED

        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = output
        Return output
    End Function

    ''' <summary>
    ''' Reads the rows matching Filter, then applies SetValues to them. SetValues is the raw text of
    ''' a SET list, for example [VAStatus] = 'PAID', [VACompany] = NULL.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim output As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            With cmd
                .Connection = New SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                ' Filter fills both {0} slots and SetValues fills {1}. Both are inserted as they
                ' are, so any quoting inside them is the caller's job.
                .CommandText = String.Format(FProcess_VirtualAccountUF, Filter, SetValues)
                .Connection.Open()
            End With
        Else
            With SqlTransObj.SqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = Common.CommandTimeout
                .CommandText = String.Format(FProcess_VirtualAccountUF, Filter, SetValues)
            End With
        End If

        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows holds the matching rows with their values from before the UPDATE, because the
            ' SELECT comes first in the batch.
            output.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            output.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            output.MessageException = ex.Message
            output.Result = RESULTTYPE.FAILED

        End Try

        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = output
        Return output
    End Function

    ''' <summary>
    ''' Copies all staged InsertRow entries into a DataTable and writes them in one SqlBulkCopy
    ''' operation. Rows is untouched and IsHasResult is not set.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim output As New ExecutionResult
        Try


            Dim dt As DataTable = New DataTable("Process_VirtualAccount")
            ' Columns added without a type are String columns, so ExpiredDate travels as text and
            ' must convert to the server column's type on write.
            dt.Columns.Add("VACode")
            dt.Columns.Add("Bank")
            dt.Columns.Add("VAStatus")
            dt.Columns.Add("VACompany")
            dt.Columns.Add("ExpiredDate")

            dt.Columns.Add("KodeBooking")
            ' RowArray must yield values in the same order as the columns above. No ColumnMappings
            ' are set, so SqlBulkCopy matches columns by position, and this order must also match
            ' the table's column order.
            For Each rowItem As Process_VirtualAccountRow In InsertRow
                dt.Rows.Add(rowItem.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                Using cn As New SqlConnection(Me.ConnectionString)
                    cn.Open()
                    ' Standalone path: the Using blocks close the connection and dispose the bulk
                    ' copy object even when WriteToServer throws.
                    Using bc As New SqlBulkCopy(cn)
                        bc.DestinationTableName = "Process_VirtualAccount"
                        bc.WriteToServer(dt)
                    End Using
                    dt.Dispose()
                    output.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Transaction path: the bulk copy joins the caller's connection and transaction,
                ' so these rows are committed or rolled back with the rest of that transaction.
                Using bc As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    bc.DestinationTableName = "Process_VirtualAccount"
                    bc.WriteToServer(dt)
                End Using
                dt.Dispose()
                output.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only after a successful write, so the staged rows are kept when the copy
            ' fails.
            InsertRow.Clear()
        Catch ex As Exception
            output.MessageException = ex.Message
            output.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = output
        Return output
    End Function


    ''' <summary>
    ''' Returns True when a row with this exact key already exists and False when the lookup finds
    ''' none. As a side effect it replaces Rows and LastExecutionResult through GetDataByKey.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pVACode As String, ByVal pBank As String, ByVal pVAStatus As String) As Boolean
        Try
            If GetDataByKey(pVACode, pBank, pVAStatus).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Errors raised outside GetDataByKey's own Try, such as failing to open the
            ' connection, pass to the caller unchanged.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Used by every method that returns rows. It replaces Rows with the rows of the reader's
    ''' current result set and reports whether any were read; only that first result set is
    ''' consumed, and callers close the reader afterwards.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read
            Dim newRow As Process_VirtualAccountRow = New Process_VirtualAccountRow
            ' Ordinals 0 to 2 are the key columns, read without the DBNull check that the three
            ' columns below get.
            newRow.VACode = Dr(0)
            newRow.Bank = Dr(1)
            newRow.VAStatus = Dr(2)


            ' DBNull becomes Nothing, so callers and Update see absent values as Nothing rather
            ' than as DBNull.
            newRow.VACompany = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            newRow.ExpiredDate = IIf(Dr.IsDBNull(4), Nothing, Dr(4))

            newRow.KodeBooking = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            Rows.Add(newRow)
        End While
        ' True exactly when at least one row was read; callers store this value in IsHasResult.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
