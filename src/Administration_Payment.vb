#Region "Imports"
Imports System.Data.SqlClient
#End Region

''' <summary>
''' Data-access class for the Administration_Payment table. Query methods build or reuse a
''' SqlCommand, run SQL from the templates at the bottom, load returned rows into Rows through
''' AssignResult, and record the outcome in LastExecutionResult. The constructor fixes one of two
''' modes. With a connection string, each call opens and closes its own connection. With a SqlTrans,
''' calls reuse that object's shared command, and the caller owns the connection and transaction.
''' Edits follow BeginUpdate, then changes to UpdateRow, then Update or UpdateNoSelect.
''' </summary>
Public Class Administration_Payment

#Region " Attributes & Properties "

    ''' <summary>
    ''' Used only when no SqlTrans was supplied. Each own-connection call builds a new SqlConnection
    ''' from this string and opens it before running its SQL.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the own-connection path. With CloseConnection, closing the
    ''' reader also closes its connection. The transaction path leaves it out, so the shared
    ''' connection stays open between calls.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection

    ''' <summary>
    ''' Returns the first entry of Rows. List indexing throws when Rows is empty, so check RowCount
    ''' or an EMPTY result from the last fetch before reading it.
    ''' </summary>
    Public ReadOnly Property Row() As Administration_PaymentRow
        Get
            Return Rows(0)
        End Get
    End Property
	
    ''' <summary>
    ''' Count from the most recent call that refilled Rows. Besides the Get methods, this includes
    ''' Insert, the deletes, the updates and Truncate.
    ''' </summary>
    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh table on every read. It copies Rows in list order into nine string columns,
    ''' then passes the table and the pairs from PrepareNewColName to Common.ReplaceColumnName and
    ''' returns its result. For example, the pair for PaymentCode carries the display text "Payment
    ''' Code".
    ''' </summary>
    Public ReadOnly Property Administration_PaymentDataTable() As DataTable
        Get
            Dim myTable As DataTable = New DataTable("Administration_Payment")
            myTable.Columns.Add("PaymentCode", GetType(String))
            myTable.Columns.Add("PaymentDesc", GetType(String))
            myTable.Columns.Add("PaymentVendor", GetType(String))
            myTable.Columns.Add("PaymentBank", GetType(String))
            myTable.Columns.Add("PaymentHtml", GetType(String))
            myTable.Columns.Add("Active", GetType(String))
            myTable.Columns.Add("VACode", GetType(String))
            myTable.Columns.Add("VAStartNumber", GetType(String))
            myTable.Columns.Add("VAEndNumber", GetType(String))

            ' Values are added by position, so this argument order must match the column order
            ' added above.
            For Each Dr As Administration_PaymentRow In Rows
                myTable.Rows.Add(Dr.PaymentCode, Dr.PaymentDesc, Dr.PaymentVendor, Dr.PaymentBank, Dr.PaymentHtml, Dr.Active, Dr.VACode, Dr.VAStartNumber, Dr.VAEndNumber)
            Next
            ' Rebuilt on every read because SubColNameList is private state used only by this
            ' property and PrepareNewColName.
            PrepareNewColName()
            Return _
                Common.ReplaceColumnName _
                    (myTable, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Fills SubColNameList with one source/display pair per column, in table order. Display names
    ''' split the source name into words, so "VAStartNumber" maps to "V A Start Number".
    ''' </summary>
    Public Sub PrepareNewColName()
        ' Clearing first keeps repeated calls from stacking duplicate pairs in the shared list.
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("PaymentCode", "Payment Code"))
        SubColNameList.Add(New SubsColName("PaymentDesc", "Payment Desc"))
        SubColNameList.Add(New SubsColName("PaymentVendor", "Payment Vendor"))
        SubColNameList.Add(New SubsColName("PaymentBank", "Payment Bank"))
        SubColNameList.Add(New SubsColName("PaymentHtml", "Payment Html"))
        SubColNameList.Add(New SubsColName("Active", "Active"))
        SubColNameList.Add(New SubsColName("VACode", "V A Code"))
        SubColNameList.Add(New SubsColName("VAStartNumber", "V A Start Number"))
        SubColNameList.Add(New SubsColName("VAEndNumber", "V A End Number"))
         
    End Sub
#End Region

#Region " Constructor & Destructor "

    ''' <summary>
    ''' Connection-string mode: SqlTransObj stays Nothing, so every method takes its own-connection
    ''' branch.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode: query methods run on SqlTransObj.SqlCmd. Each call replaces its text and
    ''' clears its parameters, and these methods never close or dispose it.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

#End Region

#Region " GetData "

    ''' <summary>
    ''' Reads the whole table into Rows. The result is SUCCESS when rows came back, EMPTY when none
    ''' did, and FAILED with the exception message when execution or reading throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult

        Dim xRes As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        ' Command setup and Open come before the Try block. A failure here propagates to the
        ' caller instead of producing a FAILED result.
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_PaymentSA
            cmd.Connection.Open()
        Else
            ' The shared command keeps its connection and transaction; only its type, timeout and
            ' text are replaced here.
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PaymentSA 
        End If
        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Parameters left on the shared command by an earlier call are removed, because
                ' this query takes none.
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult clears Rows before reading, so rows from earlier calls never mix with
            ' these.
            xRes.IsHasResult = AssignResult(dr)
			
            ' Setting dr to Nothing keeps the Finally block from closing the reader a second time.
            dr.Close() : dr = Nothing
			
            ' Status comes from Rows.Count, which AssignResult also used for IsHasResult, so the
            ' two always agree.
            If Rows.Count = 0 Then
                xRes.Result = RESULTTYPE.EMPTY
            Else
                xRes.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            xRes.MessageException = ex.Message
            xRes.Result = RESULTTYPE.FAILED
        Finally
            ' Runs on both success and failure and closes a reader that an exception left open.
            If dr IsNot Nothing Then dr.Close()
            ' Only the connection this method opened is closed; the transaction's connection
            ' belongs to SqlTransObj.
            If SqlTransObj Is Nothing Then cmd.Connection.Close()
        End Try

        ' cmd exists only on the own-connection path, hence the same guard as at its creation.
        If SqlTransObj Is Nothing Then cmd.Dispose()

        ' Every call that reaches here stores its result, so callers may read LastExecutionResult
        ' instead of the return value.
        LastExecutionResult = xRes
        Return xRes
    End Function

    ''' <summary>
    ''' Fetches the rows whose PaymentCode equals the argument into Rows. The key is sent as a
    ''' VarChar parameter, and status follows the same SUCCESS/EMPTY/FAILED rules as GetData.
    ''' </summary>
    Public Function GetDataByKey(
           ByVal pPaymentCode As String
    ) As ExecutionResult

        Dim xRes As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_PaymentSK
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PaymentSK 
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' The key is bound as a parameter, so its value is never spliced into the SQL
                ' text.
                cmd.Parameters.Add("@pPaymentCode", SqlDbType.VarChar).Value = pPaymentCode
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentCode", SqlDbType.VarChar).Value = pPaymentCode
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            xRes.IsHasResult = AssignResult(dr)
			
            dr.Close() : dr = Nothing
			
            If Rows.Count = 0 Then
                xRes.Result = RESULTTYPE.EMPTY
            Else
                xRes.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' There is no Finally block here; the handler closes the reader and the connection is
            ' closed after the Try.
            If dr IsNot Nothing Then dr.Close()
            xRes.MessageException = ex.Message
            xRes.Result = RESULTTYPE.FAILED
        End Try

        ' In a single-line If, statements joined by a colon all belong to the Then part. Both
        ' Close and Dispose therefore run only on the own-connection path.
        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()

        LastExecutionResult = xRes
        Return xRes
    End Function

    ''' <summary>
    ''' Filter replaces {0} in the SAF template as raw SQL, so it must be a complete WHERE
    ''' condition. For example, "1=1" selects every row.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult

        Dim xRes As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            ' Only the template is scanned for format items, so braces inside Filter pass through
            ' as literal text.
            cmd.CommandText = String.Format(FAdministration_PaymentSAF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PaymentSAF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The filtered query has no parameters, so the shared command's collection is only
                ' emptied.
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            xRes.IsHasResult = AssignResult(dr)
			
            dr.Close() : dr = Nothing
			
            If Rows.Count = 0 Then
                xRes.Result = RESULTTYPE.EMPTY
            Else
                xRes.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            xRes.MessageException = ex.Message
            xRes.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()

        LastExecutionResult = xRes
        Return xRes
    End Function

    ''' <summary>
    ''' Works like GetDataFilter but caps the row count. Filter fills {0} and NumberOfRows fills {1}
    ''' after TOP, so ("1=1", 5) produces "SELECT TOP 5 ... WHERE 1=1;".
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal [Filter] As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim xRes As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = String.Format(FAdministration_PaymentSAFTOPN, [Filter], NumberOfRows)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PaymentSAFTOPN, [Filter], NumberOfRows)
        End If
        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            xRes.IsHasResult = AssignResult(dr)
            dr.Close()
            dr = Nothing
            ' Same status rule as the other fetches: no rows gives EMPTY, any rows gives SUCCESS.
            If Rows.Count = 0 Then
                xRes.Result = RESULTTYPE.EMPTY
            Else
                xRes.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            xRes.MessageException = ex.Message
            xRes.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
        LastExecutionResult = xRes
        Return xRes
    End Function

