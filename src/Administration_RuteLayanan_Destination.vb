Imports System.Data.SqlClient

''' <summary>
''' Data-access wrapper for the Administration_RuteLayanan_Destination table. Each query method runs
''' one SQL batch, copies the first result set into Rows through AssignResult, and stores its
''' outcome in LastExecutionResult as well as returning it. The constructor picks the mode. With a
''' connection string, every call opens and closes its own connection. With a SqlTrans, every call
''' reuses that object's SqlCmd, so the statements join its transaction and the connection is left
''' for the SqlTrans owner to close.
''' </summary>
Public Class Administration_RuteLayanan_Destination

    
    ''' <summary>
    ''' Used only when no SqlTrans was given; each call builds a fresh SqlConnection from it.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the standalone path. With the default CloseConnection,
    ''' closing the reader also closes the connection, before the explicit Close after the Try. It
    ''' is not applied in transaction mode, where the shared connection has to stay open for the
    ''' next statement.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = Data.CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of every method that returns an ExecutionResult. That includes the
    ''' nested GetDataByKey call made inside Update and UpdateNoSelect, so it always reflects the
    ''' most recent call.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Refilled by AssignResult on each query and cleared first, so it never accumulates rows
    ''' across calls. BeginUpdate clears it without refilling it.
    ''' </summary>
    Public Rows As New List(Of Administration_RuteLayanan_DestinationRow)
    ''' <summary>
    ''' Shortcut for the first loaded row. It indexes Rows(0) directly, so reading it when RowCount
    ''' is 0 throws ArgumentOutOfRangeException from List. Check RowCount or the result type first.
    ''' </summary>
    Public ReadOnly Property Row As Administration_RuteLayanan_DestinationRow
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
    ''' Holds the values that Update and UpdateNoSelect write. BeginUpdate replaces it with the
    ''' stored row, and callers then change its fields before calling Update. Its KodeRuteDestinasi
    ''' is written as the new key value, so changing it renames the row's key.
    ''' </summary>
    Public UpdateRow As New Administration_RuteLayanan_DestinationRow
    ''' <summary>
    ''' Staging list for BulkInsert. It is filled by AddToInsertRow and cleared only after a bulk
    ''' copy succeeds.
    ''' </summary>
    Public InsertRow As New List(Of Administration_RuteLayanan_DestinationRow)
    ''' <summary>
    ''' Parameters gathered through AddParam for GetDataByQuery and GetDataByParam. Those two
    ''' methods replace it with an empty list after a successful read, so queued parameters apply to
    ''' one call only. GetDataFilter, GetDataFilterTopN, DeleteFilter and UpdateFilter ignore it.
    ''' </summary>
    Public SqlCmdParamList As New List(Of SqlCmdParam)

    ''' <summary>
    ''' Pairs of stored column name and display text, rebuilt by PrepareNewColName before each
    ''' DataTable export.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' Set only by the SqlTrans constructor; Nothing means standalone mode. Every database method
    ''' branches on it.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Original key of the row under edit. BeginUpdate sets it, and it becomes the WHERE value of
    ''' Update and UpdateNoSelect. After a successful update it moves to the new key, so a second
    ''' Update targets the same, possibly renamed, row.
    ''' </summary>
    Private pkKodeRuteDestinasi As String = Nothing


    ''' <summary>
    ''' Builds a new typed DataTable from the current Rows on every read, in the same column order
    ''' as the SELECT lists, with NoUrutan as Integer and CO and MO as DateTime. Edits to the
    ''' returned table do not flow back into Rows.
    ''' </summary>
    Public ReadOnly Property Administration_RuteLayanan_DestinationDataTable As DataTable
        Get
            Dim tbl As New DataTable("Administration_RuteLayanan_Destination")

        
            tbl.Columns.Add("KodeRuteDestinasi",GetType(String))
            tbl.Columns.Add("KodeRute",GetType(String))
            tbl.Columns.Add("KodeDestinasi",GetType(String))
            tbl.Columns.Add("NoUrutan",GetType(Integer))
            tbl.Columns.Add("PotonganHarga",GetType(Decimal))
            tbl.Columns.Add("CB",GetType(String))
            tbl.Columns.Add("CO",GetType(DateTime))
            tbl.Columns.Add("MB",GetType(String))
            tbl.Columns.Add("MO",GetType(DateTime))
            tbl.Columns.Add("OpenAPI",GetType(String))

            For Each r As Administration_RuteLayanan_DestinationRow In Rows
                tbl.Rows.Add(r.KodeRuteDestinasi,r.KodeRute,r.KodeDestinasi,r.NoUrutan,r.PotonganHarga,r.CB,r.CO,r.MB,r.MO,r.OpenAPI)
            Next
            
            ' Resets the name pairs first, so repeated reads hand the same ten pairs to
            ' Common.ReplaceColumnName. The table that call returns is what the caller gets.
            PrepareNewColName()
            Return Common.ReplaceColumnName(tbl, SubColNameList)
        End Get
    End Property

    Public Sub AddParam(Name As String, DbType As SqlDbType, Value As Object)
        SqlCmdParamList.Add(New SqlCmdParam(Name, DbType, Value))
    End Sub

    
    ''' <summary>
    ''' Each pair maps a stored column name to spaced display text, e.g. "NoUrutan" to "No Urutan".
    ''' Clearing first keeps the list at ten entries however often this is called.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodeRuteDestinasi", "Kode Rute Destinasi"))
        SubColNameList.Add(New SubsColName("KodeRute", "Kode Rute"))
        SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
        SubColNameList.Add(New SubsColName("NoUrutan", "No Urutan"))
        SubColNameList.Add(New SubsColName("PotonganHarga", "Potongan Harga"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
        SubColNameList.Add(New SubsColName("OpenAPI", "Open A P I"))
    End Sub

    Private FAdministration_RuteLayanan_DestinationSA As String = "SELECT [KodeRuteDestinasi], [KodeRute], [KodeDestinasi], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Destination];"
    Private FAdministration_RuteLayanan_DestinationSAP As String = "SELECT [KodeRuteDestinasi], [KodeRute], [KodeDestinasi], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Destination] WHERE {0};"
    Private FAdministration_RuteLayanan_DestinationSAF As String = "SELECT [KodeRuteDestinasi], [KodeRute], [KodeDestinasi], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Destination] WHERE {0};"
    Private FAdministration_RuteLayanan_DestinationSAFTOPN As String = "SELECT TOP {1} [KodeRuteDestinasi], [KodeRute], [KodeDestinasi], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Destination] WHERE {0};"
    Private FAdministration_RuteLayanan_DestinationSK As String = "SELECT [KodeRuteDestinasi], [KodeRute], [KodeDestinasi], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Destination] WHERE [KodeRuteDestinasi] = @pKodeRuteDestinasi;"
    ''' <summary>
    ''' The insert is followed by a SELECT of the same key, so Rows holds the row as stored after
    ''' the insert, including any values the server applies.
    ''' </summary>
    Private FAdministration_RuteLayanan_DestinationI As String = "INSERT INTO [Administration_RuteLayanan_Destination] ([KodeRuteDestinasi], [KodeRute], [KodeDestinasi], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI]) VALUES (@pKodeRuteDestinasi, @pKodeRute, @pKodeDestinasi, @pNoUrutan, @pPotonganHarga, @pCB, @pCO, @pMB, @pMO, @pOpenAPI); SELECT [KodeRuteDestinasi], [KodeRute], [KodeDestinasi], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Destination] WHERE [KodeRuteDestinasi] = @pKodeRuteDestinasi;"
    Private FAdministration_RuteLayanan_DestinationI_NS As String = "INSERT INTO [Administration_RuteLayanan_Destination] ([KodeRuteDestinasi], [KodeRute], [KodeDestinasi], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI]) VALUES (@pKodeRuteDestinasi, @pKodeRute, @pKodeDestinasi, @pNoUrutan, @pPotonganHarga, @pCB, @pCO, @pMB, @pMO, @pOpenAPI);"
    ''' <summary>
    ''' The SELECT runs before the DELETE in one batch, so the reader's first result set holds the
    ''' rows as they were just before removal.
    ''' </summary>
    Private FAdministration_RuteLayanan_DestinationD As String = "SELECT [KodeRuteDestinasi], [KodeRute], [KodeDestinasi], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Destination] WHERE [KodeRuteDestinasi] = @pKodeRuteDestinasi; DELETE FROM [Administration_RuteLayanan_Destination] WHERE [KodeRuteDestinasi] = @pKodeRuteDestinasi;"
    Private FAdministration_RuteLayanan_DestinationDF As String = "SELECT [KodeRuteDestinasi], [KodeRute], [KodeDestinasi], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Destination] WHERE {0}; DELETE FROM [Administration_RuteLayanan_Destination] WHERE {0};"
    Private FAdministration_RuteLayanan_DestinationT As String = "TRUNCATE TABLE [Administration_RuteLayanan_Destination];"
    Private FAdministration_RuteLayanan_DestinationU As String = "UPDATE [Administration_RuteLayanan_Destination] SET [KodeRuteDestinasi] = @ppkKodeRuteDestinasi, [KodeRute] = @pKodeRute, [KodeDestinasi] = @pKodeDestinasi, [NoUrutan] = @pNoUrutan, [PotonganHarga] = @pPotonganHarga, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [OpenAPI] = @pOpenAPI WHERE [KodeRuteDestinasi] = @pkKodeRuteDestinasi; SELECT [KodeRuteDestinasi], [KodeRute], [KodeDestinasi], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Destination] WHERE [KodeRuteDestinasi] = @ppkKodeRuteDestinasi;"
    Private FAdministration_RuteLayanan_DestinationU_NS As String = "UPDATE [Administration_RuteLayanan_Destination] SET [KodeRuteDestinasi] = @ppkKodeRuteDestinasi, [KodeRute] = @pKodeRute, [KodeDestinasi] = @pKodeDestinasi, [NoUrutan] = @pNoUrutan, [PotonganHarga] = @pPotonganHarga, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [OpenAPI] = @pOpenAPI WHERE [KodeRuteDestinasi] = @pkKodeRuteDestinasi;"
    ''' <summary>
    ''' The SELECT precedes the UPDATE, so Rows receives the matching rows with their values before
    ''' the change. Because {0} appears twice, it must select the same rows both times.
    ''' </summary>
    Private FAdministration_RuteLayanan_DestinationUF As String = "SELECT [KodeRuteDestinasi], [KodeRute], [KodeDestinasi], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Destination] WHERE {0}; UPDATE [Administration_RuteLayanan_Destination] SET {1} WHERE {0};"
    
    ''' <summary>
    ''' Standalone mode: each method opens and closes its own connection built from this string.
    ''' </summary>
    Public Sub New(pConnectionString As String)
       
        ConnectionString = pConnectionString

    End Sub

    ''' <summary>
    ''' Transaction mode: methods reuse pSqlTransaction's SqlCmd, and BulkInsert also uses its
    ''' SqlCon and SqlTrn, so every statement from this instance runs on that one connection and
    ''' transaction. ConnectionString stays empty and is not used.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
       
        SqlTransObj = pSqlTransaction

    End Sub
    ''' <summary>
    ''' Loads the whole table into Rows. The result is EMPTY when no row exists, SUCCESS otherwise,
    ''' and FAILED with the exception message when the read throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        ' The setup sits before the Try, so a failure in Connection.Open propagates to the caller
        ' instead of becoming a FAILED result.
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_RuteLayanan_DestinationSA
            cmd.Connection.Open()
        Else
            ' The shared command still carries whatever parameters the previous call on this
            ' SqlTrans left. They are cleared inside the Try just before execution.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_DestinationSA
        End If

        Try
           
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult clears and refills Rows from the reader, and its Boolean goes to
            ' IsHasResult.
            Result.IsHasResult = AssignResult(dr)

            dr.Close()
            dr = Nothing

             If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            ' Under CloseConnection, closing the reader also closes the standalone connection. In
            ' transaction mode, it frees the shared connection for the next command, which cannot
            ' run while a reader is open.
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
         ' Runs whether or not the Try failed. Only the standalone command and connection are
         ' owned here, so this class never closes the shared SqlTrans objects.
         If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If

        LastExecutionResult = Result
        Return Result
    End Function

    Public Function GetDataByQuery(Query As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = Query
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = Query
        End If
         
        Try
            If SqlTransObj Is Nothing Then
                ' Copies each queued SqlCmdParam into the command, setting Value on the parameter
                ' just added (index Count - 1).
                For Each p As SqlCmdParam In SqlCmdParamList
                    cmd.Parameters.Add(p.Name, p.DbType)
                    cmd.Parameters(cmd.Parameters.Count - 1).Value = p.Value
                Next
            End If
          
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command is cleared first, so parameters from an earlier call on the
                ' same SqlTrans do not collide with the queued names.
                SqlTransObj.SqlCmd.Parameters.Clear()
                For Each p As SqlCmdParam In SqlCmdParamList
                    SqlTransObj.SqlCmd.Parameters.Add(p.Name, p.DbType)
                    SqlTransObj.SqlCmd.Parameters(SqlTransObj.SqlCmd.Parameters.Count - 1).Value = p.Value
                Next
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(dr)

            dr.Close()
            dr = Nothing

            ' Reached only when the read succeeded. After a failure, the queued parameters stay in
            ' place and are sent again on the next call.
            SqlCmdParamList = New List(Of SqlCmdParam)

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
        
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Reads the row whose KodeRuteDestinasi equals the argument, passed as a VarChar parameter,
    ''' and returns EMPTY when no row matches. Update, UpdateNoSelect and IsKeyAvailable call this
    ''' too, so it replaces Rows and LastExecutionResult as a side effect.
    ''' </summary>
    Public Function GetDataByKey(pKodeRuteDestinasi As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_RuteLayanan_DestinationSK
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_DestinationSK
        End If

        Try
           
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pKodeRuteDestinasi
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRuteDestinasi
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
         If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    
    
    
    Public Function GetDataByParam(Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = String.Format(FAdministration_RuteLayanan_DestinationSAF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_RuteLayanan_DestinationSAF, Filter)
        End If

        Try
           
            If SqlTransObj Is Nothing Then
                For Each p As SqlCmdParam In SqlCmdParamList
                    cmd.Parameters.Add(p.Name, p.DbType)
                    cmd.Parameters(cmd.Parameters.Count - 1).Value = p.Value
                Next
            End If

             If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' As in GetDataByQuery, the shared command is cleared before the queued parameters
                ' are copied in, so only this call's names are sent.
                SqlTransObj.SqlCmd.Parameters.Clear()
                For Each p As SqlCmdParam In SqlCmdParamList
                    SqlTransObj.SqlCmd.Parameters.Add(p.Name, p.DbType)
                    SqlTransObj.SqlCmd.Parameters(SqlTransObj.SqlCmd.Parameters.Count - 1).Value = p.Value
                Next
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(dr)

            dr.Close()
            dr = Nothing

            SqlCmdParamList = New List(Of SqlCmdParam)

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
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    
    
    Public Function GetDataFilter(Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = String.Format(FAdministration_RuteLayanan_DestinationSAF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_RuteLayanan_DestinationSAF, Filter)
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
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    
    ''' <summary>
    ''' NumberOfRows fills TOP {1}. For example, Filter "NoUrutan &gt; 2" with 5 gives "SELECT TOP 5
    ''' ... WHERE NoUrutan &gt; 2;". No ORDER BY is added, so which rows come back is up to the
    ''' server unless Filter itself ends with one.
    ''' </summary>
    Public Function GetDataFilterTopN(Filter As String, NumberOfRows As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = String.Format(FAdministration_RuteLayanan_DestinationSAFTOPN, Filter, NumberOfRows)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_RuteLayanan_DestinationSAFTOPN, Filter, NumberOfRows)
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
         If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Each argument maps to one column in table order, and Nothing becomes DBNull through IIf. IIf
    ''' evaluates both branches, which has no effect here because both are plain values. On success,
    ''' Rows holds the row read back by key.
    ''' </summary>
    Public Function Insert(pKodeRuteDestinasi As Object, pKodeRute As Object, pKodeDestinasi As Object, pNoUrutan As Object, pPotonganHarga As Object, pCB As Object, pCO As Object, pMB As Object, pMO As Object, pOpenAPI As Object) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_RuteLayanan_DestinationI
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_DestinationI
        End If

        Try
           
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                cmd.Parameters(0).Value = IIf(pKodeRuteDestinasi Is Nothing, DBNull.Value, pKodeRuteDestinasi)
                cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                cmd.Parameters(1).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                cmd.Parameters(2).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                cmd.Parameters.Add("@pNoUrutan", SqlDbType.Int)
                cmd.Parameters(3).Value = IIf(pNoUrutan Is Nothing, DBNull.Value, pNoUrutan)
                cmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                cmd.Parameters(4).Value = IIf(pPotonganHarga Is Nothing, DBNull.Value, pPotonganHarga)
                cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                cmd.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                cmd.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                cmd.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                cmd.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                cmd.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                cmd.Parameters(9).Value = IIf(pOpenAPI Is Nothing, DBNull.Value, pOpenAPI)
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Parameters are added by position, so index 0 to 9 must stay in the same order as
                ' the Add calls for the Value assignments to land on the right names.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeRuteDestinasi Is Nothing, DBNull.Value, pKodeRuteDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoUrutan", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pNoUrutan Is Nothing, DBNull.Value, pNoUrutan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pPotonganHarga Is Nothing, DBNull.Value, pPotonganHarga)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pOpenAPI Is Nothing, DBNull.Value, pOpenAPI)
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            Result.IsHasResult = AssignResult(dr)

            dr.Close()
            dr = Nothing

             ' SUCCESS does not depend on the read-back finding a row. Check IsHasResult to see
             ' whether the SELECT returned it.
             Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Binds the same values as Insert, but the batch has no SELECT. The reader therefore sees no
    ''' result set, Rows is cleared, and IsHasResult is False even when the insert worked.
    ''' </summary>
    Public Function InsertNoSelect(pKodeRuteDestinasi As Object, pKodeRute As Object, pKodeDestinasi As Object, pNoUrutan As Object, pPotonganHarga As Object, pCB As Object, pCO As Object, pMB As Object, pMO As Object, pOpenAPI As Object) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_RuteLayanan_DestinationI_NS
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_DestinationI_NS
        End If

        Try
           
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                cmd.Parameters(0).Value = IIf(pKodeRuteDestinasi Is Nothing, DBNull.Value, pKodeRuteDestinasi)
                cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                cmd.Parameters(1).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                cmd.Parameters(2).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                cmd.Parameters.Add("@pNoUrutan", SqlDbType.Int)
                cmd.Parameters(3).Value = IIf(pNoUrutan Is Nothing, DBNull.Value, pNoUrutan)
                cmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                cmd.Parameters(4).Value = IIf(pPotonganHarga Is Nothing, DBNull.Value, pPotonganHarga)
                cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                cmd.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                cmd.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                cmd.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                cmd.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                cmd.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                cmd.Parameters(9).Value = IIf(pOpenAPI Is Nothing, DBNull.Value, pOpenAPI)
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeRuteDestinasi Is Nothing, DBNull.Value, pKodeRuteDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoUrutan", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pNoUrutan Is Nothing, DBNull.Value, pNoUrutan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pPotonganHarga Is Nothing, DBNull.Value, pPotonganHarga)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pOpenAPI Is Nothing, DBNull.Value, pOpenAPI)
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
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Deletes by key after reading the row back, so on success Rows holds what was removed and
    ''' IsHasResult tells whether anything matched. The result is SUCCESS even when nothing was
    ''' deleted.
    ''' </summary>
    Public Function DeleteByKey(pKodeRuteDestinasi As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_RuteLayanan_DestinationD
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_DestinationD
        End If

        Try
           
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pKodeRuteDestinasi
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRuteDestinasi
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
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    
    
    ''' <summary>
    ''' Deletes every row matching Filter, which is formatted into both the SELECT and the DELETE.
    ''' Rows receives the deleted rows. No parameters are bound, so Filter must be literal SQL.
    ''' </summary>
    Public Function DeleteFilter(Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
         If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = String.Format(FAdministration_RuteLayanan_DestinationDF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_RuteLayanan_DestinationDF, Filter)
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
         If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

   
    ''' <summary>
    ''' TRUNCATE returns no result set, so AssignResult leaves Rows empty and IsHasResult False.
    ''' Under a SqlTrans, it runs inside that transaction like the other statements.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_RuteLayanan_DestinationT
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_DestinationT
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
         If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function
    
    

    ''' <summary>
    ''' Starts an edit by remembering the key for Update and copying the stored row into a fresh
    ''' UpdateRow. The key is stored before the query runs, so even when no row matches (EMPTY), a
    ''' later Update still runs against that key.
    ''' </summary>
    Public Function BeginUpdate(pKodeRuteDestinasi As String) As ExecutionResult
        pkKodeRuteDestinasi = pKodeRuteDestinasi
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
      
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_RuteLayanan_DestinationSK
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_DestinationSK
        End If


        Try
          

            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pKodeRuteDestinasi
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRuteDestinasi
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is cleared but not filled; the loaded values go only into UpdateRow. If several
            ' rows matched, the loop leaves the last one in UpdateRow. IsHasResult is not set by
            ' this method.
            Rows.Clear()
            UpdateRow = New Administration_RuteLayanan_DestinationRow
            Result.Result = RESULTTYPE.EMPTY
            Do While dr.Read
                UpdateRow.KodeRuteDestinasi = dr(0)
                UpdateRow.KodeRute = dr(1)
                UpdateRow.KodeDestinasi = dr(2)
                ' Uses the same null handling as AssignResult: a null NoUrutan becomes 0 and a
                ' null PotonganHarga becomes Nothing. A later Update therefore writes 0, not NULL,
                ' for a NoUrutan that was null.
                If dr.IsDBNull(3) Then
                    UpdateRow.NoUrutan = 0
                Else
                    UpdateRow.NoUrutan = dr(3)
                End If
                If dr.IsDBNull(4) Then
                    UpdateRow.PotonganHarga = Nothing
                Else
                    UpdateRow.PotonganHarga = CDbl(dr(4))
                End If
                UpdateRow.CB = dr(5)
                UpdateRow.CO = dr(6)
                UpdateRow.MB = IIf(dr.IsDBNull(7), Nothing, dr(7))
                UpdateRow.MO = IIf(dr.IsDBNull(8), Nothing, dr(8))
                UpdateRow.OpenAPI = IIf(dr.IsDBNull(9), Nothing, dr(9))
                Result.Result = RESULTTYPE.SUCCESS
            Loop
            dr.Close()
            dr = Nothing

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Writes UpdateRow back to the row found by the key from BeginUpdate, then reads the updated
    ''' row into Rows. Without a prior BeginUpdate the key is Nothing, so a default ExecutionResult
    ''' is returned and no SQL runs. VB's = on strings also treats an empty key as equal to Nothing
    ''' here.
    ''' </summary>
    Public Function Update() As ExecutionResult
        If pkKodeRuteDestinasi = Nothing Then Return New ExecutionResult

        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_RuteLayanan_DestinationU
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_DestinationU
        End If

        Try
            
            If SqlTransObj Is Nothing Then
                ' On the standalone path, the stored row is first reloaded into Rows through a
                ' separate connection. The values written still come from UpdateRow, and the
                ' transaction path skips this reload.
                GetDataByKey(pkKodeRuteDestinasi)

                ' Parameter order follows the statement: index 0 is the current key, index 1 the
                ' new key from UpdateRow, then the nine other columns. PotonganHarga, MB, MO and
                ' OpenAPI map Nothing to DBNull, while the rest are passed as held.
                cmd.Parameters.Add("@pkKodeRuteDestinasi", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pkKodeRuteDestinasi
                cmd.Parameters.Add("@ppkKodeRuteDestinasi", SqlDbType.VarChar)
                cmd.Parameters(1).Value = UpdateRow.KodeRuteDestinasi
                cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                cmd.Parameters(2).Value = UpdateRow.KodeRute
                cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                cmd.Parameters(3).Value = UpdateRow.KodeDestinasi
                cmd.Parameters.Add("@pNoUrutan", SqlDbType.Int)
                cmd.Parameters(4).Value = UpdateRow.NoUrutan
                cmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                cmd.Parameters(5).Value = IIf(UpdateRow.PotonganHarga Is Nothing, DBNull.Value, UpdateRow.PotonganHarga)
                cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                cmd.Parameters(6).Value = UpdateRow.CB
                cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                cmd.Parameters(7).Value = UpdateRow.CO
                cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                cmd.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                cmd.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                cmd.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                cmd.Parameters(10).Value = IIf(UpdateRow.OpenAPI Is Nothing, DBNull.Value, UpdateRow.OpenAPI)
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeRuteDestinasi
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeRuteDestinasi
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.KodeRute
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.KodeDestinasi
                SqlTransObj.SqlCmd.Parameters.Add("@pNoUrutan", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.NoUrutan
                SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.PotonganHarga Is Nothing, DBNull.Value, UpdateRow.PotonganHarga)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlTransObj.SqlCmd.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.OpenAPI Is Nothing, DBNull.Value, UpdateRow.OpenAPI)
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

           Result.IsHasResult = AssignResult(dr)

            dr.Close()
            dr = Nothing
            ' Moves the stored key to the row's new key, so repeated Update calls keep hitting the
            ' same row. This is skipped when the statement throws, which leaves the old key in
            ' place.
            pkKodeRuteDestinasi = UpdateRow.KodeRuteDestinasi

             Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Works like Update, but the batch has no trailing SELECT, so Rows ends up empty and
    ''' IsHasResult False. On the standalone path, the GetDataByKey reload still runs first, and
    ''' AssignResult then clears the rows it loaded.
    ''' </summary>
    Public Function UpdateNoSelect() As ExecutionResult
        If pkKodeRuteDestinasi = Nothing Then Return New ExecutionResult

        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_RuteLayanan_DestinationU_NS
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_DestinationU_NS
        End If

        Try
           
            If SqlTransObj Is Nothing Then
                GetDataByKey(pkKodeRuteDestinasi)

                cmd.Parameters.Add("@pkKodeRuteDestinasi", SqlDbType.VarChar)
                cmd.Parameters(0).Value = pkKodeRuteDestinasi
                cmd.Parameters.Add("@ppkKodeRuteDestinasi", SqlDbType.VarChar)
                cmd.Parameters(1).Value = UpdateRow.KodeRuteDestinasi
                cmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                cmd.Parameters(2).Value = UpdateRow.KodeRute
                cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                cmd.Parameters(3).Value = UpdateRow.KodeDestinasi
                cmd.Parameters.Add("@pNoUrutan", SqlDbType.Int)
                cmd.Parameters(4).Value = UpdateRow.NoUrutan
                cmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                cmd.Parameters(5).Value = IIf(UpdateRow.PotonganHarga Is Nothing, DBNull.Value, UpdateRow.PotonganHarga)
                cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                cmd.Parameters(6).Value = UpdateRow.CB
                cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                cmd.Parameters(7).Value = UpdateRow.CO
                cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                cmd.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                cmd.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                cmd.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                cmd.Parameters(10).Value = IIf(UpdateRow.OpenAPI Is Nothing, DBNull.Value, UpdateRow.OpenAPI)
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeRuteDestinasi
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeRuteDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeRuteDestinasi
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.KodeRute
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.KodeDestinasi
                SqlTransObj.SqlCmd.Parameters.Add("@pNoUrutan", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.NoUrutan
                SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.PotonganHarga Is Nothing, DBNull.Value, UpdateRow.PotonganHarga)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                SqlTransObj.SqlCmd.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.OpenAPI Is Nothing, DBNull.Value, UpdateRow.OpenAPI)
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

           Result.IsHasResult = AssignResult(dr)

            dr.Close()
            dr = Nothing
            ' As in Update, the stored key follows the new value in UpdateRow.KodeRuteDestinasi.
            pkKodeRuteDestinasi = UpdateRow.KodeRuteDestinasi

             Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Filter fills both WHERE clauses and SetValues fills the SET clause. For example, Filter
    ''' "KodeRute = 'R1'" with SetValues "PotonganHarga = 0" sets that column to 0 on every R1 row.
    ''' Because the SELECT runs first, Rows gets the matching rows as they were before the change.
    ''' </summary>
    Public Function UpdateFilter(Filter As String, SetValues As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = String.Format(FAdministration_RuteLayanan_DestinationUF, Filter, SetValues)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_RuteLayanan_DestinationUF, Filter, SetValues)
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
       
        If SqlTransObj Is Nothing Then
            cmd.Connection.Close()
            cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function


   
    ''' <summary>
    ''' Items must hold exactly ten values in table column order, and vbNullChar marks a null for
    ''' PotonganHarga, MB, MO and OpenAPI. Any exception, whether from the length check or a failed
    ''' CDec or CDate, is swallowed. Nothing is then returned and nothing is added to InsertRow.
    ''' </summary>
    Public Function AddToInsertRow(Items As Object()) As Administration_RuteLayanan_DestinationRow
        Try
            If Items.Length <> 10 Then Throw New Exception("Length not matched")
            Dim n As New Administration_RuteLayanan_DestinationRow
            n.KodeRuteDestinasi = Items(0)
            n.KodeRute = Items(1)
            n.KodeDestinasi = Items(2)
            ' NoUrutan has no vbNullChar case and is assigned as given, as are KodeRuteDestinasi,
            ' KodeRute, KodeDestinasi and CB.
            n.NoUrutan = Items(3)
            If vbNullChar.Equals(Items(4)) Then
                n.PotonganHarga = Nothing
            Else
                n.PotonganHarga = CDec(Items(4))
            End If
            n.CB = Items(5)
            ' CO goes through CDate with no null marker, so a value that cannot convert ends the
            ' whole call with Nothing.
            n.CO = CDate(Items(6))
            ' IIf evaluates both arms; the comparison with vbNullChar decides whether MB becomes
            ' Nothing.
            n.MB = IIf(Items(7) = vbNullChar, Nothing, Items(7))
            If vbNullChar.Equals(Items(8)) Then
                n.MO = Nothing
            Else
                n.MO = CDate(Items(8))
            End If
            n.OpenAPI = IIf(Items(9) = vbNullChar, Nothing, Items(9))
            InsertRow.Add(n)
            Return n
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    
    ''' <summary>
    ''' Sends all staged InsertRow entries in one SqlBulkCopy. The list is cleared only on success,
    ''' so after FAILED the same rows remain and a retry sends them again. With no column mappings,
    ''' SqlBulkCopy matches columns by ordinal, so the column order here must match the table.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult
        Try
            Dim tbl As New DataTable("Administration_RuteLayanan_Destination")
            ' These columns are untyped. Each row's values come from its RowArray and are
            ' converted by SqlBulkCopy when written.
            tbl.Columns.Add("KodeRuteDestinasi")
            tbl.Columns.Add("KodeRute")
            tbl.Columns.Add("KodeDestinasi")
            tbl.Columns.Add("NoUrutan")
            tbl.Columns.Add("PotonganHarga")
            tbl.Columns.Add("CB")
            tbl.Columns.Add("CO")
            tbl.Columns.Add("MB")
            tbl.Columns.Add("MO")
            tbl.Columns.Add("OpenAPI")
            For Each r As Administration_RuteLayanan_DestinationRow In InsertRow
                tbl.Rows.Add(r.RowArray)
            Next
            
            If SqlTransObj Is Nothing Then
                Using sqlCon As New SqlConnection(ConnectionString)
                    sqlCon.Open()
                    Using sqlBlk As New SqlBulkCopy(sqlCon)
                        sqlBlk.DestinationTableName = "Administration_RuteLayanan_Destination"
                        sqlBlk.WriteToServer(tbl)
                    End Using
                    tbl.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' In transaction mode, the copy uses the SqlTrans connection and transaction, so
                ' the rows commit or roll back together with the other statements.
                Using sqlBlk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    sqlBlk.DestinationTableName = "Administration_RuteLayanan_Destination"
                    sqlBlk.WriteToServer(tbl)
                End Using
                tbl.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
            End If
            InsertRow.Clear()
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Returns True when GetDataByKey finds a row with this key and False otherwise. GetDataByKey
    ''' catches query errors itself, so a failed query returns the unset IsHasResult of a FAILED
    ''' result instead of throwing. Rows and LastExecutionResult are replaced as a side effect.
    ''' </summary>
    Public Function IsKeyAvailable(pKodeRuteDestinasi As String) As Boolean
        Try
            Dim dtAdministration_RuteLayanan_Destination As ExecutionResult = GetDataByKey(pKodeRuteDestinasi)
            If dtAdministration_RuteLayanan_Destination.IsHasResult Then Return True Else Return False
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads only the reader's first result set. The delete and filter-update batches rely on this
    ''' because their SELECT comes first. Columns are read by ordinal 0 to 9, matching the SELECT
    ''' lists above.
    ''' </summary>
    Public Function AssignResult(Dr As SqlDataReader) As Boolean
        Rows.Clear()
        Do While Dr.Read()
            Dim nAdministration_RuteLayanan_Destination As New Administration_RuteLayanan_DestinationRow
            nAdministration_RuteLayanan_Destination.KodeRuteDestinasi = Dr(0)
            nAdministration_RuteLayanan_Destination.KodeRute = Dr(1)
            nAdministration_RuteLayanan_Destination.KodeDestinasi = Dr(2)
            ' A null NoUrutan becomes 0 and a null PotonganHarga becomes Nothing, while a non-null
            ' PotonganHarga goes through CDbl. MB, MO and OpenAPI map null to Nothing, and the
            ' remaining columns are assigned directly.
            If Dr.IsDBNull(3) Then
                nAdministration_RuteLayanan_Destination.NoUrutan = 0
            Else
                nAdministration_RuteLayanan_Destination.NoUrutan = Dr(3)
            End If
            If Dr.IsDBNull(4) Then
                nAdministration_RuteLayanan_Destination.PotonganHarga = Nothing
            Else
                nAdministration_RuteLayanan_Destination.PotonganHarga = CDbl(Dr(4))
            End If
            nAdministration_RuteLayanan_Destination.CB = Dr(5)
            nAdministration_RuteLayanan_Destination.CO = Dr(6)
            nAdministration_RuteLayanan_Destination.MB = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            nAdministration_RuteLayanan_Destination.MO = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            nAdministration_RuteLayanan_Destination.OpenAPI = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            Rows.Add(nAdministration_RuteLayanan_Destination)
        Loop

        ' True when at least one row was read; the query methods store this in IsHasResult.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' One queued parameter. Name is matched against the placeholder in the SQL, and DbType sets
    ''' the SqlDbType. Value is copied to the command without conversion, so a .NET Nothing is not
    ''' turned into DBNull here.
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

End Class
