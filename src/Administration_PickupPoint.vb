Imports System.Data.SqlClient

''' <summary>
''' Data access object for the Administration_PickupPoint table. Each public method builds one SQL
''' batch, either from a fixed template or from a caller-supplied fragment. The batch runs on a
''' short-lived connection of its own or on the shared command of a SqlTrans, and any returned rows
''' are copied into Rows through AssignResult. Every database method records its outcome in
''' LastExecutionResult as well as returning it. Edits take two steps: BeginUpdate loads UpdateRow
''' and remembers the key, the caller changes UpdateRow, then Update or UpdateNoSelect writes it
''' back. Bulk inserts also take two steps: AddToInsertRow queues rows in InsertRow, and BulkInsert
''' sends them.
''' </summary>
Public Class Administration_PickupPoint

    ''' <summary>
    ''' Used only when no SqlTrans was supplied. Each call opens a fresh SqlConnection from it and
    ''' closes it before returning. The SqlTrans constructor leaves it at its initial value.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader on the standalone path only. With the default CloseConnection,
    ''' closing the reader also closes the connection, so the explicit Connection.Close that follows
    ''' finds it already closed. The transaction path ignores this field, so the shared connection
    ''' stays open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of every database method and by BulkInsert, so it reflects the most
    ''' recent call whether it succeeded or failed.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Result buffer. AssignResult clears and refills it on every reader call, including inserts,
    ''' deletes and updates, so rows from an earlier call do not survive a later one. BeginUpdate
    ''' clears it and leaves it empty.
    ''' </summary>
    Public Rows As New List(Of Administration_PickupPointRow)
    ''' <summary>
    ''' Editable copy of one row. BeginUpdate fills it, and Update and UpdateNoSelect read it as the
    ''' source of every column value they write; no other method reads it.
    ''' </summary>
    Public UpdateRow As New Administration_PickupPointRow
    ''' <summary>
    ''' Queue of rows built by AddToInsertRow and sent by BulkInsert.
    ''' </summary>
    Public InsertRow As New List(Of Administration_PickupPointRow)

    ''' <summary>
    ''' Named parameters, bound only by GetDataByQuery and GetDataByParam; every other method
    ''' ignores them.
    ''' </summary>
    Public SqlCmdParamList As New List(Of SqlCmdParam)
    ''' <summary>
    ''' Pairs of field name and display header. PrepareNewColName rebuilds them each time the
    ''' DataTable property is read.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' When set by the second constructor, every command runs on this object's shared SqlCmd, and
    ''' BulkInsert uses its SqlCon and SqlTrn. This class never opens, closes, commits or rolls it
    ''' back; that stays with whoever owns the SqlTrans.
    ''' </summary>
    Private SqlTransObj As SqlTrans

    ''' <summary>
    ''' Shortcut to the first row of the last result. It reads Rows(0) directly, so on an empty
    ''' result it throws ArgumentOutOfRangeException; check RowCount or the EMPTY result first.
    ''' </summary>
    Public ReadOnly Property Row As Administration_PickupPointRow
        Get
            Return Rows(0)
        End Get
    End Property

    ''' <summary>
    ''' After a call that fails before its reader is opened, for example on bad filter text, Rows
    ''' still holds the previous read, so this count still describes that earlier result.
    ''' </summary>
    Public ReadOnly Property RowCount As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new typed DataTable from the current Rows on every read, so a table already handed
    ''' out does not follow later refills of Rows. DataRowCollection.Add with an object array fills
    ''' columns by position, so the column order here must match the dr indices below.
    ''' </summary>
    ReadOnly Property Administration_PickupPointDataTable As DataTable
        Get
            Dim dt As New DataTable("Administration_PickupPoint")
            dt.Columns.Add("KodePickup", GetType(System.String))
            dt.Columns.Add("PickupPoint", GetType(System.String))
            dt.Columns.Add("AlamatPickupPoint", GetType(System.String))
            dt.Columns.Add("DetailKontak", GetType(System.String))
            dt.Columns.Add("NamaPIC", GetType(System.String))
            dt.Columns.Add("CB", GetType(System.String))
            dt.Columns.Add("CO", GetType(System.DateTime))
            dt.Columns.Add("MB", GetType(System.String))
            dt.Columns.Add("MO", GetType(System.DateTime))
            dt.Columns.Add("TargetPenumpang", GetType(System.Int32))
            dt.Columns.Add("TargetOccRate", GetType(System.Decimal))
            dt.Columns.Add("HandlerFee", GetType(System.String))
            For Each r As Administration_PickupPointRow In Rows
                ' Dim dr(11) allocates indices 0 through 11, which gives twelve slots for the
                ' twelve columns. Adding a column means raising this bound as well as adding the
                ' column and the assignment.
                Dim dr(11) As Object
                dr(0) = r.KodePickup
                dr(1) = r.PickupPoint
                dr(2) = r.AlamatPickupPoint
                dr(3) = r.DetailKontak
                dr(4) = r.NamaPIC
                dr(5) = r.CB
                dr(6) = r.CO
                dr(7) = r.MB
                dr(8) = r.MO
                dr(9) = r.TargetPenumpang
                dr(10) = r.TargetOccRate
                dr(11) = r.HandlerFee
                dt.Rows.Add(dr)
            Next
            ' SubColNameList is filled just before the table and the pairs go to
            ' Common.ReplaceColumnName, whose return value is what callers receive. The pairs map
            ' each field name to a spaced header, for example TargetOccRate to "Target Occ Rate".
            PrepareNewColName()
            Return Common.ReplaceColumnName(dt, SubColNameList)
        End Get
    End Property

    Public Sub AddParam(Name As String, DbType As SqlDbType, Value As Object)
        SqlCmdParamList.Add(New SqlCmdParam(Name, DbType, Value))
    End Sub

    ''' <summary>
    ''' Clears the list before adding, so repeated reads of the DataTable property do not pile up
    ''' duplicate pairs. The pairs are added in the same order as the table's columns.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodePickup", "Kode Pickup"))
        SubColNameList.Add(New SubsColName("PickupPoint", "Pickup Point"))
        SubColNameList.Add(New SubsColName("AlamatPickupPoint", "Alamat Pickup Point"))
        SubColNameList.Add(New SubsColName("DetailKontak", "Detail Kontak"))
        SubColNameList.Add(New SubsColName("NamaPIC", "Nama P I C"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
        SubColNameList.Add(New SubsColName("TargetPenumpang", "Target Penumpang"))
        SubColNameList.Add(New SubsColName("TargetOccRate", "Target Occ Rate"))
        SubColNameList.Add(New SubsColName("HandlerFee", "Handler Fee"))
    End Sub


    ''' <summary>
    ''' Holder for one queued parameter. GetDataByQuery and GetDataByParam turn each one into a
    ''' SqlParameter of the given DbType and assign Value afterwards.
    ''' </summary>
    Public Class SqlCmdParam
        Public Name As String = ""
        Public DbType As SqlDbType
        Public Value As Object
        Public Sub New(Name As String, DbType As SqlDbType, Value As Object)
            Me.Name = Name
            Me.DbType = DbType
            Me.Value = Value
        End Sub
    End Class


    ''' <summary>
    ''' Key of the row being edited. BeginUpdate sets it, and Update and UpdateNoSelect use it as
    ''' the WHERE value. Until BeginUpdate runs it stays Nothing.
    ''' </summary>
    Private pkKodePickup As System.String = Nothing
    ''' <summary>
    ''' Unfiltered select used by GetData. Every select template lists the twelve columns in this
    ''' one order, because AssignResult reads them by ordinal 0 to 11.
    ''' </summary>
    Private FAdministration_PickupPointSA As String = "SELECT [KodePickup], [PickupPoint], [AlamatPickupPoint], [DetailKontak], [NamaPIC], [CB], [CO], [MB], [MO], [TargetPenumpang], [TargetOccRate], [HandlerFee] FROM [Administration_PickupPoint];"
    Private FAdministration_PickupPointSAP As String = "SELECT [KodePickup], [PickupPoint], [AlamatPickupPoint], [DetailKontak], [NamaPIC], [CB], [CO], [MB], [MO], [TargetPenumpang], [TargetOccRate], [HandlerFee] FROM [Administration_PickupPoint] WHERE {0};"
    ''' <summary>
    ''' GetDataFilter and GetDataByParam replace {0} verbatim with the caller's filter text. The
    ''' filter must therefore be a complete SQL boolean expression, for example "[CB] = 'x'".
    ''' </summary>
    Private FAdministration_PickupPointSAF As String = "SELECT [KodePickup], [PickupPoint], [AlamatPickupPoint], [DetailKontak], [NamaPIC], [CB], [CO], [MB], [MO], [TargetPenumpang], [TargetOccRate], [HandlerFee] FROM [Administration_PickupPoint] WHERE {0};"
    ''' <summary>
    ''' {1} receives the row count and {0} the filter. With no ORDER BY, the server chooses which
    ''' matching rows make up the TOP n.
    ''' </summary>
    Private FAdministration_PickupPointSAFTOPN As String = "SELECT TOP {1} [KodePickup], [PickupPoint], [AlamatPickupPoint], [DetailKontak], [NamaPIC], [CB], [CO], [MB], [MO], [TargetPenumpang], [TargetOccRate], [HandlerFee] FROM [Administration_PickupPoint] WHERE {0};"
    Private FAdministration_PickupPointSK As String = "SELECT [KodePickup], [PickupPoint], [AlamatPickupPoint], [DetailKontak], [NamaPIC], [CB], [CO], [MB], [MO], [TargetPenumpang], [TargetOccRate], [HandlerFee] FROM [Administration_PickupPoint] WHERE [KodePickup] = @pKodePickup;"
    ''' <summary>
    ''' Insert followed by a select of the same KodePickup. The INSERT returns only a row count,
    ''' which ExecuteReader skips, so the reader's first result set is the row just written and
    ''' AssignResult puts it in Rows.
    ''' </summary>
    Private FAdministration_PickupPointI As String = "INSERT INTO [Administration_PickupPoint] ([KodePickup], [PickupPoint], [AlamatPickupPoint], [DetailKontak], [NamaPIC], [CB], [CO], [MB], [MO], [TargetPenumpang], [TargetOccRate], [HandlerFee]) VALUES (@pKodePickup, @pPickupPoint, @pAlamatPickupPoint, @pDetailKontak, @pNamaPIC, @pCB, @pCO, @pMB, @pMO, @pTargetPenumpang, @pTargetOccRate, @pHandlerFee); SELECT [KodePickup], [PickupPoint], [AlamatPickupPoint], [DetailKontak], [NamaPIC], [CB], [CO], [MB], [MO], [TargetPenumpang], [TargetOccRate], [HandlerFee] FROM [Administration_PickupPoint] WHERE [KodePickup] = @pKodePickup;"
    ''' <summary>
    ''' Same insert without the trailing select. The reader has no rows, so Rows ends up empty and
    ''' IsHasResult is False.
    ''' </summary>
    Private FAdministration_PickupPointI_NS As String = "INSERT INTO [Administration_PickupPoint] ([KodePickup], [PickupPoint], [AlamatPickupPoint], [DetailKontak], [NamaPIC], [CB], [CO], [MB], [MO], [TargetPenumpang], [TargetOccRate], [HandlerFee]) VALUES (@pKodePickup, @pPickupPoint, @pAlamatPickupPoint, @pDetailKontak, @pNamaPIC, @pCB, @pCO, @pMB, @pMO, @pTargetPenumpang, @pTargetOccRate, @pHandlerFee);"
    ''' <summary>
    ''' The select runs before the delete, so the reader returns the rows about to be removed. After
    ''' DeleteByKey, Rows holds what was deleted and IsHasResult says whether anything matched.
    ''' </summary>
    Private FAdministration_PickupPointD As String = "SELECT [KodePickup], [PickupPoint], [AlamatPickupPoint], [DetailKontak], [NamaPIC], [CB], [CO], [MB], [MO], [TargetPenumpang], [TargetOccRate], [HandlerFee] FROM [Administration_PickupPoint] WHERE [KodePickup] = @pKodePickup; DELETE FROM [Administration_PickupPoint] WHERE [KodePickup] = @pKodePickup;"
    ''' <summary>
    ''' {0} appears twice and receives the same filter text in both statements. The rows returned
    ''' are therefore exactly the ones the delete targets, read before they are removed.
    ''' </summary>
    Private FAdministration_PickupPointDF As String = "SELECT [KodePickup], [PickupPoint], [AlamatPickupPoint], [DetailKontak], [NamaPIC], [CB], [CO], [MB], [MO], [TargetPenumpang], [TargetOccRate], [HandlerFee] FROM [Administration_PickupPoint] WHERE {0}; DELETE FROM [Administration_PickupPoint] WHERE {0};"
    ''' <summary>
    ''' Removes every row and produces no result set, so AssignResult leaves Rows empty.
    ''' </summary>
    Private FAdministration_PickupPointT As String = "TRUNCATE TABLE [Administration_PickupPoint];"

    Private FAdministration_PickupPointU As String = "UPDATE [Administration_PickupPoint] SET [KodePickup] = @ppkKodePickup, [PickupPoint] = @pPickupPoint, [AlamatPickupPoint] = @pAlamatPickupPoint, [DetailKontak] = @pDetailKontak, [NamaPIC] = @pNamaPIC, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [TargetPenumpang] = @pTargetPenumpang, [TargetOccRate] = @pTargetOccRate, [HandlerFee] = @pHandlerFee WHERE [KodePickup] = @pkKodePickup; SELECT [KodePickup], [PickupPoint], [AlamatPickupPoint], [DetailKontak], [NamaPIC], [CB], [CO], [MB], [MO], [TargetPenumpang], [TargetOccRate], [HandlerFee] FROM [Administration_PickupPoint] WHERE [KodePickup] = @ppkKodePickup;"
    ''' <summary>
    ''' Same update as above without reading the row back.
    ''' </summary>
    Private FAdministration_PickupPointU_NS As String = "UPDATE [Administration_PickupPoint] SET [KodePickup] = @ppkKodePickup, [PickupPoint] = @pPickupPoint, [AlamatPickupPoint] = @pAlamatPickupPoint, [DetailKontak] = @pDetailKontak, [NamaPIC] = @pNamaPIC, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [TargetPenumpang] = @pTargetPenumpang, [TargetOccRate] = @pTargetOccRate, [HandlerFee] = @pHandlerFee WHERE [KodePickup] = @pkKodePickup;"
    ''' <summary>
    ''' Selects with filter {0} before applying the caller's SET clause {1}. Rows therefore receives
    ''' the rows as they were before the change, not the new values.
    ''' </summary>
    Private FAdministration_PickupPointUF As String = "SELECT [KodePickup], [PickupPoint], [AlamatPickupPoint], [DetailKontak], [NamaPIC], [CB], [CO], [MB], [MO], [TargetPenumpang], [TargetOccRate], [HandlerFee] FROM [Administration_PickupPoint] WHERE {0}; UPDATE [Administration_PickupPoint] SET {1} WHERE {0};"

    ''' <summary>
    ''' Standalone mode. Each method call opens and closes its own connection built from this
    ''' string.
    ''' </summary>
    Public Sub New(pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode. Only the reference is stored, and ByRef has no effect because the
    ''' parameter is never reassigned. ConnectionString is not set in this mode.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Reads every row of the table into Rows. The result is EMPTY for none, SUCCESS otherwise, and
    ''' FAILED with the exception message for errors raised inside the Try. A failure to open the
    ''' connection happens before the Try and is thrown to the caller instead.
    ''' </summary>
    Public Function GetData() As ExecutionResult

        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        ' The standalone path builds a new command and opens its connection here, outside the Try.
        ' The transaction path only retargets the shared command, whose connection the SqlTrans
        ' already holds.
        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = FAdministration_PickupPointSA
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PickupPointSA
        End If

        Try

            If SqlTransObj Is Nothing Then
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command keeps the parameters from whatever ran on it last. Clearing
                ' them stops them being sent along with this parameterless select.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult consumes the whole first result set, replaces Rows, and returns whether
            ' at least one row came back.
            ExecResult.IsHasResult = AssignResult(SqlDtr)
            ' The reader is closed before anything else can run on that connection. On the shared
            ' transaction connection, an open reader would block the next command.
            SqlDtr.Close()
            SqlDtr = Nothing

            ' Only the select methods choose between EMPTY and SUCCESS from Rows.Count. Insert,
            ' delete, truncate and update methods report SUCCESS even when nothing was affected.
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            ' The reader may still be open when the failure comes from AssignResult, for example a
            ' NULL in a column it reads without a DBNull check. Closing it keeps the connection
            ' usable. The error becomes a FAILED result and is not rethrown.
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        ' Only the standalone path closes and disposes its command. The shared transaction command
        ' must stay alive for the caller's later operations.
        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    ''' <summary>
    ''' Runs caller-written SQL and maps the result with AssignResult. The query must return the
    ''' twelve columns in the template order with compatible types, or the read fails and the result
    ''' is FAILED. Parameters queued with AddParam are bound before it runs.
    ''' </summary>
    Public Function GetDataByQuery(Query As String) As ExecutionResult

        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = Query
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = Query
        End If

        Try

            ' Picks whichever command will actually execute, so the binding loop below serves both
            ' paths.
            Dim ParCmd As SqlCommand = If(SqlTransObj Is Nothing, Sqlc, SqlTransObj.SqlCmd)
            ParCmd.Parameters.Clear()
            For Each par As SqlCmdParam In SqlCmdParamList
                ' Adds the parameter by name and type, then sets Value on the last entry of the
                ' collection, which is the one just added.
                ParCmd.Parameters.Add(par.Name, par.DbType)
                ParCmd.Parameters(ParCmd.Parameters.Count - 1).Value = par.Value
            Next

            If SqlTransObj Is Nothing Then
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlDtr)
            SqlDtr.Close()
            SqlDtr = Nothing
            ' The queued parameters are dropped only here, after a successful read, so the next
            ' call starts with an empty list. If this call failed, they remain and will be bound
            ' again on the next call.
            SqlCmdParamList = New List(Of SqlCmdParam)
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    ''' <summary>
    ''' Loads the rows whose KodePickup equals the given value, leaving zero or more rows in Rows.
    ''' Update, UpdateNoSelect and IsKeyAvailable call it too, so those calls also overwrite Rows
    ''' and LastExecutionResult.
    ''' </summary>
    Public Function GetDataByKey(pKodePickup As System.String) As ExecutionResult

        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = FAdministration_PickupPointSK
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PickupPointSK
        End If

        Try

            If SqlTransObj Is Nothing Then
                ' The command is new on this path, so the key parameter can be added without
                ' clearing first. It is bound as VarChar, the same type the other methods use for
                ' KodePickup.
                Sqlc.Parameters.Add("@pKodePickup", SqlDbType.VarChar).Value = pKodePickup
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar).Value = pKodePickup
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlDtr)
            SqlDtr.Close()
            SqlDtr = Nothing

            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    Public Function GetDataByParam(Filter As String) As ExecutionResult

        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = String.Format(FAdministration_PickupPointSAF, Filter)
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PickupPointSAF, Filter)
        End If

        Try

            Dim ParCmd As SqlCommand = If(SqlTransObj Is Nothing, Sqlc, SqlTransObj.SqlCmd)
            ParCmd.Parameters.Clear()
            For Each par As SqlCmdParam In SqlCmdParamList
                ParCmd.Parameters.Add(par.Name, par.DbType)
                ParCmd.Parameters(ParCmd.Parameters.Count - 1).Value = par.Value
            Next

            If SqlTransObj Is Nothing Then
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlDtr)
            SqlDtr.Close()
            SqlDtr = Nothing
            ' The queued parameters are dropped after a successful read, in the same way as in
            ' GetDataByQuery.
            SqlCmdParamList = New List(Of SqlCmdParam)
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    ''' <summary>
    ''' Filtered select with the filter text pasted into the SQL as-is. No AddParam values are
    ''' bound, so the filter must carry its own literals.
    ''' </summary>
    Public Function GetDataFilter(Filter As String) As ExecutionResult

        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = String.Format(FAdministration_PickupPointSAF, Filter)
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PickupPointSAF, Filter)
        End If

        Try

            If SqlTransObj Is Nothing Then
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                ' Clearing the shared command means a placeholder in the filter cannot pick up a
                ' value left behind by an earlier call.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlDtr)
            SqlDtr.Close()
            SqlDtr = Nothing

            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    ''' <summary>
    ''' Filtered select limited to NumberOfRows. Example: Filter "[CB] = 'x'" with NumberOfRows 5
    ''' gives "SELECT TOP 5 [KodePickup], ... WHERE [CB] = 'x';". A count of 0 returns no rows and
    ''' reports EMPTY; a negative count makes the server reject the statement, which reports FAILED.
    ''' </summary>
    Public Function GetDataFilterTopN(Filter As String, NumberOfRows As Integer) As ExecutionResult

        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = String.Format(FAdministration_PickupPointSAFTOPN, Filter, NumberOfRows)
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PickupPointSAFTOPN, Filter, NumberOfRows)
        End If

        Try

            If SqlTransObj Is Nothing Then
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlDtr)
            SqlDtr.Close()
            SqlDtr = Nothing

            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    ''' <summary>
    ''' Inserts one row from twelve loosely typed values and reads it back into Rows. Each argument
    ''' that is Nothing is sent as DBNull; any other value is converted to the declared SqlDbType at
    ''' execution, so a value that cannot convert fails the call. The result is SUCCESS whenever the
    ''' batch runs.
    ''' </summary>
    Public Function Insert(pKodePickup As Object, pPickupPoint As Object, pAlamatPickupPoint As Object, pDetailKontak As Object, pNamaPIC As Object, pCB As Object, pCO As Object, pMB As Object, pMO As Object, pTargetPenumpang As Object, pTargetOccRate As Object, pHandlerFee As Object) As ExecutionResult

        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = FAdministration_PickupPointI
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PickupPointI
        End If

        Try

            If SqlTransObj Is Nothing Then
                ' IIf evaluates both branches, which is harmless here because neither has side
                ' effects. Nothing becomes DBNull.Value because SqlClient does not send a
                ' parameter whose Value is Nothing as SQL NULL.
                Sqlc.Parameters.Add("@pKodePickup", SqlDbType.VarChar).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                Sqlc.Parameters.Add("@pPickupPoint", SqlDbType.VarChar).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
                Sqlc.Parameters.Add("@pAlamatPickupPoint", SqlDbType.VarChar).Value = IIf(pAlamatPickupPoint Is Nothing, DBNull.Value, pAlamatPickupPoint)
                Sqlc.Parameters.Add("@pDetailKontak", SqlDbType.VarChar).Value = IIf(pDetailKontak Is Nothing, DBNull.Value, pDetailKontak)
                Sqlc.Parameters.Add("@pNamaPIC", SqlDbType.VarChar).Value = IIf(pNamaPIC Is Nothing, DBNull.Value, pNamaPIC)
                Sqlc.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                Sqlc.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                Sqlc.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                Sqlc.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                Sqlc.Parameters.Add("@pTargetPenumpang", SqlDbType.Int).Value = IIf(pTargetPenumpang Is Nothing, DBNull.Value, pTargetPenumpang)
                Sqlc.Parameters.Add("@pTargetOccRate", SqlDbType.Decimal).Value = IIf(pTargetOccRate Is Nothing, DBNull.Value, pTargetOccRate)
                Sqlc.Parameters.Add("@pHandlerFee", SqlDbType.VarChar).Value = IIf(pHandlerFee Is Nothing, DBNull.Value, pHandlerFee)
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                ' The previous use of the shared command left its parameters in place. Clearing
                ' them first keeps names such as @pKodePickup from appearing twice in the
                ' collection.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pAlamatPickupPoint", SqlDbType.VarChar).Value = IIf(pAlamatPickupPoint Is Nothing, DBNull.Value, pAlamatPickupPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pDetailKontak", SqlDbType.VarChar).Value = IIf(pDetailKontak Is Nothing, DBNull.Value, pDetailKontak)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPIC", SqlDbType.VarChar).Value = IIf(pNamaPIC Is Nothing, DBNull.Value, pNamaPIC)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pTargetPenumpang", SqlDbType.Int).Value = IIf(pTargetPenumpang Is Nothing, DBNull.Value, pTargetPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pTargetOccRate", SqlDbType.Decimal).Value = IIf(pTargetOccRate Is Nothing, DBNull.Value, pTargetOccRate)
                SqlTransObj.SqlCmd.Parameters.Add("@pHandlerFee", SqlDbType.VarChar).Value = IIf(pHandlerFee Is Nothing, DBNull.Value, pHandlerFee)
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlDtr)
            SqlDtr.Close()
            SqlDtr = Nothing
            ' Success is set as soon as the batch executes. Whether the row was read back is
            ' reported by IsHasResult.
            ExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    ''' <summary>
    ''' Same insert as Insert, but without reading the row back. The batch returns no result set, so
    ''' Rows is cleared and IsHasResult comes back False even when the insert succeeded.
    ''' </summary>
    Public Function InsertNoSelect(pKodePickup As Object, pPickupPoint As Object, pAlamatPickupPoint As Object, pDetailKontak As Object, pNamaPIC As Object, pCB As Object, pCO As Object, pMB As Object, pMO As Object, pTargetPenumpang As Object, pTargetOccRate As Object, pHandlerFee As Object) As ExecutionResult

        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = FAdministration_PickupPointI_NS
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PickupPointI_NS
        End If

        Try

            If SqlTransObj Is Nothing Then
                Sqlc.Parameters.Add("@pKodePickup", SqlDbType.VarChar).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                Sqlc.Parameters.Add("@pPickupPoint", SqlDbType.VarChar).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
                Sqlc.Parameters.Add("@pAlamatPickupPoint", SqlDbType.VarChar).Value = IIf(pAlamatPickupPoint Is Nothing, DBNull.Value, pAlamatPickupPoint)
                Sqlc.Parameters.Add("@pDetailKontak", SqlDbType.VarChar).Value = IIf(pDetailKontak Is Nothing, DBNull.Value, pDetailKontak)
                Sqlc.Parameters.Add("@pNamaPIC", SqlDbType.VarChar).Value = IIf(pNamaPIC Is Nothing, DBNull.Value, pNamaPIC)
                Sqlc.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                Sqlc.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                Sqlc.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                Sqlc.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                Sqlc.Parameters.Add("@pTargetPenumpang", SqlDbType.Int).Value = IIf(pTargetPenumpang Is Nothing, DBNull.Value, pTargetPenumpang)
                Sqlc.Parameters.Add("@pTargetOccRate", SqlDbType.Decimal).Value = IIf(pTargetOccRate Is Nothing, DBNull.Value, pTargetOccRate)
                Sqlc.Parameters.Add("@pHandlerFee", SqlDbType.VarChar).Value = IIf(pHandlerFee Is Nothing, DBNull.Value, pHandlerFee)
                ' ExecuteReader is used even though no rows are expected, which keeps the reader
                ' handling the same as in the other methods. AssignResult simply finds nothing to
                ' read.
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pAlamatPickupPoint", SqlDbType.VarChar).Value = IIf(pAlamatPickupPoint Is Nothing, DBNull.Value, pAlamatPickupPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pDetailKontak", SqlDbType.VarChar).Value = IIf(pDetailKontak Is Nothing, DBNull.Value, pDetailKontak)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPIC", SqlDbType.VarChar).Value = IIf(pNamaPIC Is Nothing, DBNull.Value, pNamaPIC)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pTargetPenumpang", SqlDbType.Int).Value = IIf(pTargetPenumpang Is Nothing, DBNull.Value, pTargetPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pTargetOccRate", SqlDbType.Decimal).Value = IIf(pTargetOccRate Is Nothing, DBNull.Value, pTargetOccRate)
                SqlTransObj.SqlCmd.Parameters.Add("@pHandlerFee", SqlDbType.VarChar).Value = IIf(pHandlerFee Is Nothing, DBNull.Value, pHandlerFee)
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlDtr)
            SqlDtr.Close()
            SqlDtr = Nothing
            ' Any error the server raises for the insert throws and lands in the Catch as FAILED;
            ' otherwise the result is SUCCESS.
            ExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    ''' <summary>
    ''' Deletes the rows with the given KodePickup and leaves their prior contents in Rows. Deleting
    ''' a key that does not exist is not an error: the result is still SUCCESS, with IsHasResult
    ''' False.
    ''' </summary>
    Public Function DeleteByKey(pKodePickup As System.String) As ExecutionResult

        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = FAdministration_PickupPointD
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PickupPointD
        End If

        Try

            If SqlTransObj Is Nothing Then
                Sqlc.Parameters.Add("@pKodePickup", SqlDbType.VarChar).Value = pKodePickup
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar).Value = pKodePickup
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlDtr)
            SqlDtr.Close()
            SqlDtr = Nothing
            ExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    ''' <summary>
    ''' Deletes every row matching the filter text and returns the deleted rows in Rows. An empty
    ''' match still reports SUCCESS, so check RowCount to see how many rows were removed. Example:
    ''' Filter "[CB] = 'x'" gives "SELECT ... WHERE [CB] = 'x'; DELETE FROM
    ''' [Administration_PickupPoint] WHERE [CB] = 'x';".
    ''' </summary>
    Public Function DeleteFilter(Filter As String) As ExecutionResult

        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = String.Format(FAdministration_PickupPointDF, Filter)
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PickupPointDF, Filter)
        End If

        Try

            If SqlTransObj Is Nothing Then
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlDtr)
            SqlDtr.Close()
            SqlDtr = Nothing
            ExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    ''' <summary>
    ''' Empties the whole table in one statement; Rows is cleared and no rows come back. On the
    ''' transaction path the truncate is part of the caller's transaction, so a rollback there
    ''' restores the rows.
    ''' </summary>
    Public Function Truncate() As ExecutionResult

        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = FAdministration_PickupPointT
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PickupPointT
        End If

        Try

            If SqlTransObj Is Nothing Then
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlDtr)
            SqlDtr.Close()
            SqlDtr = Nothing
            ExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    ''' <summary>
    ''' First half of the edit cycle. It stores the key, then loads the matching row into UpdateRow
    ''' for the caller to change before calling Update or UpdateNoSelect. The key is stored before
    ''' the query runs, so it stays set even if no row is found or the read fails.
    ''' </summary>
    Public Function BeginUpdate(pKodePickup As System.String) As ExecutionResult

        pkKodePickup = pKodePickup
        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = FAdministration_PickupPointSK
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            ' Uses the same lookup template as GetDataByKey, but reads the result itself instead
            ' of going through AssignResult.
            SqlTransObj.SqlCmd.CommandText = FAdministration_PickupPointSK
        End If

        Try

            If SqlTransObj Is Nothing Then
                Sqlc.Parameters.Add("@pKodePickup", SqlDbType.VarChar).Value = pKodePickup
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar).Value = pKodePickup
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows is emptied and never refilled here, so Row and RowCount show nothing after this
            ' call. The loaded data lives only in UpdateRow.
            Rows.Clear()
            UpdateRow = New Administration_PickupPointRow
            ' The result starts as EMPTY and becomes SUCCESS on the first row read. A missing key
            ' therefore reports EMPTY, and UpdateRow keeps the blank instance created just above.
            ExecResult.Result = RESULTTYPE.EMPTY
            ' Each row read overwrites the same UpdateRow, so if several rows shared the key, the
            ' last one read is the one kept.
            While SqlDtr.Read()
                ' The column-by-column mapping mirrors AssignResult, including which columns get
                ' no DBNull check. Keep the two in step whenever a column changes.
                UpdateRow.KodePickup = SqlDtr(0)
                UpdateRow.PickupPoint = SqlDtr(1)
                UpdateRow.AlamatPickupPoint = SqlDtr(2)
                UpdateRow.DetailKontak = IIf(SqlDtr.IsDBNull(3), Nothing, SqlDtr(3))
                UpdateRow.NamaPIC = IIf(SqlDtr.IsDBNull(4), Nothing, SqlDtr(4))
                UpdateRow.CB = SqlDtr(5)
                UpdateRow.CO = SqlDtr(6)
                UpdateRow.MB = IIf(SqlDtr.IsDBNull(7), Nothing, SqlDtr(7))
                UpdateRow.MO = IIf(SqlDtr.IsDBNull(8), Nothing, SqlDtr(8))
                ' A NULL TargetPenumpang is loaded as 0. Passed through Update, it is then written
                ' back as 0, not NULL.
                If SqlDtr.IsDBNull(9) Then
                    UpdateRow.TargetPenumpang = 0
                Else
                    UpdateRow.TargetPenumpang = SqlDtr(9)
                End If
                If SqlDtr.IsDBNull(10) Then
                    UpdateRow.TargetOccRate = Nothing
                Else
                    ' CDbl turns the stored decimal into a Double here, and Update later sends it
                    ' back as SqlDbType.Decimal.
                    UpdateRow.TargetOccRate = CDbl(SqlDtr(10))
                End If
                UpdateRow.HandlerFee = IIf(SqlDtr.IsDBNull(11), Nothing, SqlDtr(11))
                ExecResult.Result = RESULTTYPE.SUCCESS
            End While
            SqlDtr.Close()
            SqlDtr = Nothing

        Catch ex As Exception
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    ''' <summary>
    ''' Second half of the edit cycle. It writes every column of UpdateRow to the row whose key
    ''' BeginUpdate stored, then reads the row back into Rows under its possibly new key.
    ''' </summary>
    Public Function Update() As ExecutionResult

        ' Without a prior BeginUpdate the stored key is still Nothing. The method then returns a
        ' new ExecutionResult without touching the database or LastExecutionResult.
        If pkKodePickup = Nothing Then
            Return New ExecutionResult
        End If

        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = FAdministration_PickupPointU
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PickupPointU
        End If

        Try

            If SqlTransObj Is Nothing Then
                ' On the standalone path, GetDataByKey runs first on its own connection and
                ' refreshes Rows and LastExecutionResult with the row's current state. Its outcome
                ' is not checked, and AssignResult later replaces Rows again. The transaction path
                ' does not make this call.
                GetDataByKey(pkKodePickup)
                Sqlc.Parameters.Add("@pkKodePickup", SqlDbType.VarChar).Value = pkKodePickup
                Sqlc.Parameters.Add("@ppkKodePickup", SqlDbType.VarChar).Value = UpdateRow.KodePickup
                ' PickupPoint, AlamatPickupPoint, CB and CO are bound directly, without the
                ' Nothing-to-DBNull mapping used for the optional columns around them.
                Sqlc.Parameters.Add("@pPickupPoint", SqlDbType.VarChar).Value = UpdateRow.PickupPoint
                Sqlc.Parameters.Add("@pAlamatPickupPoint", SqlDbType.VarChar).Value = UpdateRow.AlamatPickupPoint
                Sqlc.Parameters.Add("@pDetailKontak", SqlDbType.VarChar).Value = IIf(UpdateRow.DetailKontak Is Nothing, DBNull.Value, UpdateRow.DetailKontak)
                Sqlc.Parameters.Add("@pNamaPIC", SqlDbType.VarChar).Value = IIf(UpdateRow.NamaPIC Is Nothing, DBNull.Value, UpdateRow.NamaPIC)
                Sqlc.Parameters.Add("@pCB", SqlDbType.VarChar).Value = UpdateRow.CB
                Sqlc.Parameters.Add("@pCO", SqlDbType.DateTime).Value = UpdateRow.CO
                Sqlc.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                Sqlc.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                ' CObj boxes TargetPenumpang so that the Is Nothing test can be written. A value
                ' loaded from NULL has already become 0 by this point and is sent as 0.
                Sqlc.Parameters.Add("@pTargetPenumpang", SqlDbType.Int).Value = IIf(CObj(UpdateRow.TargetPenumpang) Is Nothing, DBNull.Value, UpdateRow.TargetPenumpang)
                Sqlc.Parameters.Add("@pTargetOccRate", SqlDbType.Decimal).Value = IIf(UpdateRow.TargetOccRate Is Nothing, DBNull.Value, UpdateRow.TargetOccRate)
                Sqlc.Parameters.Add("@pHandlerFee", SqlDbType.VarChar).Value = IIf(UpdateRow.HandlerFee Is Nothing, DBNull.Value, UpdateRow.HandlerFee)
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodePickup", SqlDbType.VarChar).Value = pkKodePickup
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodePickup", SqlDbType.VarChar).Value = UpdateRow.KodePickup
                SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar).Value = UpdateRow.PickupPoint
                SqlTransObj.SqlCmd.Parameters.Add("@pAlamatPickupPoint", SqlDbType.VarChar).Value = UpdateRow.AlamatPickupPoint
                SqlTransObj.SqlCmd.Parameters.Add("@pDetailKontak", SqlDbType.VarChar).Value = IIf(UpdateRow.DetailKontak Is Nothing, DBNull.Value, UpdateRow.DetailKontak)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPIC", SqlDbType.VarChar).Value = IIf(UpdateRow.NamaPIC Is Nothing, DBNull.Value, UpdateRow.NamaPIC)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlTransObj.SqlCmd.Parameters.Add("@pTargetPenumpang", SqlDbType.Int).Value = IIf(CObj(UpdateRow.TargetPenumpang) Is Nothing, DBNull.Value, UpdateRow.TargetPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pTargetOccRate", SqlDbType.Decimal).Value = IIf(UpdateRow.TargetOccRate Is Nothing, DBNull.Value, UpdateRow.TargetOccRate)
                SqlTransObj.SqlCmd.Parameters.Add("@pHandlerFee", SqlDbType.VarChar).Value = IIf(UpdateRow.HandlerFee Is Nothing, DBNull.Value, UpdateRow.HandlerFee)
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows receives the row as stored after the update, read by the new key. IsHasResult
            ' is False when no row with that key exists afterwards, although the result is still
            ' SUCCESS.
            ExecResult.IsHasResult = AssignResult(SqlDtr)
            SqlDtr.Close()
            SqlDtr = Nothing
            ' The stored key moves to the new value only after the batch succeeds, so a repeated
            ' Update targets the renamed row. On failure the old key is kept.
            pkKodePickup = UpdateRow.KodePickup
            ExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    ''' <summary>
    ''' Same write as Update, but the batch has no read-back. Afterwards Rows is empty and
    ''' IsHasResult is False even on success; only the stored key moves forward.
    ''' </summary>
    Public Function UpdateNoSelect() As ExecutionResult

        If pkKodePickup = Nothing Then
            Return New ExecutionResult
        End If

        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = FAdministration_PickupPointU_NS
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PickupPointU_NS
        End If

        Try

            If SqlTransObj Is Nothing Then
                ' As in Update, the standalone path first refreshes Rows through GetDataByKey, and
                ' AssignResult then empties Rows again because this batch returns none.
                GetDataByKey(pkKodePickup)
                Sqlc.Parameters.Add("@pkKodePickup", SqlDbType.VarChar).Value = pkKodePickup
                Sqlc.Parameters.Add("@ppkKodePickup", SqlDbType.VarChar).Value = UpdateRow.KodePickup
                Sqlc.Parameters.Add("@pPickupPoint", SqlDbType.VarChar).Value = UpdateRow.PickupPoint
                Sqlc.Parameters.Add("@pAlamatPickupPoint", SqlDbType.VarChar).Value = UpdateRow.AlamatPickupPoint
                Sqlc.Parameters.Add("@pDetailKontak", SqlDbType.VarChar).Value = IIf(UpdateRow.DetailKontak Is Nothing, DBNull.Value, UpdateRow.DetailKontak)
                Sqlc.Parameters.Add("@pNamaPIC", SqlDbType.VarChar).Value = IIf(UpdateRow.NamaPIC Is Nothing, DBNull.Value, UpdateRow.NamaPIC)
                Sqlc.Parameters.Add("@pCB", SqlDbType.VarChar).Value = UpdateRow.CB
                Sqlc.Parameters.Add("@pCO", SqlDbType.DateTime).Value = UpdateRow.CO
                Sqlc.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                Sqlc.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                Sqlc.Parameters.Add("@pTargetPenumpang", SqlDbType.Int).Value = IIf(CObj(UpdateRow.TargetPenumpang) Is Nothing, DBNull.Value, UpdateRow.TargetPenumpang)
                Sqlc.Parameters.Add("@pTargetOccRate", SqlDbType.Decimal).Value = IIf(UpdateRow.TargetOccRate Is Nothing, DBNull.Value, UpdateRow.TargetOccRate)
                Sqlc.Parameters.Add("@pHandlerFee", SqlDbType.VarChar).Value = IIf(UpdateRow.HandlerFee Is Nothing, DBNull.Value, UpdateRow.HandlerFee)
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodePickup", SqlDbType.VarChar).Value = pkKodePickup
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodePickup", SqlDbType.VarChar).Value = UpdateRow.KodePickup
                SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar).Value = UpdateRow.PickupPoint
                SqlTransObj.SqlCmd.Parameters.Add("@pAlamatPickupPoint", SqlDbType.VarChar).Value = UpdateRow.AlamatPickupPoint
                SqlTransObj.SqlCmd.Parameters.Add("@pDetailKontak", SqlDbType.VarChar).Value = IIf(UpdateRow.DetailKontak Is Nothing, DBNull.Value, UpdateRow.DetailKontak)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPIC", SqlDbType.VarChar).Value = IIf(UpdateRow.NamaPIC Is Nothing, DBNull.Value, UpdateRow.NamaPIC)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlTransObj.SqlCmd.Parameters.Add("@pTargetPenumpang", SqlDbType.Int).Value = IIf(CObj(UpdateRow.TargetPenumpang) Is Nothing, DBNull.Value, UpdateRow.TargetPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pTargetOccRate", SqlDbType.Decimal).Value = IIf(UpdateRow.TargetOccRate Is Nothing, DBNull.Value, UpdateRow.TargetOccRate)
                SqlTransObj.SqlCmd.Parameters.Add("@pHandlerFee", SqlDbType.VarChar).Value = IIf(UpdateRow.HandlerFee Is Nothing, DBNull.Value, UpdateRow.HandlerFee)
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ExecResult.IsHasResult = AssignResult(SqlDtr)
            SqlDtr.Close()
            SqlDtr = Nothing
            ' Because the key follows UpdateRow, the caller can change UpdateRow again and call
            ' this method once more without another BeginUpdate.
            pkKodePickup = UpdateRow.KodePickup
            ExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    ''' <summary>
    ''' Applies a caller-written SET clause to every row matching the filter; both are pasted into
    ''' the SQL as text. Example: Filter "[CB] = 'x'" with SetValues "[MB] = 'y'" gives "SELECT ...
    ''' WHERE [CB] = 'x'; UPDATE [Administration_PickupPoint] SET [MB] = 'y' WHERE [CB] = 'x';".
    ''' </summary>
    Public Function UpdateFilter(Filter As String, SetValues As String) As ExecutionResult

        Dim ExecResult As New ExecutionResult
        Dim Sqlc As SqlCommand = Nothing
        Dim SqlDtr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Sqlc = New SqlCommand
            Sqlc.Connection = New SqlConnection(ConnectionString)
            Sqlc.CommandType = CommandType.Text
            Sqlc.CommandTimeout = Common.CommandTimeout
            Sqlc.CommandText = String.Format(FAdministration_PickupPointUF, Filter, SetValues)
            Sqlc.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PickupPointUF, Filter, SetValues)
        End If

        Try

            If SqlTransObj Is Nothing Then
                SqlDtr = Sqlc.ExecuteReader(CommandBehaviour)
            Else
                ' No parameters are bound, so Filter and SetValues must contain literals, not
                ' placeholders.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDtr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows holds the matched rows with their values from before the update. A caller who
            ' needs the new values has to read them again.
            ExecResult.IsHasResult = AssignResult(SqlDtr)
            SqlDtr.Close()
            SqlDtr = Nothing
            ' The result is SUCCESS even when the filter matched nothing; RowCount shows how many
            ' rows the update reached.
            ExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDtr IsNot Nothing Then SqlDtr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            Sqlc.Connection.Close()
            Sqlc.Dispose()
        End If
        LastExecutionResult = ExecResult
        Return ExecResult

    End Function

    ''' <summary>
    ''' Turns one array of twelve values, in table column order, into a row and appends it to
    ''' InsertRow for a later BulkInsert. A vbNullChar in a slot stands for NULL in the optional
    ''' columns. Any failure, including a wrong length or a value that cannot be converted, is
    ''' swallowed: the method returns Nothing and queues nothing.
    ''' </summary>
    Public Function AddToInsertRow(Items As Object()) As Administration_PickupPointRow
        Try
            ' The length check throws into this method's own Catch, so a wrongly sized array shows
            ' up only as a Nothing return. Example: an 11-item array returns Nothing and leaves
            ' InsertRow unchanged.
            If Items.Length <> 12 Then
                Throw New Exception("Length not matched")
            End If
            Dim r As New Administration_PickupPointRow
            r.KodePickup = Items(0)
            r.PickupPoint = Items(1)
            r.AlamatPickupPoint = Items(2)
            ' The = comparison works on the item as a string, which suits the text columns it is
            ' used for.
            r.DetailKontak = IIf(Items(3) = vbNullChar, Nothing, Items(3))
            r.NamaPIC = IIf(Items(4) = vbNullChar, Nothing, Items(4))
            r.CB = Items(5)
            r.CO = Items(6)
            r.MB = IIf(Items(7) = vbNullChar, Nothing, Items(7))
            ' The date and numeric slots use vbNullChar.Equals, which compares without converting
            ' the item. A DateTime or a number is then simply unequal, instead of being forced
            ' into a string comparison.
            If vbNullChar.Equals(Items(8)) Then
                r.MO = Nothing
            Else
                r.MO = Items(8)
            End If
            ' This slot uses IIf, which evaluates Items(9) on both branches. Assigning Nothing
            ' gives TargetPenumpang its type's default value.
            r.TargetPenumpang = IIf(vbNullChar.Equals(Items(9)), Nothing, Items(9))
            If vbNullChar.Equals(Items(10)) Then
                r.TargetOccRate = Nothing
            Else
                r.TargetOccRate = Items(10)
            End If
            r.HandlerFee = IIf(Items(11) = vbNullChar, Nothing, Items(11))
            ' The row is queued only after every field assignment has succeeded, so a conversion
            ' error partway through leaves InsertRow unchanged.
            InsertRow.Add(r)
            Return r
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sends every queued InsertRow to the table in one SqlBulkCopy operation. Columns.Add with
    ''' only a name creates String columns, so each value is held as text and SqlBulkCopy converts
    ''' it to the destination column type. With an empty queue it still reports SUCCESS and writes
    ''' no rows.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult
        Try
            Dim dt As New DataTable("Administration_PickupPoint")
            dt.Columns.Add("KodePickup")
            dt.Columns.Add("PickupPoint")
            dt.Columns.Add("AlamatPickupPoint")
            dt.Columns.Add("DetailKontak")
            dt.Columns.Add("NamaPIC")
            dt.Columns.Add("CB")
            dt.Columns.Add("CO")
            dt.Columns.Add("MB")
            dt.Columns.Add("MO")
            dt.Columns.Add("TargetPenumpang")
            dt.Columns.Add("TargetOccRate")
            dt.Columns.Add("HandlerFee")
            For Each r As Administration_PickupPointRow In InsertRow
                ' No column mappings are set, so SqlBulkCopy matches columns by position. RowArray
                ' must list the twelve values in the same order as these columns and as the
                ' destination table's columns.
                dt.Rows.Add(r.RowArray)
            Next
            ' The standalone path opens and disposes its own connection through Using. The
            ' transaction path passes SqlCon and SqlTrn, so the copied rows commit or roll back
            ' with the caller's transaction.
            If SqlTransObj Is Nothing Then
                Using Sqlcon As New SqlConnection(ConnectionString)
                    Sqlcon.Open()
                    Using SqlBulk As New SqlBulkCopy(Sqlcon)
                        SqlBulk.DestinationTableName = "Administration_PickupPoint"
                        SqlBulk.WriteToServer(dt)
                    End Using
                    dt.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                Using SqlBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    SqlBulk.DestinationTableName = "Administration_PickupPoint"
                    SqlBulk.WriteToServer(dt)
                End Using
                dt.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
            End If
            ' InsertRow is cleared only after the copy succeeds. After a failure the rows stay
            ' queued, and a later BulkInsert sends them again together with any rows added since.
            InsertRow.Clear()
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Returns True when a row with this KodePickup already exists, meaning the key is taken, and
    ''' False when the lookup found none. It runs GetDataByKey, so Rows and LastExecutionResult are
    ''' overwritten. Errors inside GetDataByKey's Try come back as a FAILED result rather than an
    ''' exception. Only exceptions that escape it, such as a failed connection open, reach this
    ''' Catch, which rethrows them unchanged.
    ''' </summary>
    Public Function IsKeyAvailable(pKodePickup As System.String) As Boolean
        Try
            If GetDataByKey(pKodePickup).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shared mapper for every reader method except BeginUpdate. It clears Rows, reads all rows of
    ''' the current result set by ordinal, and never calls NextResult. Columns 0, 1, 2, 5 and 6 are
    ''' assigned with no DBNull check, so a NULL in any of them throws, and the calling method
    ''' reports FAILED.
    ''' </summary>
    Public Function AssignResult(Dr As SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read()
            Dim r As New Administration_PickupPointRow
            r.KodePickup = Dr(0)
            r.PickupPoint = Dr(1)
            r.AlamatPickupPoint = Dr(2)
            r.DetailKontak = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            r.NamaPIC = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            r.CB = Dr(5)
            r.CO = Dr(6)
            r.MB = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            r.MO = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            ' A NULL TargetPenumpang becomes 0, so after reading, callers cannot tell a NULL from
            ' a stored 0.
            If Dr.IsDBNull(9) Then
                r.TargetPenumpang = 0
            Else
                r.TargetPenumpang = Dr(9)
            End If
            If Dr.IsDBNull(10) Then
                ' A NULL TargetOccRate stays Nothing, while a value is converted with CDbl; for
                ' example, a stored 0.75 arrives as the Double 0.75.
                r.TargetOccRate = Nothing
            Else
                r.TargetOccRate = CDbl(Dr(10))
            End If
            r.HandlerFee = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
            Rows.Add(r)
        End While
        ' Returns True when at least one row was read, and the callers copy this into IsHasResult.
        ' Their EMPTY or SUCCESS choice is made separately, from Rows.Count.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