#End Region

#Region " Insert "

    ''' <summary>
    ''' Inserts one row and reads it back. Arguments that are Nothing are sent as DBNull and the
    ''' rest as VarChar. The template's trailing SELECT on the same key refills Rows with the stored
    ''' row, so IsHasResult reports whether that readback found it.
    ''' </summary>
    Public Function Insert(
                ByVal pPaymentCode As Object,
                ByVal pPaymentDesc As Object,
                ByVal pPaymentVendor As Object,
                ByVal pPaymentBank As Object,
                ByVal pPaymentHtml As Object,
                ByVal pActive As Object,
                ByVal pVACode As Object,
                ByVal pVAStartNumber As Object,
                ByVal pVAEndNumber As Object
    ) As ExecutionResult

        Dim xRes As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_PaymentI
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PaymentI
        End If
        Try
            If SqlTransObj Is Nothing Then
				
                ' IIf evaluates both branches and returns Object, which Value accepts. Nothing
                ' becomes DBNull.Value, so the column receives SQL NULL.
                cmd.Parameters.Add("@pPaymentCode", SqlDbType.VarChar).Value = IIf(pPaymentCode Is Nothing, DBNull.Value, pPaymentCode)
                cmd.Parameters.Add("@pPaymentDesc", SqlDbType.VarChar).Value = IIf(pPaymentDesc Is Nothing, DBNull.Value, pPaymentDesc)
                cmd.Parameters.Add("@pPaymentVendor", SqlDbType.VarChar).Value = IIf(pPaymentVendor Is Nothing, DBNull.Value, pPaymentVendor)
                cmd.Parameters.Add("@pPaymentBank", SqlDbType.VarChar).Value = IIf(pPaymentBank Is Nothing, DBNull.Value, pPaymentBank)
                cmd.Parameters.Add("@pPaymentHtml", SqlDbType.VarChar).Value = IIf(pPaymentHtml Is Nothing, DBNull.Value, pPaymentHtml)
                cmd.Parameters.Add("@pActive", SqlDbType.VarChar).Value = IIf(pActive Is Nothing, DBNull.Value, pActive)
                cmd.Parameters.Add("@pVACode", SqlDbType.VarChar).Value = IIf(pVACode Is Nothing, DBNull.Value, pVACode)
                cmd.Parameters.Add("@pVAStartNumber", SqlDbType.VarChar).Value = IIf(pVAStartNumber Is Nothing, DBNull.Value, pVAStartNumber)
                cmd.Parameters.Add("@pVAEndNumber", SqlDbType.VarChar).Value = IIf(pVAEndNumber Is Nothing, DBNull.Value, pVAEndNumber)

                ' The reader's first result set is the SELECT that follows the INSERT, and that is
                ' what AssignResult reads.
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clearing is required on the shared command; otherwise these nine names would be
                ' added alongside parameters from an earlier call.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentCode", SqlDbType.VarChar).Value = IIf(pPaymentCode Is Nothing, DBNull.Value, pPaymentCode)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentDesc", SqlDbType.VarChar).Value = IIf(pPaymentDesc Is Nothing, DBNull.Value, pPaymentDesc)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentVendor", SqlDbType.VarChar).Value = IIf(pPaymentVendor Is Nothing, DBNull.Value, pPaymentVendor)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentBank", SqlDbType.VarChar).Value = IIf(pPaymentBank Is Nothing, DBNull.Value, pPaymentBank)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentHtml", SqlDbType.VarChar).Value = IIf(pPaymentHtml Is Nothing, DBNull.Value, pPaymentHtml)
                SqlTransObj.SqlCmd.Parameters.Add("@pActive", SqlDbType.VarChar).Value = IIf(pActive Is Nothing, DBNull.Value, pActive)
                SqlTransObj.SqlCmd.Parameters.Add("@pVACode", SqlDbType.VarChar).Value = IIf(pVACode Is Nothing, DBNull.Value, pVACode)
                SqlTransObj.SqlCmd.Parameters.Add("@pVAStartNumber", SqlDbType.VarChar).Value = IIf(pVAStartNumber Is Nothing, DBNull.Value, pVAStartNumber)
                SqlTransObj.SqlCmd.Parameters.Add("@pVAEndNumber", SqlDbType.VarChar).Value = IIf(pVAEndNumber Is Nothing, DBNull.Value, pVAEndNumber)

                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            xRes.IsHasResult = AssignResult(dr)
			
            dr.Close() : dr = Nothing
			 
            ' There is no EMPTY branch. An insert that did not throw reports SUCCESS even if the
            ' readback returned nothing.
            xRes.Result = RESULTTYPE.SUCCESS            
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            xRes.MessageException = ex.Message
            xRes.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()

        LastExecutionResult = xRes
        Return xRes
    End Function

    ''' <summary>
    ''' Takes the same parameters and NULL handling as Insert, but the template has no readback.
    ''' AssignResult sees no rows, so Rows ends empty and IsHasResult is False even on success.
    ''' </summary>
    Public Function InsertNoSelect(
                ByVal pPaymentCode As Object,
                ByVal pPaymentDesc As Object,
                ByVal pPaymentVendor As Object,
                ByVal pPaymentBank As Object,
                ByVal pPaymentHtml As Object,
                ByVal pActive As Object,
                ByVal pVACode As Object,
                ByVal pVAStartNumber As Object,
                ByVal pVAEndNumber As Object
    ) As ExecutionResult

        Dim xRes As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_PaymentI_NS
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PaymentI_NS
        End If
        Try
            If SqlTransObj Is Nothing Then
				
                cmd.Parameters.Add("@pPaymentCode", SqlDbType.VarChar).Value = IIf(pPaymentCode Is Nothing, DBNull.Value, pPaymentCode)
                cmd.Parameters.Add("@pPaymentDesc", SqlDbType.VarChar).Value = IIf(pPaymentDesc Is Nothing, DBNull.Value, pPaymentDesc)
                cmd.Parameters.Add("@pPaymentVendor", SqlDbType.VarChar).Value = IIf(pPaymentVendor Is Nothing, DBNull.Value, pPaymentVendor)
                cmd.Parameters.Add("@pPaymentBank", SqlDbType.VarChar).Value = IIf(pPaymentBank Is Nothing, DBNull.Value, pPaymentBank)
                cmd.Parameters.Add("@pPaymentHtml", SqlDbType.VarChar).Value = IIf(pPaymentHtml Is Nothing, DBNull.Value, pPaymentHtml)
                cmd.Parameters.Add("@pActive", SqlDbType.VarChar).Value = IIf(pActive Is Nothing, DBNull.Value, pActive)
                cmd.Parameters.Add("@pVACode", SqlDbType.VarChar).Value = IIf(pVACode Is Nothing, DBNull.Value, pVACode)
                cmd.Parameters.Add("@pVAStartNumber", SqlDbType.VarChar).Value = IIf(pVAStartNumber Is Nothing, DBNull.Value, pVAStartNumber)
                cmd.Parameters.Add("@pVAEndNumber", SqlDbType.VarChar).Value = IIf(pVAEndNumber Is Nothing, DBNull.Value, pVAEndNumber)

                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentCode", SqlDbType.VarChar).Value = IIf(pPaymentCode Is Nothing, DBNull.Value, pPaymentCode)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentDesc", SqlDbType.VarChar).Value = IIf(pPaymentDesc Is Nothing, DBNull.Value, pPaymentDesc)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentVendor", SqlDbType.VarChar).Value = IIf(pPaymentVendor Is Nothing, DBNull.Value, pPaymentVendor)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentBank", SqlDbType.VarChar).Value = IIf(pPaymentBank Is Nothing, DBNull.Value, pPaymentBank)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentHtml", SqlDbType.VarChar).Value = IIf(pPaymentHtml Is Nothing, DBNull.Value, pPaymentHtml)
                SqlTransObj.SqlCmd.Parameters.Add("@pActive", SqlDbType.VarChar).Value = IIf(pActive Is Nothing, DBNull.Value, pActive)
                SqlTransObj.SqlCmd.Parameters.Add("@pVACode", SqlDbType.VarChar).Value = IIf(pVACode Is Nothing, DBNull.Value, pVACode)
                SqlTransObj.SqlCmd.Parameters.Add("@pVAStartNumber", SqlDbType.VarChar).Value = IIf(pVAStartNumber Is Nothing, DBNull.Value, pVAStartNumber)
                SqlTransObj.SqlCmd.Parameters.Add("@pVAEndNumber", SqlDbType.VarChar).Value = IIf(pVAEndNumber Is Nothing, DBNull.Value, pVAEndNumber)
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Still called so that Rows is cleared, just as after every other statement run
            ' through this class.
            xRes.IsHasResult = AssignResult(dr)
			
            dr.Close() : dr = Nothing
			
            xRes.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            xRes.MessageException = ex.Message
            xRes.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()

        LastExecutionResult = xRes
        Return xRes
    End Function

#End Region

#Region " Delete "

    ''' <summary>
    ''' Deletes by key with the D template, which selects the matching rows before deleting them.
    ''' Afterwards Rows holds the deleted rows as they were, and IsHasResult tells whether any
    ''' matched.
    ''' </summary>
    Public Function DeleteByKey(
                    ByVal pPaymentCode As String
    ) As ExecutionResult

        Dim xRes As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_PaymentD
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PaymentD
        End If
        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pPaymentCode", SqlDbType.VarChar).Value = pPaymentCode
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentCode", SqlDbType.VarChar).Value = pPaymentCode
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult reads only the first result set, the SELECT. The DELETE in the same
            ' batch completes as the reader is closed.
            xRes.IsHasResult = AssignResult(dr)
			
            dr.Close() : dr = Nothing
			
            ' Reports SUCCESS even when nothing matched; IsHasResult distinguishes the two cases.
            xRes.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            xRes.MessageException = ex.Message
            xRes.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()

        LastExecutionResult = xRes
        Return xRes
    End Function

    ''' <summary>
    ''' Filter fills both {0} slots in the DF template. The same condition chooses the rows returned
    ''' in Rows and the rows deleted.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult

        Dim xRes As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = String.Format(FAdministration_PaymentDF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PaymentDF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            xRes.IsHasResult = AssignResult(dr)
			
            dr.Close() : dr = Nothing
			
            xRes.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            xRes.MessageException = ex.Message
            xRes.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()

        LastExecutionResult = xRes
        Return xRes
    End Function

#End Region

#Region " Truncate "

    ''' <summary>
    ''' Runs TRUNCATE TABLE. No rows come back, so Rows is emptied and IsHasResult is False.
    ''' </summary>
    Public Function Truncate() As ExecutionResult

        Dim xRes As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_PaymentT
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PaymentT
        End If
        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            xRes.IsHasResult = AssignResult(dr)
			
            dr.Close() : dr = Nothing
			
            xRes.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            xRes.MessageException = ex.Message
            xRes.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()

        LastExecutionResult = xRes
        Return xRes
    End Function
