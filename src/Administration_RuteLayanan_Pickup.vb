Partial Public Class Administration_RuteLayanan_Pickup

    ''' <summary>
    ''' Used only when no SqlTrans was supplied; each stand-alone call opens its own connection from
    ''' this string and disposes it before returning.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Applied only to readers run on a command this class created itself. CloseConnection makes
    ''' closing the reader also close that command's connection. Calls that go through the shared
    ''' SqlTrans command run ExecuteReader with the default behaviour, so the transaction's
    ''' connection stays open for later work.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection

    ''' <summary>
    ''' Most data methods store the result they return here just before returning. The early exit in
    ''' Update and UpdateNoSelect does not, and neither does an exception thrown before the Try, so
    ''' in those cases the previous call's result stays in place.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult

    ''' <summary>
    ''' Holds the rows from the most recent read. AssignResult clears and refills it, and
    ''' BeginUpdate clears it without refilling it. After a write, it holds whatever the write
    ''' batch's SELECT returned.
    ''' </summary>
    Public Rows As New List(Of Administration_RuteLayanan_PickupRow)
    ''' <summary>
    ''' Returns the first element of Rows. On an empty list, the List indexer throws
    ''' ArgumentOutOfRangeException, so callers check RowCount or an EMPTY result before using it.
    ''' </summary>
    Public ReadOnly Property Row() As Administration_RuteLayanan_PickupRow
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
    ''' Edit buffer for the key-based update cycle. BeginUpdate replaces it with the stored row's
    ''' values, the caller changes its fields, and Update or UpdateNoSelect send them. Its
    ''' KodeRutePickup is written into the key column, so changing it moves the row to a new key.
    ''' </summary>
    Public UpdateRow As New Administration_RuteLayanan_PickupRow
    ''' <summary>
    ''' Queue of rows built by AddToInsertRow and sent together by BulkInsert. It is emptied only
    ''' after a successful bulk copy, so a failed copy leaves the rows queued.
    ''' </summary>
    Public InsertRow As New List(Of Administration_RuteLayanan_PickupRow)

    ''' <summary>
    ''' Parameters queued by AddParam. Only GetDataByQuery and GetDataByParam bind them, and both
    ''' replace the list with a new empty one once reading succeeds. The other methods neither read
    ''' nor clear it.
    ''' </summary>
    Public SqlCmdParamList As New List(Of SqlCmdParam)

    ''' <summary>
    ''' Builds a new DataTable on every read, copying the current contents of Rows. The table is a
    ''' snapshot: editing it does not change Rows, and later reads do not update it.
    ''' </summary>
    Public ReadOnly Property Administration_RuteLayanan_PickupDataTable As DataTable
        Get
            Dim dt As New DataTable("Administration_RuteLayanan_Pickup")

            dt.Columns.Add("KodeRutePickup", GetType(String))
            dt.Columns.Add("KodeRute", GetType(String))
            dt.Columns.Add("KodePickup", GetType(String))
            dt.Columns.Add("NoUrutan", GetType(Integer))
            dt.Columns.Add("PotonganHarga", GetType(Decimal))
            dt.Columns.Add("CB", GetType(String))
            dt.Columns.Add("CO", GetType(DateTime))
            dt.Columns.Add("MB", GetType(String))
            dt.Columns.Add("MO", GetType(DateTime))
            dt.Columns.Add("OpenAPI", GetType(String))

            For Each r In Rows
                ' The array order must match the ten columns added above, because
                ' DataRowCollection.Add fills columns by position. Reordering one without the
                ' other puts values under the wrong column or fails on a type mismatch.
                Dim NewRow() As Object = {r.KodeRutePickup, r.KodeRute, r.KodePickup, r.NoUrutan, r.PotonganHarga, r.CB, r.CO, r.MB, r.MO, r.OpenAPI}
                dt.Rows.Add(NewRow)
            Next

            ' Refills SubColNameList before ReplaceColumnName reads it, so the mapping is always
            ' the full ten-entry set, whatever state the list was in.
            PrepareNewColName()
            Return Common.ReplaceColumnName(dt, SubColNameList)

        End Get
    End Property

    ''' <summary>
    ''' Pairs each column name with a spaced display label. PrepareNewColName rebuilds it from
    ''' scratch, and the DataTable property passes it to Common.ReplaceColumnName.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    Public Sub AddParam(ByVal Name As String, ByVal DbType As Data.SqlDbType, ByVal Value As Object)
        SqlCmdParamList.Add(New SqlCmdParam(Name, DbType, Value))
    End Sub
    Public Sub PrepareNewColName()
        ' Clearing first keeps repeated reads of the DataTable property from appending a second
        ' copy of the ten pairs.
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodeRutePickup", "Kode Rute Pickup"))
        SubColNameList.Add(New SubsColName("KodeRute", "Kode Rute"))
        SubColNameList.Add(New SubsColName("KodePickup", "Kode Pickup"))
        SubColNameList.Add(New SubsColName("NoUrutan", "No Urutan"))
        SubColNameList.Add(New SubsColName("PotonganHarga", "Potongan Harga"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
        SubColNameList.Add(New SubsColName("OpenAPI", "Open A P I"))

    End Sub

    ''' <summary>
    ''' Set only by the second constructor. When present, every method runs through its shared
    ''' SqlCmd, and BulkInsert also uses its SqlCon and SqlTrn, instead of opening a connection.
    ''' None of these objects is disposed here.
    ''' </summary>
    Private SqlTransObj As SqlTrans

    ''' <summary>
    ''' Key captured by BeginUpdate. Update and UpdateNoSelect use it in their WHERE clause, then
    ''' set it to UpdateRow.KodeRutePickup, so the next update finds the row under its possibly
    ''' changed key.
    ''' </summary>
    Private pkKodeRutePickup As String = Nothing

    ' clause select key----------------------------------
    Private FAdministration_RuteLayanan_PickupSA As String = "SELECT [KodeRutePickup], [KodeRute], [KodePickup], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Pickup];"
    ''' <summary>
    ''' In these filter templates, String.Format replaces {0} with the caller's text exactly as
    ''' given, so the filter must be a complete SQL predicate such as "[KodeRute] = 'R1'". Braces
    ''' inside the filter argument are not treated as format items, because only the template is
    ''' parsed for them.
    ''' </summary>
    Private FAdministration_RuteLayanan_PickupSAP As String = "SELECT [KodeRutePickup], [KodeRute], [KodePickup], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Pickup] WHERE {0};"
    Private FAdministration_RuteLayanan_PickupSAF As String = "SELECT [KodeRutePickup], [KodeRute], [KodePickup], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Pickup] WHERE {0};"
    ''' <summary>
    ''' {0} takes the filter and {1} takes the row count. For example, a filter of "[NoUrutan] &gt;
    ''' 2" with NumberOfRows 5 becomes "SELECT TOP 5 ... WHERE [NoUrutan] &gt; 2;". No ORDER BY is
    ''' added, so which rows make up the top N is left to the server.
    ''' </summary>
    Private FAdministration_RuteLayanan_PickupSAFTOPN As String = "SELECT TOP {1} [KodeRutePickup], [KodeRute], [KodePickup], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Pickup] WHERE {0};"
    Private FAdministration_RuteLayanan_PickupSK As String = "SELECT [KodeRutePickup], [KodeRute], [KodePickup], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Pickup] WHERE [KodeRutePickup] = @pKodeRutePickup;"

    ' clause insert -------------------------------------
    Private FAdministration_RuteLayanan_PickupI As String = "INSERT INTO [Administration_RuteLayanan_Pickup] ([KodeRutePickup], [KodeRute], [KodePickup], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI]) VALUES (@pKodeRutePickup, @pKodeRute, @pKodePickup, @pNoUrutan, @pPotonganHarga, @pCB, @pCO, @pMB, @pMO, @pOpenAPI); SELECT [KodeRutePickup], [KodeRute], [KodePickup], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Pickup] WHERE [KodeRutePickup] = @pKodeRutePickup;"
    ''' <summary>
    ''' Same INSERT as the template above but without the trailing SELECT. The reader therefore
    ''' returns no rows, so Rows ends up empty and IsHasResult false even when the insert succeeds.
    ''' The template above reads the new row back by its key.
    ''' </summary>
    Private FAdministration_RuteLayanan_PickupI_NS As String = "INSERT INTO [Administration_RuteLayanan_Pickup] ([KodeRutePickup], [KodeRute], [KodePickup], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI]) VALUES (@pKodeRutePickup, @pKodeRute, @pKodePickup, @pNoUrutan, @pPotonganHarga, @pCB, @pCO, @pMB, @pMO, @pOpenAPI);"

    ' clause delete -------------------------------------
    Private FAdministration_RuteLayanan_PickupD As String = "SELECT [KodeRutePickup], [KodeRute], [KodePickup], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Pickup] WHERE [KodeRutePickup] = @pKodeRutePickup; DELETE FROM [Administration_RuteLayanan_Pickup] WHERE [KodeRutePickup] = @pKodeRutePickup;"
    ''' <summary>
    ''' The SELECT comes before the DELETE and both use the same filter text, so Rows receives the
    ''' rows as they were just before removal. The filter appears twice, once in each statement. The
    ''' key-based delete template above follows the same order.
    ''' </summary>
    Private FAdministration_RuteLayanan_PickupDF As String = "SELECT [KodeRutePickup], [KodeRute], [KodePickup], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Pickup] WHERE {0}; DELETE FROM [Administration_RuteLayanan_Pickup] WHERE {0};"
    ''' <summary>
    ''' TRUNCATE returns no result set, so a successful Truncate leaves Rows empty.
    ''' </summary>
    Private FAdministration_RuteLayanan_PickupT As String = "TRUNCATE TABLE [Administration_RuteLayanan_Pickup];"
    ' clause update -------------------------------------
    Private FAdministration_RuteLayanan_PickupU As String = "UPDATE [Administration_RuteLayanan_Pickup] SET [KodeRutePickup] = @ppkKodeRutePickup, [KodeRute] = @pKodeRute, [KodePickup] = @pKodePickup, [NoUrutan] = @pNoUrutan, [PotonganHarga] = @pPotonganHarga, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [OpenAPI] = @pOpenAPI WHERE [KodeRutePickup] = @pkKodeRutePickup; SELECT [KodeRutePickup], [KodeRute], [KodePickup], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Pickup] WHERE [KodeRutePickup] = @ppkKodeRutePickup;"
    Private FAdministration_RuteLayanan_PickupU_NS As String = "UPDATE [Administration_RuteLayanan_Pickup] SET [KodeRutePickup] = @ppkKodeRutePickup, [KodeRute] = @pKodeRute, [KodePickup] = @pKodePickup, [NoUrutan] = @pNoUrutan, [PotonganHarga] = @pPotonganHarga, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [OpenAPI] = @pOpenAPI WHERE [KodeRutePickup] = @pkKodeRutePickup;"
    ''' <summary>
    ''' {0} is the filter used by both the SELECT and the UPDATE, and {1} is a raw SET list such as
    ''' "[NoUrutan] = 2". Because the SELECT runs first, Rows holds the matching rows' values from
    ''' before the update.
    ''' </summary>
    Private FAdministration_RuteLayanan_PickupUF As String = "SELECT [KodeRutePickup], [KodeRute], [KodePickup], [NoUrutan], [PotonganHarga], [CB], [CO], [MB], [MO], [OpenAPI] FROM [Administration_RuteLayanan_Pickup] WHERE {0}; UPDATE [Administration_RuteLayanan_Pickup] SET {1} WHERE {0};"


    ''' <summary>
    ''' Stand-alone mode: every call opens and disposes its own connection built from this string.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub
    ''' <summary>
    ''' Transaction mode: all commands run on the supplied SqlTrans. ConnectionString is not set, so
    ''' the stand-alone branches are never taken.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

'-----------collection data----------------
    Public Function GetData() As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        ' Each method follows the same two-way pattern. Without a transaction it builds a new
        ' command and connection; with one it reconfigures the shared SqlCmd, overwriting whatever
        ' text the previous call left there.
        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = FAdministration_RuteLayanan_PickupSA
            ' Open is called before the Try, so a connection failure is thrown to the caller
            ' rather than returned as a FAILED result, and LastExecutionResult is not updated.
            Cn.Connection.Open()

        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_PickupSA
        End If
        
        Try
            If (SqlTransObj Is Nothing) Then
                Dr = Cn.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command keeps the parameters of the previous call, so they are
                ' cleared before running parameterless text. A freshly created command has none to
                ' clear.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            
            ' AssignResult clears Rows and reads every returned row into it; its return value
            ' tells whether any row came back.
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' EMPTY and SUCCESS both mean the query ran; EMPTY only says no rows matched.
            If (Rows.Count = 0) Then ExecResult.Result = RESULTTYPE.EMPTY Else ExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            ' AssignResult clears Rows before reading, so a failure partway through leaves Rows
            ' holding only the rows read before the error.
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        ' Only the command and connection created in this call are disposed. A transaction's
        ' objects belong to the SqlTrans and stay open.
        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    ''' <summary>
    ''' Runs the caller's complete SQL text instead of a template, binding any parameters queued
    ''' with AddParam. The text must return the ten columns in the template order, because
    ''' AssignResult reads them by position.
    ''' </summary>
    Public Function GetDataByQuery(ByVal Query As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = Query
            Cn.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = Query
        End If
        
        Try

            ' Picks whichever command this call will execute, so the binding loop below serves
            ' both branches.
            Dim Cmd As SqlClient.SqlCommand = If(SqlTransObj Is Nothing, Cn, SqlTransObj.SqlCmd)
            ' Also clears the shared command's leftover parameters in transaction mode; on a new
            ' command this has no effect.
            Cmd.Parameters.Clear()
            For Each Param As SqlCmdParam In SqlCmdParamList
                Cmd.Parameters.Add(Param.Name, Param.DbType)
                ' Sets the value on the parameter just added, so each queued entry keeps its own
                ' name, type and value in list order.
                Cmd.Parameters(Cmd.Parameters.Count - 1).Value = Param.Value
            Next
            
            If (SqlTransObj Is Nothing) Then
                Dr = Cn.ExecuteReader(CommandBehaviour)
            Else
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            
            ' The queue is reset only after a successful read. On failure this line is skipped and
            ' the parameters stay queued, so any later AddParam calls add to them.
            SqlCmdParamList = New List(Of SqlCmdParam)

            If (Rows.Count = 0) Then ExecResult.Result = RESULTTYPE.EMPTY Else ExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function


    ''' <summary>
    ''' Loads at most the rows whose key equals pKodeRutePickup into Rows. IsKeyAvailable reads its
    ''' IsHasResult, and Update calls it before writing.
    ''' </summary>
    Public Function GetDataByKey(ByVal pKodeRutePickup As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = FAdministration_RuteLayanan_PickupSK
            Cn.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_PickupSK
        End If
        
            Try

                If (SqlTransObj Is Nothing) Then

                    ' The new command has no parameters yet, so the one added here sits at index
                    ' 0, which is where the value is assigned.
                    Cn.Parameters.Add("@pKodeRutePickup", Data.SqlDbType.VarChar)
                    Cn.Parameters(0).Value = pKodeRutePickup
                    Dr = Cn.ExecuteReader(CommandBehaviour)
                Else
                    SqlTransObj.SqlCmd.Parameters.Clear()

                    ' The shared command is cleared above, so this parameter also lands at index 0
                    ' before its value is set.
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodeRutePickup", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRutePickup
                    Dr = SqlTransObj.SqlCmd.ExecuteReader()

                End If
                
                ExecResult.IsHasResult = AssignResult(Dr)
                Dr.Close()
                Dr = Nothing

                If (Rows.Count = 0) Then ExecResult.Result = RESULTTYPE.EMPTY Else ExecResult.Result = RESULTTYPE.SUCCESS

            Catch ex As Exception
                If Dr IsNot Nothing Then Dr.Close()
                ExecResult.MessageException = ex.Message
                ExecResult.Result = RESULTTYPE.FAILED
            End Try
        

        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    Public Function GetDataByParam(ByVal Filter As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = String.Format(FAdministration_RuteLayanan_PickupSAF, Filter)
            Cn.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_RuteLayanan_PickupSAF, Filter)
        End If
        
        Try
            Dim Cmd As SqlClient.SqlCommand = If(SqlTransObj Is Nothing, Cn, SqlTransObj.SqlCmd)
            Cmd.Parameters.Clear()
            For Each Param As SqlCmdParam In SqlCmdParamList
                Cmd.Parameters.Add(Param.Name, Param.DbType)
                Cmd.Parameters(Cmd.Parameters.Count - 1).Value = Param.Value
            Next
            
            If (SqlTransObj Is Nothing) Then
                Dr = Cn.ExecuteReader(CommandBehaviour)
            Else
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            SqlCmdParamList = New List(Of SqlCmdParam)

            If (Rows.Count = 0) Then ExecResult.Result = RESULTTYPE.EMPTY Else ExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    ''' <summary>
    ''' Runs the filter text with no parameters bound. Any parameters queued by AddParam are neither
    ''' used nor cleared here.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = String.Format(FAdministration_RuteLayanan_PickupSAF, Filter)
            Cn.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_RuteLayanan_PickupSAF, Filter)
        End If
        
        Try

            If (SqlTransObj Is Nothing) Then
                Dr = Cn.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            If (Rows.Count = 0) Then ExecResult.Result = RESULTTYPE.EMPTY Else ExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    ''' <summary>
    ''' Same as GetDataFilter but caps the result with TOP. NumberOfRows is formatted into the text
    ''' as a number; the queued parameters are not bound.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = String.Format(FAdministration_RuteLayanan_PickupSAFTOPN, Filter, NumberOfRows)
            Cn.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_RuteLayanan_PickupSAFTOPN, Filter, NumberOfRows)
        End If
        
        Try

            If (SqlTransObj Is Nothing) Then
                Dr = Cn.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            If (Rows.Count = 0) Then ExecResult.Result = RESULTTYPE.EMPTY Else ExecResult.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    ' -------------collection data-----------------

    ' -------------record manipulation--------------
    ' insert
    Public Function Insert(
		ByVal pKodeRutePickup As Object, 
		ByVal pKodeRute As Object, 
		ByVal pKodePickup As Object, 
		ByVal pNoUrutan As Object, 
		ByVal pPotonganHarga As Object, 
		ByVal pCB As Object, 
		ByVal pCO As Object, 
		ByVal pMB As Object, 
		ByVal pMO As Object, 
		ByVal pOpenAPI As Object) As ExecutionResult
        ' Inserts one row from ten loosely typed values, sending Nothing as SQL NULL. The batch
        ' then selects the row back by the inserted key, so Rows holds it on success.
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = FAdministration_RuteLayanan_PickupI
            Cn.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_PickupI
        End If
        
            Try
                If (SqlTransObj Is Nothing) Then
                    ' Parameters are added in a fixed order and their values are assigned by
                    ' index. Each index must match the position of its Add call, and each name
                    ' must match a placeholder in the insert template.
                    Cn.Parameters.Add("@pKodeRutePickup", Data.SqlDbType.VarChar)
                    ' IIf turns Nothing into DBNull.Value so the column receives NULL; any other
                    ' value is sent as given and converted to the declared SqlDbType.
                    Cn.Parameters(0).Value = IIf(pKodeRutePickup Is Nothing, DBNull.Value, pKodeRutePickup)
                    Cn.Parameters.Add("@pKodeRute", Data.SqlDbType.VarChar)
                    Cn.Parameters(1).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                    Cn.Parameters.Add("@pKodePickup", Data.SqlDbType.VarChar)
                    Cn.Parameters(2).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                    Cn.Parameters.Add("@pNoUrutan", Data.SqlDbType.Int)
                    Cn.Parameters(3).Value = IIf(pNoUrutan Is Nothing, DBNull.Value, pNoUrutan)
                    Cn.Parameters.Add("@pPotonganHarga", Data.SqlDbType.Decimal)
                    Cn.Parameters(4).Value = IIf(pPotonganHarga Is Nothing, DBNull.Value, pPotonganHarga)
                    Cn.Parameters.Add("@pCB", Data.SqlDbType.VarChar)
                    Cn.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                    Cn.Parameters.Add("@pCO", Data.SqlDbType.DateTime)
                    Cn.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                    Cn.Parameters.Add("@pMB", Data.SqlDbType.VarChar)
                    Cn.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                    Cn.Parameters.Add("@pMO", Data.SqlDbType.DateTime)
                    Cn.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                    Cn.Parameters.Add("@pOpenAPI", Data.SqlDbType.VarChar)
                    Cn.Parameters(9).Value = IIf(pOpenAPI Is Nothing, DBNull.Value, pOpenAPI)


                    Dr = Cn.ExecuteReader(CommandBehaviour)
                Else
                    ' Clearing first means the indexes 0 to 9 used below refer to this call's
                    ' parameters, not ones left on the shared command by an earlier call.
                    SqlTransObj.SqlCmd.Parameters.Clear()
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodeRutePickup", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeRutePickup Is Nothing, DBNull.Value, pKodeRutePickup)
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                    SqlTransObj.SqlCmd.Parameters.Add("@pNoUrutan", Data.SqlDbType.Int)
                    SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pNoUrutan Is Nothing, DBNull.Value, pNoUrutan)
                    SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", Data.SqlDbType.Decimal)
                    SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pPotonganHarga Is Nothing, DBNull.Value, pPotonganHarga)
                    SqlTransObj.SqlCmd.Parameters.Add("@pCB", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                    SqlTransObj.SqlCmd.Parameters.Add("@pCO", Data.SqlDbType.DateTime)
                    SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                    SqlTransObj.SqlCmd.Parameters.Add("@pMB", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                    SqlTransObj.SqlCmd.Parameters.Add("@pMO", Data.SqlDbType.DateTime)
                    SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                    SqlTransObj.SqlCmd.Parameters.Add("@pOpenAPI", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pOpenAPI Is Nothing, DBNull.Value, pOpenAPI)


                    Dr = SqlTransObj.SqlCmd.ExecuteReader()
                End If
                
                ' True when the trailing SELECT found the row under the inserted key; a successful
                ' insert normally makes this true.
                ExecResult.IsHasResult = AssignResult(Dr)
                Dr.Close()
                Dr = Nothing

                ' SUCCESS only means the batch executed without an exception. The actual outcome
                ' is in IsHasResult and Rows.
                ExecResult.Result = RESULTTYPE.SUCCESS
            Catch ex As Exception
                If Dr IsNot Nothing Then Dr.Close()
                ExecResult.MessageException = ex.Message
                ExecResult.Result = RESULTTYPE.FAILED
            End Try
        
        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    ' insert
    Public Function InsertNoSelect(
		ByVal pKodeRutePickup As Object, 
		ByVal pKodeRute As Object, 
		ByVal pKodePickup As Object, 
		ByVal pNoUrutan As Object, 
		ByVal pPotonganHarga As Object, 
		ByVal pCB As Object, 
		ByVal pCO As Object, 
		ByVal pMB As Object, 
		ByVal pMO As Object, 
		ByVal pOpenAPI As Object) As ExecutionResult
        ' Same insert as Insert with the same NULL mapping, but without reading the row back. Rows
        ' is left empty and IsHasResult false after success.
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = FAdministration_RuteLayanan_PickupI_NS
            Cn.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_PickupI_NS
        End If
        
            Try
                If (SqlTransObj Is Nothing) Then
                    Cn.Parameters.Add("@pKodeRutePickup", Data.SqlDbType.VarChar)
                    Cn.Parameters(0).Value = IIf(pKodeRutePickup Is Nothing, DBNull.Value, pKodeRutePickup)
                    Cn.Parameters.Add("@pKodeRute", Data.SqlDbType.VarChar)
                    Cn.Parameters(1).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                    Cn.Parameters.Add("@pKodePickup", Data.SqlDbType.VarChar)
                    Cn.Parameters(2).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                    Cn.Parameters.Add("@pNoUrutan", Data.SqlDbType.Int)
                    Cn.Parameters(3).Value = IIf(pNoUrutan Is Nothing, DBNull.Value, pNoUrutan)
                    Cn.Parameters.Add("@pPotonganHarga", Data.SqlDbType.Decimal)
                    Cn.Parameters(4).Value = IIf(pPotonganHarga Is Nothing, DBNull.Value, pPotonganHarga)
                    Cn.Parameters.Add("@pCB", Data.SqlDbType.VarChar)
                    Cn.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                    Cn.Parameters.Add("@pCO", Data.SqlDbType.DateTime)
                    Cn.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                    Cn.Parameters.Add("@pMB", Data.SqlDbType.VarChar)
                    Cn.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                    Cn.Parameters.Add("@pMO", Data.SqlDbType.DateTime)
                    Cn.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                    Cn.Parameters.Add("@pOpenAPI", Data.SqlDbType.VarChar)
                    Cn.Parameters(9).Value = IIf(pOpenAPI Is Nothing, DBNull.Value, pOpenAPI)

                    Dr = Cn.ExecuteReader(CommandBehaviour)
                Else
                    SqlTransObj.SqlCmd.Parameters.Clear()
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodeRutePickup", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeRutePickup Is Nothing, DBNull.Value, pKodeRutePickup)
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeRute Is Nothing, DBNull.Value, pKodeRute)
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                    SqlTransObj.SqlCmd.Parameters.Add("@pNoUrutan", Data.SqlDbType.Int)
                    SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pNoUrutan Is Nothing, DBNull.Value, pNoUrutan)
                    SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", Data.SqlDbType.Decimal)
                    SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pPotonganHarga Is Nothing, DBNull.Value, pPotonganHarga)
                    SqlTransObj.SqlCmd.Parameters.Add("@pCB", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                    SqlTransObj.SqlCmd.Parameters.Add("@pCO", Data.SqlDbType.DateTime)
                    SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                    SqlTransObj.SqlCmd.Parameters.Add("@pMB", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                    SqlTransObj.SqlCmd.Parameters.Add("@pMO", Data.SqlDbType.DateTime)
                    SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                    SqlTransObj.SqlCmd.Parameters.Add("@pOpenAPI", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pOpenAPI Is Nothing, DBNull.Value, pOpenAPI)

                    Dr = SqlTransObj.SqlCmd.ExecuteReader()
                End If
                
                ' The batch has no SELECT, so AssignResult finds no rows: Rows is cleared and
                ' IsHasResult becomes false.
                ExecResult.IsHasResult = AssignResult(Dr)
                Dr.Close()
                Dr = Nothing

                ExecResult.Result = RESULTTYPE.SUCCESS
            Catch ex As Exception
                If Dr IsNot Nothing Then Dr.Close()
                ExecResult.MessageException = ex.Message
                ExecResult.Result = RESULTTYPE.FAILED
            End Try
        
        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    'delete by key
    Public Function DeleteByKey(ByVal pKodeRutePickup As String) As ExecutionResult
        ' Deletes by key and returns the deleted row in Rows, because the batch selects it before
        ' running the DELETE.
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = FAdministration_RuteLayanan_PickupD
            Cn.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_PickupD
        End If
        
            Try
                If (SqlTransObj Is Nothing) Then

                    Cn.Parameters.Add("@pKodeRutePickup", Data.SqlDbType.VarChar)
                    Cn.Parameters(0).Value = pKodeRutePickup
                    Dr = Cn.ExecuteReader(CommandBehaviour)
                Else
                    SqlTransObj.SqlCmd.Parameters.Clear()

                    SqlTransObj.SqlCmd.Parameters.Add("@pKodeRutePickup", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRutePickup
                    Dr = SqlTransObj.SqlCmd.ExecuteReader()

                End If
                
                ' IsHasResult here tells whether a row with that key existed before the delete.
                ' SUCCESS is set even when nothing matched.
                ExecResult.IsHasResult = AssignResult(Dr)
                Dr.Close()
                Dr = Nothing

                ExecResult.Result = RESULTTYPE.SUCCESS
            Catch ex As Exception
                If Dr IsNot Nothing Then Dr.Close()
                ExecResult.MessageException = ex.Message
                ExecResult.Result = RESULTTYPE.FAILED
            End Try
        
        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    'delete by filter
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        ' Deletes every row matching the raw filter text. Rows receives those rows as they were
        ' before deletion, and no queued parameters are bound.
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = String.Format(FAdministration_RuteLayanan_PickupDF, Filter)
            Cn.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_RuteLayanan_PickupDF, Filter)
        End If
        
        Try
            If (SqlTransObj Is Nothing) Then
                Dr = Cn.ExecuteReader(CommandBehaviour)
            Else
                ' Clearing leaves the shared command with no parameters, so a filter here cannot
                ' refer to @ placeholders.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    'Truncate
    Public Function Truncate() As ExecutionResult
        ' Removes all rows with TRUNCATE TABLE in one statement; no filter or key is involved.
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = FAdministration_RuteLayanan_PickupT
            Cn.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_PickupT
        End If
        
        Try
            If (SqlTransObj Is Nothing) Then
                Dr = Cn.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            
            ' TRUNCATE returns no rows, so this clears Rows and sets IsHasResult to false.
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    ' begin update
    Public Function BeginUpdate(ByVal pKodeRutePickup As String) As ExecutionResult
        ' The key is stored before the lookup and kept even if no row is found or the read fails.
        ' A later Update will still run against this key.
        Me.pkKodeRutePickup = pKodeRutePickup
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = FAdministration_RuteLayanan_PickupSK
            Cn.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_PickupSK
        End If
        
            Try

                If (SqlTransObj Is Nothing) Then

                    Cn.Parameters.Add("@pKodeRutePickup", Data.SqlDbType.VarChar)
                    Cn.Parameters(0).Value = pKodeRutePickup
                    Dr = Cn.ExecuteReader(CommandBehaviour)
                Else
                    SqlTransObj.SqlCmd.Parameters.Clear()

                    SqlTransObj.SqlCmd.Parameters.Add("@pKodeRutePickup", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(0).Value = pKodeRutePickup
                    Dr = SqlTransObj.SqlCmd.ExecuteReader()

                End If
                
                ' BeginUpdate clears Rows and does not refill it. The stored values go only into
                ' UpdateRow, so Rows is empty after this call.
                Rows.Clear()
                ' A fresh UpdateRow keeps edits from an earlier update cycle from carrying over
                ' when the key matches nothing.
                UpdateRow = New Administration_RuteLayanan_PickupRow
                ' EMPTY until the loop reads a row, so a missing key is reported as EMPTY with
                ' UpdateRow left freshly constructed.
                ExecResult.Result = RESULTTYPE.EMPTY

            ' Each row read overwrites the same UpdateRow, so with several matches only the last
            ' one would remain. A key lookup normally returns at most one row.
            While Dr.Read
                UpdateRow.KodeRutePickup = Dr(0)
                UpdateRow.KodeRute = Dr(1)
                UpdateRow.KodePickup = Dr(2)
                ' Columns 3, 4, 7, 8 and 9 are checked for DBNull. Columns 0 to 2, 5 and 6 are
                ' read directly, so the code expects non-null values there.
                If Dr.IsDBNull(3) Then UpdateRow.NoUrutan = Nothing Else UpdateRow.NoUrutan = Dr(3)
                ' The decimal column is converted with CDbl before being stored in PotonganHarga,
                ' matching AssignResult.
                If Dr.IsDBNull(4) Then UpdateRow.PotonganHarga = Nothing Else UpdateRow.PotonganHarga = CDbl(Dr(4))
                UpdateRow.CB = Dr(5)
                UpdateRow.CO = Dr(6)
                UpdateRow.MB = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
                UpdateRow.MO = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
                UpdateRow.OpenAPI = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
                ExecResult.Result = RESULTTYPE.SUCCESS
            End While
                Dr.Close()
                Dr = Nothing

            Catch ex As Exception
                If Dr IsNot Nothing Then Dr.Close()
                ExecResult.MessageException = ex.Message
                ExecResult.Result = RESULTTYPE.FAILED
            End Try
        
        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    ' update
    Public Function Update() As ExecutionResult
        ' Without a key from BeginUpdate there is nothing to target. The method returns a fresh
        ' result without touching the database or LastExecutionResult.
        If pkKodeRutePickup = Nothing Then Return New ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = FAdministration_RuteLayanan_PickupU
            Cn.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_PickupU
        End If
        
            Try
                If (SqlTransObj Is Nothing) Then
                    ' Only the stand-alone branch calls GetDataByKey. It runs on its own
                    ' connection and refills Rows and LastExecutionResult before the update;
                    ' UpdateRow is not changed by it, so the caller's edits are what gets sent.
                    GetDataByKey(pkKodeRutePickup)

                    ' Index 0 is the stored key used to find the row, and index 1 is the new key
                    ' value from UpdateRow. The values below are assigned by index, so the Add
                    ' order must stay as written.
                    Cn.Parameters.Add("@pkKodeRutePickup", Data.SqlDbType.VarChar)
                    Cn.Parameters(0).Value = pkKodeRutePickup
                    Cn.Parameters.Add("@ppkKodeRutePickup", Data.SqlDbType.VarChar)
                    Cn.Parameters(1).Value = UpdateRow.KodeRutePickup
                    Cn.Parameters.Add("@pKodeRute", Data.SqlDbType.VarChar)
                    Cn.Parameters(2).Value = UpdateRow.KodeRute
                    Cn.Parameters.Add("@pKodePickup", Data.SqlDbType.VarChar)
                    Cn.Parameters(3).Value = UpdateRow.KodePickup
                    Cn.Parameters.Add("@pNoUrutan", Data.SqlDbType.Int)
                    ' NoUrutan and the columns before it, plus CB and CO, are passed as they are.
                    ' Only PotonganHarga, MB, MO and OpenAPI have Nothing mapped to DBNull.Value.
                    Cn.Parameters(4).Value = UpdateRow.NoUrutan
                    Cn.Parameters.Add("@pPotonganHarga", Data.SqlDbType.Decimal)
                    Cn.Parameters(5).Value = IIf(UpdateRow.PotonganHarga Is Nothing, DBNull.Value, UpdateRow.PotonganHarga)
                    Cn.Parameters.Add("@pCB", Data.SqlDbType.VarChar)
                    Cn.Parameters(6).Value = UpdateRow.CB
                    Cn.Parameters.Add("@pCO", Data.SqlDbType.DateTime)
                    Cn.Parameters(7).Value = UpdateRow.CO
                    Cn.Parameters.Add("@pMB", Data.SqlDbType.VarChar)
                    Cn.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                    Cn.Parameters.Add("@pMO", Data.SqlDbType.DateTime)
                    Cn.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                    Cn.Parameters.Add("@pOpenAPI", Data.SqlDbType.VarChar)
                    Cn.Parameters(10).Value = IIf(UpdateRow.OpenAPI Is Nothing, DBNull.Value, UpdateRow.OpenAPI)

                    Dr = Cn.ExecuteReader(CommandBehaviour)
                Else
                    ' Clearing resets the shared command so the indexes 0 to 10 below refer to
                    ' this call's eleven parameters.
                    SqlTransObj.SqlCmd.Parameters.Clear()
                    SqlTransObj.SqlCmd.Parameters.Add("@pkKodeRutePickup", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeRutePickup
                    SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeRutePickup", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeRutePickup
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.KodeRute
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.KodePickup
                    SqlTransObj.SqlCmd.Parameters.Add("@pNoUrutan", Data.SqlDbType.Int)
                    SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.NoUrutan
                    SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", Data.SqlDbType.Decimal)
                    SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.PotonganHarga Is Nothing, DBNull.Value, UpdateRow.PotonganHarga)
                    SqlTransObj.SqlCmd.Parameters.Add("@pCB", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(6).Value = UpdateRow.CB
                    SqlTransObj.SqlCmd.Parameters.Add("@pCO", Data.SqlDbType.DateTime)
                    SqlTransObj.SqlCmd.Parameters(7).Value = UpdateRow.CO
                    SqlTransObj.SqlCmd.Parameters.Add("@pMB", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                    SqlTransObj.SqlCmd.Parameters.Add("@pMO", Data.SqlDbType.DateTime)
                    SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                    SqlTransObj.SqlCmd.Parameters.Add("@pOpenAPI", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.OpenAPI Is Nothing, DBNull.Value, UpdateRow.OpenAPI)

                    Dr = SqlTransObj.SqlCmd.ExecuteReader()
                End If
                
                ' The trailing SELECT reads the row under its new key, so Rows holds the updated
                ' row when the update matched.
                ExecResult.IsHasResult = AssignResult(Dr)
                Dr.Close()
                Dr = Nothing
                ' Runs only after a successful execution. For example, BeginUpdate("A") followed
                ' by setting UpdateRow.KodeRutePickup to "B" and calling Update gives WHERE key =
                ' 'A', SET key = 'B', a SELECT where key = 'B', and then the stored key becomes
                ' "B". On failure the stored key stays "A".
                pkKodeRutePickup = UpdateRow.KodeRutePickup

                ' SUCCESS is set even if no row had the stored key. Rows being empty and
                ' IsHasResult being false show that case.
                ExecResult.Result = RESULTTYPE.SUCCESS
            Catch ex As Exception
                If Dr IsNot Nothing Then Dr.Close()
                ExecResult.MessageException = ex.Message
                ExecResult.Result = RESULTTYPE.FAILED
            End Try
        
        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    ' update
    Public Function UpdateNoSelect() As ExecutionResult
        ' Same update as Update, with the same key handling, but without reading the row back, so
        ' Rows ends up empty.
        If pkKodeRutePickup = Nothing Then Return New ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = FAdministration_RuteLayanan_PickupU_NS
            Cn.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_RuteLayanan_PickupU_NS
        End If
        
            Try
                If (SqlTransObj Is Nothing) Then
                    ' As in Update, this refreshes Rows from the stored row on a separate
                    ' connection before the write. AssignResult below then empties Rows again.
                    GetDataByKey(pkKodeRutePickup)

                    Cn.Parameters.Add("@pkKodeRutePickup", Data.SqlDbType.VarChar)
                    Cn.Parameters(0).Value = pkKodeRutePickup
                    Cn.Parameters.Add("@ppkKodeRutePickup", Data.SqlDbType.VarChar)
                    Cn.Parameters(1).Value = UpdateRow.KodeRutePickup
                    Cn.Parameters.Add("@pKodeRute", Data.SqlDbType.VarChar)
                    Cn.Parameters(2).Value = UpdateRow.KodeRute
                    Cn.Parameters.Add("@pKodePickup", Data.SqlDbType.VarChar)
                    Cn.Parameters(3).Value = UpdateRow.KodePickup
                    Cn.Parameters.Add("@pNoUrutan", Data.SqlDbType.Int)
                    Cn.Parameters(4).Value = UpdateRow.NoUrutan
                    Cn.Parameters.Add("@pPotonganHarga", Data.SqlDbType.Decimal)
                    Cn.Parameters(5).Value = IIf(UpdateRow.PotonganHarga Is Nothing, DBNull.Value, UpdateRow.PotonganHarga)
                    Cn.Parameters.Add("@pCB", Data.SqlDbType.VarChar)
                    Cn.Parameters(6).Value = UpdateRow.CB
                    Cn.Parameters.Add("@pCO", Data.SqlDbType.DateTime)
                    Cn.Parameters(7).Value = UpdateRow.CO
                    Cn.Parameters.Add("@pMB", Data.SqlDbType.VarChar)
                    Cn.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                    Cn.Parameters.Add("@pMO", Data.SqlDbType.DateTime)
                    Cn.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                    Cn.Parameters.Add("@pOpenAPI", Data.SqlDbType.VarChar)
                    Cn.Parameters(10).Value = IIf(UpdateRow.OpenAPI Is Nothing, DBNull.Value, UpdateRow.OpenAPI)

                    Dr = Cn.ExecuteReader(CommandBehaviour)
                Else
                    SqlTransObj.SqlCmd.Parameters.Clear()
                    SqlTransObj.SqlCmd.Parameters.Add("@pkKodeRutePickup", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeRutePickup
                    SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeRutePickup", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeRutePickup
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.KodeRute
                    SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.KodePickup
                    SqlTransObj.SqlCmd.Parameters.Add("@pNoUrutan", Data.SqlDbType.Int)
                    SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.NoUrutan
                    SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", Data.SqlDbType.Decimal)
                    SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.PotonganHarga Is Nothing, DBNull.Value, UpdateRow.PotonganHarga)
                    SqlTransObj.SqlCmd.Parameters.Add("@pCB", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(6).Value = UpdateRow.CB
                    SqlTransObj.SqlCmd.Parameters.Add("@pCO", Data.SqlDbType.DateTime)
                    SqlTransObj.SqlCmd.Parameters(7).Value = UpdateRow.CO
                    SqlTransObj.SqlCmd.Parameters.Add("@pMB", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                    SqlTransObj.SqlCmd.Parameters.Add("@pMO", Data.SqlDbType.DateTime)
                    SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                    SqlTransObj.SqlCmd.Parameters.Add("@pOpenAPI", Data.SqlDbType.VarChar)
                    SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.OpenAPI Is Nothing, DBNull.Value, UpdateRow.OpenAPI)

                    Dr = SqlTransObj.SqlCmd.ExecuteReader()
                End If
                
                ' The batch returns no rows, so Rows is cleared and IsHasResult is false even when
                ' the update succeeds.
                ExecResult.IsHasResult = AssignResult(Dr)
                Dr.Close()
                Dr = Nothing
                ' Keeps later updates pointed at the row's current key, as in Update.
                pkKodeRutePickup = UpdateRow.KodeRutePickup

                ExecResult.Result = RESULTTYPE.SUCCESS
            Catch ex As Exception
                If Dr IsNot Nothing Then Dr.Close()
                ExecResult.MessageException = ex.Message
                ExecResult.Result = RESULTTYPE.FAILED
            End Try
        
        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    ' update by filter
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        ' Applies the raw SET list to every row matching the raw filter. Rows returns their values
        ' from before the update, because the SELECT runs first. No parameters are bound and the
        ' stored update key is not used.
        Dim ExecResult As New ExecutionResult
        Dim Cn As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then
            Cn = New SqlClient.SqlCommand
            Cn.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cn.CommandType = Data.CommandType.Text
            Cn.CommandTimeout = Common.CommandTimeout
            Cn.CommandText = String.Format(FAdministration_RuteLayanan_PickupUF, Filter, SetValues)
            Cn.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_RuteLayanan_PickupUF, Filter, SetValues)
        End If
        
        Try
            If (SqlTransObj Is Nothing) Then
                Dr = Cn.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            
            ' IsHasResult tells whether any row matched the filter; the UPDATE is in the same
            ' batch either way.
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing

            ' SUCCESS covers both a matching and a non-matching filter; IsHasResult tells them
            ' apart.
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cn.Connection.Dispose()
            Cn.Dispose()
        End If

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    ''' <summary>
    ''' Turns a ten-element array into a row and queues it in InsertRow for BulkInsert. Elements are
    ''' read by position in the column order used throughout this class.
    ''' </summary>
    Public Function AddToInsertRow(ByVal Items() As Object) As Administration_RuteLayanan_PickupRow
        Try
            ' Arrays of any other length are rejected. The exception is caught below, so the
            ' caller just gets Nothing and nothing is queued.
            If (Items.Length <> 10) Then Throw New Exception("Length not matched")

            Dim NewRow As New Administration_RuteLayanan_PickupRow
            NewRow.KodeRutePickup = Items(0)
            NewRow.KodeRute = Items(1)
            NewRow.KodePickup = Items(2)
            NewRow.NoUrutan = Items(3)

            ' vbNullChar marks a missing optional value for PotonganHarga, MO, MB and OpenAPI. Any
            ' other value is converted.
            If vbNullChar.Equals(Items(4)) Then
                NewRow.PotonganHarga = Nothing
            Else
                ' CDec accepts numbers or numeric strings; for example, a boxed 12.5 becomes
                ' 12.5D. A value CDec cannot convert throws, and the row is dropped.
                NewRow.PotonganHarga = CDec(Items(4))
            End If

            NewRow.CB = Items(5)
            ' CO has no vbNullChar check, so the value must always convert with CDate or the row
            ' is rejected.
            NewRow.CO = CDate(Items(6))
            ' MB and OpenAPI compare with = against vbNullChar, while PotonganHarga and MO use
            ' vbNullChar.Equals. Both treat the single null-character string as missing.
            NewRow.MB = IIf(Items(7) = vbNullChar, Nothing, Items(7))

            If vbNullChar.Equals(Items(8)) Then
                NewRow.MO = Nothing
            Else
                NewRow.MO = CDate(Items(8))
            End If

            NewRow.OpenAPI = IIf(Items(9) = vbNullChar, Nothing, Items(9))

            ' The row is queued only after every conversion has succeeded, so a failing array adds
            ' nothing to InsertRow.
            InsertRow.Add(NewRow)

            Return NewRow
        Catch ex As Exception
            ' Every failure, from a length mismatch to a conversion error, is reduced to Nothing.
            ' Callers must check for it because no message is kept.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Sends all rows queued in InsertRow in one SqlBulkCopy operation, either on a new connection
    ''' or inside the supplied transaction. IsHasResult and Rows are not changed.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim ExecResult As New ExecutionResult

        Try


            ' Columns are added without a type, so they default to String, and the values are
            ' converted to the destination types during the copy.
            Dim dt As New DataTable("Administration_RuteLayanan_Pickup")

            ' No ColumnMappings are set, so SqlBulkCopy maps columns by ordinal. These ten columns
            ' must stay in the same order as the destination table's columns.
            dt.Columns.Add("KodeRutePickup")
            dt.Columns.Add("KodeRute")
            dt.Columns.Add("KodePickup")
            dt.Columns.Add("NoUrutan")
            dt.Columns.Add("PotonganHarga")
            dt.Columns.Add("CB")
            dt.Columns.Add("CO")
            dt.Columns.Add("MB")
            dt.Columns.Add("MO")
            dt.Columns.Add("OpenAPI")

            For Each r In InsertRow
                ' Each row's RowArray supplies values by position into the ten columns above.
                dt.Rows.Add(r.RowArray)
            Next


            If (SqlTransObj Is Nothing) Then

                ' The Using blocks dispose the bulk copier and the connection even if
                ' WriteToServer throws.
                Using cn As New SqlClient.SqlConnection(ConnectionString)
                    cn.Open()

                    Using sqlbc As New SqlClient.SqlBulkCopy(cn)
                        sqlbc.DestinationTableName = "Administration_RuteLayanan_Pickup"
                        sqlbc.WriteToServer(dt)
                    End Using


                    ' Close the DataTable.
                    dt.Dispose()

                    ExecResult.Result = RESULTTYPE.SUCCESS

                End Using
            Else


                ' The copy runs on the transaction's connection and transaction, so it commits or
                ' rolls back with the rest of the SqlTrans work.
                Using sqlbc As New SqlClient.SqlBulkCopy(SqlTransObj.SqlCon, SqlClient.SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    sqlbc.DestinationTableName = "Administration_RuteLayanan_Pickup"
                    sqlbc.WriteToServer(dt)
                End Using

                ' Close the DataTable.
                dt.Dispose()

                ExecResult.Result = RESULTTYPE.SUCCESS


            End If
            ' The queue is cleared only after success. On failure this line is skipped and the
            ' same rows can be sent again.
            InsertRow.Clear()

        Catch ex As Exception
            ' Any failure of the copy, including conversion errors in the queued values, becomes a
            ' FAILED result instead of an exception.
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = ExecResult

        Return ExecResult
    End Function
    ' is key available
    Public Function IsKeyAvailable(ByVal pKodeRutePickup As String) As Boolean
        ' Returns True when a row with the key exists. It calls GetDataByKey, so it also replaces
        ' Rows and LastExecutionResult. Errors caught inside GetDataByKey are reported through its
        ' result, while a connection open failure is rethrown to the caller.
        Try
            If GetDataByKey(pKodeRutePickup).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Holds one queued parameter's name, SQL type and value until GetDataByQuery or GetDataByParam
    ''' binds it to a command.
    ''' </summary>
    Public Class SqlCmdParam
        Public Name As String = ""
        Public DbType As Data.SqlDbType
        Public Value As Object

        Public Sub New(ByVal Name As String, ByVal DbType As Data.SqlDbType, ByVal Value As Object)
            Me.Name = Name
            Me.DbType = DbType
            Me.Value = Value
        End Sub
    End Class
    ''' <summary>
    ''' Copies every row from the reader's current result set into Rows and returns True when at
    ''' least one was read. It relies on the column order 0 to 9 shared by every SELECT in this
    ''' class.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlClient.SqlDataReader) As Boolean
        ' Clearing first makes Rows reflect only this result set, never a mix with a previous
        ' call.
        Rows.Clear()
        While Dr.Read
            Dim NewRow As New Administration_RuteLayanan_PickupRow

            ' Columns 0 to 2 and 5 to 6 are assigned directly, and the others are checked with
            ' IsDBNull. The same null handling is repeated in BeginUpdate.
            NewRow.KodeRutePickup = Dr(0)
            NewRow.KodeRute = Dr(1)
            NewRow.KodePickup = Dr(2)
            If Dr.IsDBNull(3) Then NewRow.NoUrutan = Nothing Else NewRow.NoUrutan = Dr(3)
            ' The decimal column is converted with CDbl before being stored in PotonganHarga.
            If Dr.IsDBNull(4) Then NewRow.PotonganHarga = Nothing Else NewRow.PotonganHarga = CDbl(Dr(4))
            NewRow.CB = Dr(5)
            NewRow.CO = Dr(6)
            NewRow.MB = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            NewRow.MO = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            NewRow.OpenAPI = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            Rows.Add(NewRow)
        End While

        ' A result set with no rows gives False, which the read methods turn into EMPTY and the
        ' write methods report as IsHasResult false.
        If Rows.Count > 0 Then Return True Else Return False
    End Function
End Class