#End Region

#Region " Update "

    ''' <summary>
    ''' The row edited between BeginUpdate and Update. Its field values, including PaymentCode, are
    ''' exactly what Update and UpdateNoSelect write.
    ''' </summary>
    Public UpdateRow As Administration_PaymentRow = New Administration_PaymentRow
    ''' <summary>
    ''' Key of the row to update. BeginUpdate sets it, and it moves to the new code after each
    ''' successful Update. While it is Nothing, Update and UpdateNoSelect do nothing.
    ''' </summary>
    Private pkPaymentCode As String = Nothing

    ''' <summary>
    ''' Starts an edit: records the key, then loads the matching row into a fresh UpdateRow. Returns
    ''' SUCCESS when a row was read and EMPTY when none matched.
    ''' </summary>
    Public Function BeginUpdate(
                    ByVal pPaymentCode As String
    ) As ExecutionResult
        ' Stored before any query runs, so it is kept even when the lookup fails or finds nothing.
        pkPaymentCode = pPaymentCode

        Dim xRes As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_PaymentSK
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PaymentSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                cmd.Parameters.Add("@pPaymentCode", SqlDbType.VarChar).Value = pPaymentCode
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentCode", SqlDbType.VarChar).Value = pPaymentCode
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is emptied here and not refilled; the fetched values go only to UpdateRow.
            Rows.Clear()
            ' A new UpdateRow discards edits left from any earlier BeginUpdate.
            UpdateRow = New Administration_PaymentRow
            Dim xFound As Boolean = False
            ' If several rows matched, each overwrites the same fields, so the last row read
            ' remains.
            Do While dr.Read()
                xFound = True
                ' Columns are read by ordinal in the SELECT order of the SK template. Column 0 is
                ' copied directly; columns 1 to 8 map DBNull to Nothing.
                UpdateRow.PaymentCode = dr(0)
                UpdateRow.PaymentDesc = IIf(dr.IsDBNull(1), Nothing, dr(1))
                UpdateRow.PaymentVendor = IIf(dr.IsDBNull(2), Nothing, dr(2))
                UpdateRow.PaymentBank = IIf(dr.IsDBNull(3), Nothing, dr(3))
                UpdateRow.PaymentHtml = IIf(dr.IsDBNull(4), Nothing, dr(4))
                UpdateRow.Active = IIf(dr.IsDBNull(5), Nothing, dr(5))
                UpdateRow.VACode = IIf(dr.IsDBNull(6), Nothing, dr(6))
                UpdateRow.VAStartNumber = IIf(dr.IsDBNull(7), Nothing, dr(7))
                UpdateRow.VAEndNumber = IIf(dr.IsDBNull(8), Nothing, dr(8))
            Loop
			
            dr.Close() : dr = Nothing
			
            ' IsHasResult mirrors whether any row was read, not Rows, which stays empty here.
            xRes.IsHasResult = xFound
            If xFound Then
                xRes.Result = RESULTTYPE.SUCCESS
            Else
                xRes.Result = RESULTTYPE.EMPTY
            End If
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            xRes.MessageException = ex.Message
            xRes.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()

        LastExecutionResult = xRes
        Return xRes
    End Function

    Public Function Update() As ExecutionResult

        ' VB compares a String to Nothing as if it were "", so an empty key also returns early.
        ' That early result is a fresh ExecutionResult and is not stored in LastExecutionResult.
        If pkPaymentCode = Nothing Then Return New ExecutionResult

        Dim xRes As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_PaymentU
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PaymentU
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' On the own-connection path this first re-reads the stored row on a separate
                ' connection. That refills Rows and LastExecutionResult; AssignResult below then
                ' replaces Rows, and the return statement replaces LastExecutionResult.
                GetDataByKey(pkPaymentCode)
                ' @pkPaymentCode carries the old key used to find the row; @ppkPaymentCode carries
                ' the value written into PaymentCode.
                cmd.Parameters.Add("@pkPaymentCode", SqlDbType.VarChar).Value = pkPaymentCode
                cmd.Parameters.Add("@ppkPaymentCode", SqlDbType.VarChar).Value = Me.UpdateRow.PaymentCode
                cmd.Parameters.Add("@pPaymentDesc", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentDesc Is Nothing, DBNull.Value, Me.UpdateRow.PaymentDesc)
                cmd.Parameters.Add("@pPaymentVendor", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentVendor Is Nothing, DBNull.Value, Me.UpdateRow.PaymentVendor)
                cmd.Parameters.Add("@pPaymentBank", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentBank Is Nothing, DBNull.Value, Me.UpdateRow.PaymentBank)
                cmd.Parameters.Add("@pPaymentHtml", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentHtml Is Nothing, DBNull.Value, Me.UpdateRow.PaymentHtml)
                cmd.Parameters.Add("@pActive", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.Active Is Nothing, DBNull.Value, Me.UpdateRow.Active)
                cmd.Parameters.Add("@pVACode", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.VACode Is Nothing, DBNull.Value, Me.UpdateRow.VACode)
                cmd.Parameters.Add("@pVAStartNumber", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.VAStartNumber Is Nothing, DBNull.Value, Me.UpdateRow.VAStartNumber)
                cmd.Parameters.Add("@pVAEndNumber", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.VAEndNumber Is Nothing, DBNull.Value, Me.UpdateRow.VAEndNumber)
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                ' The transaction path skips the re-read and binds the same ten parameters as the
                ' other branch.
                SqlTransObj.SqlCmd.Parameters.Add("@pkPaymentCode", SqlDbType.VarChar).Value = pkPaymentCode
                SqlTransObj.SqlCmd.Parameters.Add("@ppkPaymentCode", SqlDbType.VarChar).Value = Me.UpdateRow.PaymentCode
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentDesc", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentDesc Is Nothing, DBNull.Value, Me.UpdateRow.PaymentDesc)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentVendor", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentVendor Is Nothing, DBNull.Value, Me.UpdateRow.PaymentVendor)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentBank", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentBank Is Nothing, DBNull.Value, Me.UpdateRow.PaymentBank)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentHtml", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentHtml Is Nothing, DBNull.Value, Me.UpdateRow.PaymentHtml)
                SqlTransObj.SqlCmd.Parameters.Add("@pActive", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.Active Is Nothing, DBNull.Value, Me.UpdateRow.Active)
                SqlTransObj.SqlCmd.Parameters.Add("@pVACode", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.VACode Is Nothing, DBNull.Value, Me.UpdateRow.VACode)
                SqlTransObj.SqlCmd.Parameters.Add("@pVAStartNumber", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.VAStartNumber Is Nothing, DBNull.Value, Me.UpdateRow.VAStartNumber)
                SqlTransObj.SqlCmd.Parameters.Add("@pVAEndNumber", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.VAEndNumber Is Nothing, DBNull.Value, Me.UpdateRow.VAEndNumber)
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' The readback SELECT filters on the new key, so Rows holds the row as stored after
            ' the change.
            xRes.IsHasResult = AssignResult(dr)
			
            dr.Close() : dr = Nothing
            ' Following a key change keeps a later Update aimed at the same row.
            pkPaymentCode = UpdateRow.PaymentCode
			
            xRes.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            xRes.MessageException = ex.Message
            xRes.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()

        LastExecutionResult = xRes
        Return xRes
    End Function

    ''' <summary>
    ''' Performs the same write as Update without the trailing SELECT. Rows ends empty and
    ''' IsHasResult is False, but pkPaymentCode still moves to UpdateRow.PaymentCode.
    ''' </summary>
    Public Function UpdateNoSelect() As ExecutionResult

        ' Same early return as Update: a key of Nothing or "" yields a fresh, unrecorded result.
        If pkPaymentCode = Nothing Then Return New ExecutionResult

        Dim xRes As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FAdministration_PaymentU_NS
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_PaymentU_NS
        End If
        Try
            If SqlTransObj Is Nothing Then
                GetDataByKey(pkPaymentCode)
                cmd.Parameters.Add("@pkPaymentCode", SqlDbType.VarChar).Value = pkPaymentCode
                cmd.Parameters.Add("@ppkPaymentCode", SqlDbType.VarChar).Value = Me.UpdateRow.PaymentCode
                cmd.Parameters.Add("@pPaymentDesc", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentDesc Is Nothing, DBNull.Value, Me.UpdateRow.PaymentDesc)
                cmd.Parameters.Add("@pPaymentVendor", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentVendor Is Nothing, DBNull.Value, Me.UpdateRow.PaymentVendor)
                cmd.Parameters.Add("@pPaymentBank", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentBank Is Nothing, DBNull.Value, Me.UpdateRow.PaymentBank)
                cmd.Parameters.Add("@pPaymentHtml", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentHtml Is Nothing, DBNull.Value, Me.UpdateRow.PaymentHtml)
                cmd.Parameters.Add("@pActive", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.Active Is Nothing, DBNull.Value, Me.UpdateRow.Active)
                cmd.Parameters.Add("@pVACode", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.VACode Is Nothing, DBNull.Value, Me.UpdateRow.VACode)
                cmd.Parameters.Add("@pVAStartNumber", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.VAStartNumber Is Nothing, DBNull.Value, Me.UpdateRow.VAStartNumber)
                cmd.Parameters.Add("@pVAEndNumber", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.VAEndNumber Is Nothing, DBNull.Value, Me.UpdateRow.VAEndNumber)
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkPaymentCode", SqlDbType.VarChar).Value = pkPaymentCode
                SqlTransObj.SqlCmd.Parameters.Add("@ppkPaymentCode", SqlDbType.VarChar).Value = Me.UpdateRow.PaymentCode
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentDesc", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentDesc Is Nothing, DBNull.Value, Me.UpdateRow.PaymentDesc)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentVendor", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentVendor Is Nothing, DBNull.Value, Me.UpdateRow.PaymentVendor)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentBank", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentBank Is Nothing, DBNull.Value, Me.UpdateRow.PaymentBank)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaymentHtml", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.PaymentHtml Is Nothing, DBNull.Value, Me.UpdateRow.PaymentHtml)
                SqlTransObj.SqlCmd.Parameters.Add("@pActive", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.Active Is Nothing, DBNull.Value, Me.UpdateRow.Active)
                SqlTransObj.SqlCmd.Parameters.Add("@pVACode", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.VACode Is Nothing, DBNull.Value, Me.UpdateRow.VACode)
                SqlTransObj.SqlCmd.Parameters.Add("@pVAStartNumber", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.VAStartNumber Is Nothing, DBNull.Value, Me.UpdateRow.VAStartNumber)
                SqlTransObj.SqlCmd.Parameters.Add("@pVAEndNumber", SqlDbType.VarChar).Value = IIf(Me.UpdateRow.VAEndNumber Is Nothing, DBNull.Value, Me.UpdateRow.VAEndNumber)
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            xRes.IsHasResult = AssignResult(dr)
			
            dr.Close() : dr = Nothing
            pkPaymentCode = UpdateRow.PaymentCode
			
            xRes.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            xRes.MessageException = ex.Message
            xRes.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()

        LastExecutionResult = xRes
        Return xRes
    End Function

    ''' <summary>
    ''' Both arguments are raw SQL. Filter fills {0} in the WHERE of both the SELECT and the UPDATE,
    ''' and SetValues fills {1} after SET. The SELECT runs first, so Rows holds the matching rows
    ''' with their values before the update.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult

        Dim xRes As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = System.Data.CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            ' For example, Filter "[PaymentCode] = 'A'" with SetValues "[PaymentDesc] = 'x'"
            ' selects row A, then runs "UPDATE [Administration_Payment] SET [PaymentDesc] = 'x'
            ' WHERE [PaymentCode] = 'A';".
            cmd.CommandText = String.Format(FAdministration_PaymentUF, Filter, SetValues)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = System.Data.CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_PaymentUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            xRes.IsHasResult = AssignResult(dr)
			
            dr.Close() : dr = Nothing
			
            xRes.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            xRes.MessageException = ex.Message
            xRes.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()

        LastExecutionResult = xRes
        Return xRes
    End Function
#End Region

#Region " BulkInsert "
    ''' <summary>
    ''' Queue of rows for BulkInsert. Callers add to it, and a successful BulkInsert empties it.
    ''' </summary>
    Public InsertRow As List(Of Administration_PaymentRow) = New List(Of Administration_PaymentRow)

    ''' <summary>
    ''' Copies InsertRow into an in-memory table and writes it with SqlBulkCopy. On any exception
    ''' the result is FAILED and InsertRow keeps its rows. Rows and IsHasResult are not set here.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult

        Dim xRes As New ExecutionResult
        Try
            Dim xTable As DataTable = New DataTable("Administration_Payment")
            ' Columns added without a type default to String. The nine names follow the table's
            ' column order.
            xTable.Columns.Add("PaymentCode")
            xTable.Columns.Add("PaymentDesc")
            xTable.Columns.Add("PaymentVendor")
            xTable.Columns.Add("PaymentBank")
            xTable.Columns.Add("PaymentHtml")
            xTable.Columns.Add("Active")
            xTable.Columns.Add("VACode")
            xTable.Columns.Add("VAStartNumber")
            xTable.Columns.Add("VAEndNumber")
			
            For Each Dr As Administration_PaymentRow In InsertRow
                ' RowArray supplies one value per column. Without ColumnMappings, SqlBulkCopy
                ' matches columns by ordinal, so its order must match both this table and the
                ' destination.
                xTable.Rows.Add(Dr.RowArray)
            Next

            If SqlTransObj Is Nothing Then
                ' The connection is scoped by Using, so it closes when the block ends, whether or
                ' not the copy threw.
                Using xSqlConn As New SqlConnection(ConnectionString)
                    xSqlConn.Open()
                    Using sqlBulk As SqlBulkCopy = _
                          New SqlBulkCopy(xSqlConn)
                        sqlBulk.DestinationTableName = _
                                "Administration_Payment"
                        sqlBulk.WriteToServer(xTable)
                    End Using
                    xTable.Dispose()
                    xRes.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Uses the shared connection and transaction, so the copied rows commit or roll
                ' back with the caller's transaction.
                Using sqlBulk As SqlBulkCopy = _
                      New SqlBulkCopy(SqlTransObj.SqlCon, _
                      SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    sqlBulk.DestinationTableName = _
                            "Administration_Payment"
                    sqlBulk.WriteToServer(xTable)
                End Using
                xTable.Dispose()
                xRes.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only when WriteToServer did not throw on either path.
            InsertRow.Clear()

        Catch ex As Exception
            xRes.MessageException = ex.Message
            xRes.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = xRes

        Return xRes
    End Function

#End Region


#Region " IsKeyAvailable "

    ''' <summary>
    ''' Returns True when GetDataByKey sets IsHasResult, meaning a row with this code already
    ''' exists, and False otherwise. As side effects it replaces Rows and LastExecutionResult.
    ''' Exceptions raised before GetDataByKey's Try, such as a failed Open, are rethrown to the
    ''' caller.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pPaymentCode As String) As Boolean
        Try
            If GetDataByKey(pPaymentCode).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region " AssignResult "

    ''' <summary>
    ''' Shared result list. AssignResult and BeginUpdate clear it before use, so it only ever holds
    ''' the rows from the most recent call.
    ''' </summary>
    Public Rows As List(Of Administration_PaymentRow) = New List(Of Administration_PaymentRow)
    ''' <summary>
    ''' Reads every row of the reader's current result set into new row objects, mapping DBNull in
    ''' columns 1 to 8 to Nothing, and returns whether any row was read. The ordinals 0 to 8 depend
    ''' on the column order shared by every SELECT template below.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read()
            Dim xRow As New Administration_PaymentRow
            xRow.PaymentCode = Dr(0)
            xRow.PaymentDesc = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            xRow.PaymentVendor = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            xRow.PaymentBank = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            xRow.PaymentHtml = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
            xRow.Active = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            xRow.VACode = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            xRow.VAStartNumber = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            xRow.VAEndNumber = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            Rows.Add(xRow)
        End While
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

    ''' <summary>
    ''' Display-name pairs for Administration_PaymentDataTable, filled by PrepareNewColName.
    ''' </summary>
    Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
    ''' <summary>
    ''' Set only by the SqlTrans constructor. While it is Nothing, every method takes its
    ''' own-connection path.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Overwritten at the end of each method that runs SQL. The early returns in Update and
    ''' UpdateNoSelect leave it unchanged.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Full-table select. Its column order defines the ordinals that AssignResult and BeginUpdate
    ''' read.
    ''' </summary>
    Dim FAdministration_PaymentSA As String = "SELECT [PaymentCode], [PaymentDesc], [PaymentVendor], [PaymentBank], [PaymentHtml], [Active], [VACode], [VAStartNumber], [VAEndNumber] FROM [Administration_Payment];"
    Dim FAdministration_PaymentSAF As String = "SELECT [PaymentCode], [PaymentDesc], [PaymentVendor], [PaymentBank], [PaymentHtml], [Active], [VACode], [VAStartNumber], [VAEndNumber] FROM [Administration_Payment] WHERE {0};"
    ''' <summary>
    ''' {1} is the row count after TOP and {0} is the WHERE condition, matching the argument order
    ''' in GetDataFilterTopN.
    ''' </summary>
    Dim FAdministration_PaymentSAFTOPN As String = "SELECT TOP {1} [PaymentCode], [PaymentDesc], [PaymentVendor], [PaymentBank], [PaymentHtml], [Active], [VACode], [VAStartNumber], [VAEndNumber] FROM [Administration_Payment] WHERE {0};"
    Dim FAdministration_PaymentSK As String = "SELECT [PaymentCode], [PaymentDesc], [PaymentVendor], [PaymentBank], [PaymentHtml], [Active], [VACode], [VAStartNumber], [VAEndNumber] FROM [Administration_Payment] WHERE [PaymentCode] = @pPaymentCode;"
    Dim FAdministration_PaymentI As String = "INSERT INTO [Administration_Payment] ([PaymentCode], [PaymentDesc], [PaymentVendor], [PaymentBank], [PaymentHtml], [Active], [VACode], [VAStartNumber], [VAEndNumber]) VALUES (@pPaymentCode, @pPaymentDesc, @pPaymentVendor, @pPaymentBank, @pPaymentHtml, @pActive, @pVACode, @pVAStartNumber, @pVAEndNumber); SELECT [PaymentCode], [PaymentDesc], [PaymentVendor], [PaymentBank], [PaymentHtml], [Active], [VACode], [VAStartNumber], [VAEndNumber] FROM [Administration_Payment] WHERE [PaymentCode] = @pPaymentCode;"
    Dim FAdministration_PaymentI_NS As String = "INSERT INTO [Administration_Payment] ([PaymentCode], [PaymentDesc], [PaymentVendor], [PaymentBank], [PaymentHtml], [Active], [VACode], [VAStartNumber], [VAEndNumber]) VALUES (@pPaymentCode, @pPaymentDesc, @pPaymentVendor, @pPaymentBank, @pPaymentHtml, @pActive, @pVACode, @pVAStartNumber, @pVAEndNumber);"
    ''' <summary>
    ''' The SELECT comes before the DELETE so the deleted rows can still be returned through Rows.
    ''' </summary>
    Dim FAdministration_PaymentD As String = "SELECT [PaymentCode], [PaymentDesc], [PaymentVendor], [PaymentBank], [PaymentHtml], [Active], [VACode], [VAStartNumber], [VAEndNumber] FROM [Administration_Payment] WHERE [PaymentCode] = @pPaymentCode; DELETE FROM [Administration_Payment] WHERE [PaymentCode] = @pPaymentCode;"
    Dim FAdministration_PaymentDF As String = "SELECT [PaymentCode], [PaymentDesc], [PaymentVendor], [PaymentBank], [PaymentHtml], [Active], [VACode], [VAStartNumber], [VAEndNumber] FROM [Administration_Payment] WHERE {0}; DELETE FROM [Administration_Payment] WHERE {0};"
    Dim FAdministration_PaymentT As String = "TRUNCATE TABLE [Administration_Payment];"
    Dim FAdministration_PaymentU As String = "UPDATE [Administration_Payment] SET [PaymentCode] = @ppkPaymentCode, [PaymentDesc] = @pPaymentDesc, [PaymentVendor] = @pPaymentVendor, [PaymentBank] = @pPaymentBank, [PaymentHtml] = @pPaymentHtml, [Active] = @pActive, [VACode] = @pVACode, [VAStartNumber] = @pVAStartNumber, [VAEndNumber] = @pVAEndNumber WHERE [PaymentCode] = @pkPaymentCode; SELECT [PaymentCode], [PaymentDesc], [PaymentVendor], [PaymentBank], [PaymentHtml], [Active], [VACode], [VAStartNumber], [VAEndNumber] FROM [Administration_Payment] WHERE [PaymentCode] = @ppkPaymentCode;"
    Dim FAdministration_PaymentU_NS As String = "UPDATE [Administration_Payment] SET [PaymentCode] = @ppkPaymentCode, [PaymentDesc] = @pPaymentDesc, [PaymentVendor] = @pPaymentVendor, [PaymentBank] = @pPaymentBank, [PaymentHtml] = @pPaymentHtml, [Active] = @pActive, [VACode] = @pVACode, [VAStartNumber] = @pVAStartNumber, [VAEndNumber] = @pVAEndNumber WHERE [PaymentCode] = @pkPaymentCode;"
    ''' <summary>
    ''' {0} appears twice, so the SELECT and the UPDATE use the same condition; {1} is the SET list.
    ''' </summary>
    Dim FAdministration_PaymentUF As String = "SELECT [PaymentCode], [PaymentDesc], [PaymentVendor], [PaymentBank], [PaymentHtml], [Active], [VACode], [VAStartNumber], [VAEndNumber] FROM [Administration_Payment] WHERE {0}; UPDATE [Administration_Payment] SET {1} WHERE {0};"
End Class
