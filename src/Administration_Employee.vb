Imports System.Data
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports System.Data.SqlClient

''' <summary>
''' Reads and writes employee records in one SQL Server table, returning an ExecutionResult from
''' each database call and, on all but one early-exit path, also storing it in LastExecutionResult.
''' The constructor fixes one of two modes: with a connection string, each call opens, uses and
''' closes its own connection; with a SqlTrans, every call reuses that object's shared command,
''' connection and transaction and leaves them open. Result sets are mapped by column position into
''' row objects, by AssignResult into Rows or by BeginUpdate into UpdateRow. Keyed updates need
''' BeginUpdate first, which records the key and loads UpdateRow for editing, and then Update, which
''' writes UpdateRow back. BulkInsert sends the rows queued in InsertRow.
''' </summary>
Public Class Administration_Employee
     ''' <summary>
     ''' Used only when no SqlTrans was given; every standalone call builds a fresh SqlConnection
     ''' from it.
     ''' </summary>
     public ConnectionString        As String                                      = ""
     ''' <summary>
     ''' Passed to ExecuteReader in standalone mode only. With the default CloseConnection, closing
     ''' the reader also closes the connection, and GetData and the success path of Update rely on
     ''' that because they call Connection.Close only in their catch blocks.
     ''' </summary>
     public CommandBehaviour        As CommandBehavior                             = CommandBehavior.CloseConnection
     ''' <summary>
     ''' Replaced by the outcome of each database call before it returns; Update's early return,
     ''' when no key has been set, is the one path that leaves it untouched.
     ''' </summary>
     public LastExecutionResult     As ExecutionResult                             = New ExecutionResult()
     ''' <summary>
     ''' Holds the rows of the last result set read by AssignResult. Each call clears the list
     ''' first, so results are never merged across calls; BeginUpdate also clears it and does not
     ''' refill it.
     ''' </summary>
     public Rows                    As List(Of Administration_EmployeeRow)         = New List(Of Administration_EmployeeRow)()
     ''' <summary>
     ''' Edit buffer for keyed updates: BeginUpdate fills it from the database and Update sends
     ''' every field back, including KodeKaryawan, which becomes the row's new key.
     ''' </summary>
     public UpdateRow               As Administration_EmployeeRow                  = New Administration_EmployeeRow()
     ''' <summary>
     ''' Queue of rows for BulkInsert; it is emptied only after a successful bulk write, so after a
     ''' failure the same rows are still queued.
     ''' </summary>
     public InsertRow               As List(Of Administration_EmployeeRow)         = New List(Of Administration_EmployeeRow)()
    ' Private variables
    
     Private SubColNameList         As List(Of SubsColName)                        = New List(Of SubsColName)()
     ''' <summary>
     ''' When set by the second constructor, every operation runs on this object's shared SqlCmd,
     ''' and BulkInsert runs on its SqlCon and SqlTrn, instead of on a new connection; nothing in
     ''' this class closes or disposes them.
     ''' </summary>
     Private SqlTransObj            As SqlTrans
    
     ''' <summary>
     ''' Key of the row being edited. BeginUpdate sets it, Update uses it to find the row, and after
     ''' a successful update it moves to UpdateRow.KodeKaryawan so that a renamed row can be updated
     ''' again. While it is Nothing or empty, Update does nothing.
     ''' </summary>
     Private pkKodeKaryawan                    As String                                      = Nothing
     ''' <summary>
     ''' Unfiltered read of all rows. The column order of every SELECT here is the ordinal order
     ''' that AssignResult and BeginUpdate read by, from 0 for KodeKaryawan to 18 for KodeLokasi, so
     ''' a column added or moved in one list must be changed in all of them.
     ''' </summary>
     Private FAdministration_EmployeeSA                   As String                                      = "SELECT [KodeKaryawan], [TipeKaryawan], [Nama], [NoKTP], [TanggalLahir], [JenisKelamin], [NoTlp], [NoHP], [Alamat], [Kota], [KodePos], [Email], [Foto], [Status], [CB], [CO], [MB], [MO], [KodeLokasi] FROM [Administration_Employee];"
     ''' <summary>
     ''' {0} receives the caller's filter text verbatim as the whole WHERE condition, for example
     ''' [Kota] = 'X'.
     ''' </summary>
     Private FAdministration_EmployeeSAF                  As String                                      = "SELECT [KodeKaryawan], [TipeKaryawan], [Nama], [NoKTP], [TanggalLahir], [JenisKelamin], [NoTlp], [NoHP], [Alamat], [Kota], [KodePos], [Email], [Foto], [Status], [CB], [CO], [MB], [MO], [KodeLokasi] FROM [Administration_Employee] WHERE {0};"
     ''' <summary>
     ''' {1} takes the row count and {0} the filter, so GetDataFilterTopN("1=1", 5) produces SELECT
     ''' TOP 5 ... WHERE 1=1; there is no ORDER BY, so the server chooses which rows are returned.
     ''' </summary>
     Private FAdministration_EmployeeSAFTOPN              As String                                      = "SELECT TOP {1} [KodeKaryawan], [TipeKaryawan], [Nama], [NoKTP], [TanggalLahir], [JenisKelamin], [NoTlp], [NoHP], [Alamat], [Kota], [KodePos], [Email], [Foto], [Status], [CB], [CO], [MB], [MO], [KodeLokasi] FROM [Administration_Employee] WHERE {0};"
     Private FAdministration_EmployeeSK                   As String                                      = "SELECT [KodeKaryawan], [TipeKaryawan], [Nama], [NoKTP], [TanggalLahir], [JenisKelamin], [NoTlp], [NoHP], [Alamat], [Kota], [KodePos], [Email], [Foto], [Status], [CB], [CO], [MB], [MO], [KodeLokasi] FROM [Administration_Employee] WHERE [KodeKaryawan] = @pKodeKaryawan;"
     ''' <summary>
     ''' The INSERT yields no result set, so the reader's first result set is the trailing SELECT.
     ''' That SELECT reads the new row back by the same key parameter, which is how Insert fills
     ''' Rows with the values as stored.
     ''' </summary>
     Private FAdministration_EmployeeI                    As String                                      = "INSERT INTO [Administration_Employee] ([KodeKaryawan], [TipeKaryawan], [Nama], [NoKTP], [TanggalLahir], [JenisKelamin], [NoTlp], [NoHP], [Alamat], [Kota], [KodePos], [Email], [Foto], [Status], [CB], [CO], [MB], [MO], [KodeLokasi]) VALUES (@pKodeKaryawan, @pTipeKaryawan, @pNama, @pNoKTP, @pTanggalLahir, @pJenisKelamin, @pNoTlp, @pNoHP, @pAlamat, @pKota, @pKodePos, @pEmail, @pFoto, @pStatus, @pCB, @pCO, @pMB, @pMO, @pKodeLokasi); SELECT [KodeKaryawan], [TipeKaryawan], [Nama], [NoKTP], [TanggalLahir], [JenisKelamin], [NoTlp], [NoHP], [Alamat], [Kota], [KodePos], [Email], [Foto], [Status], [CB], [CO], [MB], [MO], [KodeLokasi] FROM [Administration_Employee] WHERE [KodeKaryawan] = @pKodeKaryawan;"
     ''' <summary>
     ''' The SELECT runs before the DELETE, so the reader returns the matching rows as they were
     ''' before removal; DeleteByKey therefore leaves the deleted rows in Rows, and IsHasResult
     ''' shows whether anything matched.
     ''' </summary>
     Private FAdministration_EmployeeD                    As String                                      = "SELECT [KodeKaryawan], [TipeKaryawan], [Nama], [NoKTP], [TanggalLahir], [JenisKelamin], [NoTlp], [NoHP], [Alamat], [Kota], [KodePos], [Email], [Foto], [Status], [CB], [CO], [MB], [MO], [KodeLokasi] FROM [Administration_Employee] WHERE [KodeKaryawan] = @pKodeKaryawan; DELETE FROM [Administration_Employee] WHERE [KodeKaryawan] = @pKodeKaryawan;"
     ''' <summary>
     ''' Both {0} placeholders take the same filter, so the snapshot and the delete cover the same
     ''' condition.
     ''' </summary>
     Private FAdministration_EmployeeDF                   As String                                      = "SELECT [KodeKaryawan], [TipeKaryawan], [Nama], [NoKTP], [TanggalLahir], [JenisKelamin], [NoTlp], [NoHP], [Alamat], [Kota], [KodePos], [Email], [Foto], [Status], [CB], [CO], [MB], [MO], [KodeLokasi] FROM [Administration_Employee] WHERE {0}; DELETE FROM [Administration_Employee] WHERE {0};"
     ''' <summary>
     ''' Returns no result set, so AssignResult finds no rows after Truncate and reports IsHasResult
     ''' False even on success.
     ''' </summary>
     Private FAdministration_EmployeeT                    As String                                      = "TRUNCATE TABLE [Administration_Employee];"
     Private FAdministration_EmployeeU                    As String                                      = "UPDATE [Administration_Employee] SET [KodeKaryawan] = @ppkKodeKaryawan, [TipeKaryawan] = @pTipeKaryawan, [Nama] = @pNama, [NoKTP] = @pNoKTP, [TanggalLahir] = @pTanggalLahir, [JenisKelamin] = @pJenisKelamin, [NoTlp] = @pNoTlp, [NoHP] = @pNoHP, [Alamat] = @pAlamat, [Kota] = @pKota, [KodePos] = @pKodePos, [Email] = @pEmail, [Foto] = @pFoto, [Status] = @pStatus, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [KodeLokasi] = @pKodeLokasi WHERE [KodeKaryawan] = @pkKodeKaryawan; SELECT [KodeKaryawan], [TipeKaryawan], [Nama], [NoKTP], [TanggalLahir], [JenisKelamin], [NoTlp], [NoHP], [Alamat], [Kota], [KodePos], [Email], [Foto], [Status], [CB], [CO], [MB], [MO], [KodeLokasi] FROM [Administration_Employee] WHERE [KodeKaryawan] = @ppkKodeKaryawan;"
     ''' <summary>
     ''' {0} is the filter, used twice, and {1} is a raw SET list such as [Status] = 'A'. The SELECT
     ''' runs first, so Rows receives the matching rows as they were before the update.
     ''' </summary>
     Private FAdministration_EmployeeUF                   As String                                      = "SELECT [KodeKaryawan], [TipeKaryawan], [Nama], [NoKTP], [TanggalLahir], [JenisKelamin], [NoTlp], [NoHP], [Alamat], [Kota], [KodePos], [Email], [Foto], [Status], [CB], [CO], [MB], [MO], [KodeLokasi] FROM [Administration_Employee] WHERE {0}; UPDATE [Administration_Employee] SET {1} WHERE {0};"

    ' Properties

    Public ReadOnly Property Row As Administration_EmployeeRow
        Get
            ' Shortcut to the first row of the last result. On an empty Rows the list indexer
            ' throws ArgumentOutOfRangeException, so check RowCount or the result type first.
            Return Rows(0)
        End Get
    End Property

    Public ReadOnly Property RowCount As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new table from the current Rows on every read, so a table already returned does not
    ''' reflect later changes to Rows.
    ''' </summary>
    Public ReadOnly Property Administration_EmployeeDataTable As DataTable
        Get
            ' These columns carry explicit types, unlike the untyped table in BulkInsert; the
            ' three date columns are typed DateTime.
            Dim oDT As New DataTable("Administration_Employee")
            oDT.Columns.Add("KodeKaryawan", GetType(String))
            oDT.Columns.Add("TipeKaryawan", GetType(String))
            oDT.Columns.Add("Nama", GetType(String))
            oDT.Columns.Add("NoKTP", GetType(String))
            oDT.Columns.Add("TanggalLahir", GetType(DateTime))
            oDT.Columns.Add("JenisKelamin", GetType(String))
            oDT.Columns.Add("NoTlp", GetType(String))
            oDT.Columns.Add("NoHP", GetType(String))
            oDT.Columns.Add("Alamat", GetType(String))
            oDT.Columns.Add("Kota", GetType(String))
            oDT.Columns.Add("KodePos", GetType(String))
            oDT.Columns.Add("Email", GetType(String))
            oDT.Columns.Add("Foto", GetType(String))
            oDT.Columns.Add("Status", GetType(String))
            oDT.Columns.Add("CB", GetType(String))
            oDT.Columns.Add("CO", GetType(DateTime))
            oDT.Columns.Add("MB", GetType(String))
            oDT.Columns.Add("MO", GetType(DateTime))
            oDT.Columns.Add("KodeLokasi", GetType(String))

            ' Values are added by position, so the order of this array must match the column order
            ' declared above.
            For Each EmpRow As Administration_EmployeeRow In Rows
                oDT.Rows.Add(New Object() {EmpRow.KodeKaryawan, EmpRow.TipeKaryawan, EmpRow.Nama, EmpRow.NoKTP, EmpRow.TanggalLahir, EmpRow.JenisKelamin, EmpRow.NoTlp, EmpRow.NoHP, EmpRow.Alamat, EmpRow.Kota, EmpRow.KodePos, EmpRow.Email, EmpRow.Foto, EmpRow.Status, EmpRow.CB, EmpRow.CO, EmpRow.MB, EmpRow.MO, EmpRow.KodeLokasi})
            Next

            ' Refills the name pairs just before use, so the list holds each pair once however
            ' often this property is read.
            PrepareNewColName()
            ' Passes the filled table and the name pairs to Common.ReplaceColumnName and returns
            ' the table it gives back.
            Return Common.ReplaceColumnName(oDT, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Clears and rebuilds the fixed list of column name pairs; the first value of each pair is the
    ''' database column name used in the DataTable above.
    ''' </summary>
    Public Sub PrepareNewColName()
        ' Clearing first keeps repeated calls from stacking duplicate pairs.
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodeKaryawan", "Kode Karyawan"))
        SubColNameList.Add(New SubsColName("TipeKaryawan", "Tipe Karyawan"))
        SubColNameList.Add(New SubsColName("Nama", "Nama"))
        SubColNameList.Add(New SubsColName("NoKTP", "No K T P"))
        SubColNameList.Add(New SubsColName("TanggalLahir", "Tanggal Lahir"))
        SubColNameList.Add(New SubsColName("JenisKelamin", "Jenis Kelamin"))
        SubColNameList.Add(New SubsColName("NoTlp", "No Tlp"))
        SubColNameList.Add(New SubsColName("NoHP", "No H P"))
        SubColNameList.Add(New SubsColName("Alamat", "Alamat"))
        SubColNameList.Add(New SubsColName("Kota", "Kota"))
        SubColNameList.Add(New SubsColName("KodePos", "Kode Pos"))
        SubColNameList.Add(New SubsColName("Email", "Email"))
        SubColNameList.Add(New SubsColName("Foto", "Foto"))
        SubColNameList.Add(New SubsColName("Status", "Status"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
        SubColNameList.Add(New SubsColName("KodeLokasi", "Kode Lokasi"))
    End Sub

    ' Constructors
    
	
	Public Sub New(ByVal pConnectionString As String)
        ' Standalone mode: SqlTransObj stays Nothing, so every operation opens and closes its own
        ' connection from this string.
        ConnectionString = pConnectionString
    End Sub

	''' <summary>
	''' Transaction mode: every call uses the command, connection and transaction of this SqlTrans,
	''' and nothing in this class commits, rolls back or closes them.
	''' </summary>
	Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub
    
    ' Public Function
    
    Public Function GetData() As ExecutionResult
        ' Reads every row of the table into Rows. Result is EMPTY when no rows came back, SUCCESS
        ' otherwise, and FAILED with the message when the query throws.
        Dim Res As ExecutionResult = New ExecutionResult()
        
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing
        
        ' In standalone mode the connection is opened here, outside the Try, so an exception from
        ' Open reaches the caller instead of becoming a FAILED result; every method below follows
        ' the same pattern.
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand()
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FAdministration_EmployeeSA
            SqlCmd.Connection.Open()
        Else
            ' The shared command is reconfigured on every call because the previous operation left
            ' its own text and settings on it.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_EmployeeSA
        End If
        
        Try
            If SqlTransObj Is Nothing Then
                ' CommandBehaviour normally makes closing the reader close the connection too,
                ' which is why only the catch block closes the connection explicitly in this
                ' method.
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Drops parameters left on the shared command by the previous call so they are not
                ' sent with this statement.
                SqlTransObj.SqlCmd.Parameters.Clear()
                ' No behaviour flag is passed here, so closing the reader leaves the transaction's
                ' connection open for later calls.
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

           ' AssignResult replaces Rows and returns whether any row was read.
           Res.IsHasResult = AssignResult(SqlDr)

           ' The reader must be closed before anything else runs on the same connection. In
           ' standalone mode closing it also releases the connection through CommandBehaviour, and
           ' in transaction mode it frees the shared connection for the next command.
           SqlDr.Close()
           SqlDr = Nothing
           ' Rows was just refilled by AssignResult, so its count matches IsHasResult.
           If Rows.Count = 0 Then
                Res.Result = RESULTTYPE.EMPTY
            Else
                Res.Result = RESULTTYPE.SUCCESS
            End If

       Catch ex As Exception
           ' Closes what was opened before the failure; in transaction mode the shared connection
           ' is left open.
           If SqlDr IsNot Nothing Then SqlDr.Close()
           If SqlTransObj Is Nothing Then SqlCmd.Connection.Close()
           Res.MessageException = ex.Message
           Res.Result = RESULTTYPE.FAILED
       End Try
        
        ' Only the command created in this method is disposed; the shared command belongs to the
        ' SqlTrans.
        If SqlTransObj Is Nothing Then
            SqlCmd.Dispose()
        End If
        
        LastExecutionResult = Res
        Return Res
    End Function
    
	''' <summary>
	''' Reads the rows whose KodeKaryawan equals the given key, passed as a VarChar parameter, and
	''' fills Rows the same way GetData does. IsKeyAvailable calls it too, so it also replaces Rows
	''' and LastExecutionResult during that call.
	''' </summary>
	Public Function GetDataByKey(ByVal pKodeKaryawan As String) As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult()
        
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing
        
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand()
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FAdministration_EmployeeSK
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_EmployeeSK
        End If
        
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pKodeKaryawan", SqlDbType.VarChar)
                SqlCmd.Parameters(0).Value = pKodeKaryawan
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                ' After the Clear above this becomes parameter 0, which the next line relies on.
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKaryawan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeKaryawan
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

           Res.IsHasResult = AssignResult(SqlDr)

           SqlDr.Close()
           SqlDr = Nothing
           If Rows.Count = 0 Then
                Res.Result = RESULTTYPE.EMPTY
            Else
                Res.Result = RESULTTYPE.SUCCESS
            End If

       Catch ex As Exception
           If SqlDr IsNot Nothing Then SqlDr.Close()
           Res.MessageException = ex.Message
           Res.Result = RESULTTYPE.FAILED
       End Try
        
        If SqlTransObj Is Nothing Then
            ' Closes the connection explicitly as well, so it is released whatever
            ' CommandBehaviour holds; closing an already closed SqlConnection has no effect.
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        
        LastExecutionResult = Res
        Return Res
    End Function
    
    ''' <summary>
    ''' Reads rows that match a caller-written WHERE condition. The filter is formatted straight
    ''' into the statement text rather than passed as a parameter, so it must be complete SQL with
    ''' its own quoting: Filter = "[Kota] = 'A'" runs SELECT ... WHERE [Kota] = 'A';. An empty
    ''' filter leaves nothing after WHERE, the server rejects the statement, and the catch reports
    ''' FAILED.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult()
        
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing
        
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand()
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            ' String.Format reads placeholders only from the template, so braces inside the filter
            ' text pass through unchanged.
            SqlCmd.CommandText = String.Format(FAdministration_EmployeeSAF, Filter)
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText =  String.Format(FAdministration_EmployeeSAF, Filter)
         End If
        
        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Cleared even though this statement has no parameters, because the shared command
                ' may still hold those of an earlier call.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

           Res.IsHasResult = AssignResult(SqlDr)

           SqlDr.Close()
           SqlDr = Nothing
           If Rows.Count = 0 Then
                Res.Result = RESULTTYPE.EMPTY
            Else
                Res.Result = RESULTTYPE.SUCCESS
            End If

       Catch ex As Exception
           If SqlDr IsNot Nothing Then SqlDr.Close()
           Res.MessageException = ex.Message
           Res.Result = RESULTTYPE.FAILED
       End Try
        
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        
        LastExecutionResult = Res
        Return Res
    End Function
        
    ''' <summary>
    ''' Works like GetDataFilter but returns at most NumberOfRows rows. ("[Status]='A'", 10) runs
    ''' SELECT TOP 10 ... WHERE [Status]='A';. A count of 0 returns no rows and gives EMPTY, and a
    ''' negative count is rejected by the server and gives FAILED.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, NumberOfRows As Integer) As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult()
        
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing
        
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand()
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            ' The template puts {1} after TOP and {0} after WHERE, the reverse of the method's
            ' parameter order, so the argument order here must stay Filter then NumberOfRows.
            SqlCmd.CommandText = String.Format(FAdministration_EmployeeSAFTOPN, Filter, NumberOfRows)
            SqlCmd.Connection.Open()
         Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_EmployeeSAFTOPN, Filter, NumberOfRows)
         End If

        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

           Res.IsHasResult = AssignResult(SqlDr)

           SqlDr.Close()
           SqlDr = Nothing
           ' EMPTY here can also mean the TOP limit was 0, not only that no row matched.
           If Rows.Count = 0 Then
                Res.Result = RESULTTYPE.EMPTY
            Else
                Res.Result = RESULTTYPE.SUCCESS
            End If

       Catch ex As Exception
           If SqlDr IsNot Nothing Then SqlDr.Close()
           Res.MessageException = ex.Message
           Res.Result = RESULTTYPE.FAILED
       End Try
        
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        
        LastExecutionResult = Res
        Return Res
    End Function
    
	''' <summary>
	''' Inserts one row from 19 values given in table column order and reads it back into Rows
	''' through the SELECT in the same batch. Any argument left as Nothing is sent as DBNull.Value
	''' and stored as SQL NULL. Result is SUCCESS whenever no exception occurs, even if the
	''' read-back finds nothing, so IsHasResult is what shows whether the row could be read back.
	''' </summary>
	Public Function Insert(
        ByVal pKodeKaryawan As Object,
        ByVal pTipeKaryawan As Object,
        ByVal pNama As Object,
        ByVal pNoKTP As Object,
        ByVal pTanggalLahir As Object,
        ByVal pJenisKelamin As Object,
        ByVal pNoTlp As Object,
        ByVal pNoHP As Object,
        ByVal pAlamat As Object,
        ByVal pKota As Object,
        ByVal pKodePos As Object,
        ByVal pEmail As Object,
        ByVal pFoto As Object,
        ByVal pStatus As Object,
        ByVal pCB As Object,
        ByVal pCO As Object,
        ByVal pMB As Object,
        ByVal pMO As Object,
        ByVal pKodeLokasi As Object) As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult()
        
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing
        
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand()
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FAdministration_EmployeeI
            SqlCmd.Connection.Open()
		Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_EmployeeI
        End If
        
        Try
            If SqlTransObj Is Nothing Then
				SqlCmd.Parameters.Add("@pKodeKaryawan", SQLDBType.VarChar)
                ' Parameters are addressed by index, so each Add must stay directly before the
                ' assignment with the matching index; adding a column means renumbering every
                ' index after it.
                SqlCmd.Parameters(0).Value = IIf(pKodeKaryawan Is Nothing, DBNull.Value, pKodeKaryawan)
				SqlCmd.Parameters.Add("@pTipeKaryawan", SQLDBType.VarChar)
                SqlCmd.Parameters(1).Value = IIf(pTipeKaryawan Is Nothing, DBNull.Value, pTipeKaryawan)
				SqlCmd.Parameters.Add("@pNama", SQLDBType.VarChar)
                SqlCmd.Parameters(2).Value = IIf(pNama Is Nothing, DBNull.Value, pNama)
				SqlCmd.Parameters.Add("@pNoKTP", SQLDBType.VarChar)
                SqlCmd.Parameters(3).Value = IIf(pNoKTP Is Nothing, DBNull.Value, pNoKTP)
				' Date columns use SqlDbType.DateTime, so the Object passed in must convert to a
				' date when the command executes; otherwise the exception is caught and reported
				' as FAILED.
				SqlCmd.Parameters.Add("@pTanggalLahir", SQLDBType.DateTime)
                SqlCmd.Parameters(4).Value = IIf(pTanggalLahir Is Nothing, DBNull.Value, pTanggalLahir)
				SqlCmd.Parameters.Add("@pJenisKelamin", SQLDBType.VarChar)
                SqlCmd.Parameters(5).Value = IIf(pJenisKelamin Is Nothing, DBNull.Value, pJenisKelamin)
				SqlCmd.Parameters.Add("@pNoTlp", SQLDBType.VarChar)
                SqlCmd.Parameters(6).Value = IIf(pNoTlp Is Nothing, DBNull.Value, pNoTlp)
				SqlCmd.Parameters.Add("@pNoHP", SQLDBType.VarChar)
                SqlCmd.Parameters(7).Value = IIf(pNoHP Is Nothing, DBNull.Value, pNoHP)
				SqlCmd.Parameters.Add("@pAlamat", SQLDBType.VarChar)
                SqlCmd.Parameters(8).Value = IIf(pAlamat Is Nothing, DBNull.Value, pAlamat)
				SqlCmd.Parameters.Add("@pKota", SQLDBType.VarChar)
                SqlCmd.Parameters(9).Value = IIf(pKota Is Nothing, DBNull.Value, pKota)
				SqlCmd.Parameters.Add("@pKodePos", SQLDBType.VarChar)
                SqlCmd.Parameters(10).Value = IIf(pKodePos Is Nothing, DBNull.Value, pKodePos)
				SqlCmd.Parameters.Add("@pEmail", SQLDBType.VarChar)
                SqlCmd.Parameters(11).Value = IIf(pEmail Is Nothing, DBNull.Value, pEmail)
				SqlCmd.Parameters.Add("@pFoto", SQLDBType.VarChar)
                SqlCmd.Parameters(12).Value = IIf(pFoto Is Nothing, DBNull.Value, pFoto)
				SqlCmd.Parameters.Add("@pStatus", SQLDBType.VarChar)
                SqlCmd.Parameters(13).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
				SqlCmd.Parameters.Add("@pCB", SQLDBType.VarChar)
                SqlCmd.Parameters(14).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				SqlCmd.Parameters.Add("@pCO", SQLDBType.DateTime)
                SqlCmd.Parameters(15).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				SqlCmd.Parameters.Add("@pMB", SQLDBType.VarChar)
                SqlCmd.Parameters(16).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				SqlCmd.Parameters.Add("@pMO", SQLDBType.DateTime)
                SqlCmd.Parameters(17).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				SqlCmd.Parameters.Add("@pKodeLokasi", SQLDBType.VarChar)
                SqlCmd.Parameters(18).Value = IIf(pKodeLokasi Is Nothing, DBNull.Value, pKodeLokasi)
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' Builds the same 19 parameters as the standalone branch, on the shared command
                ' after clearing what the last call left there.
                SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeKaryawan", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeKaryawan Is Nothing, DBNull.Value, pKodeKaryawan)
				SqlTransObj.SqlCmd.Parameters.Add("@pTipeKaryawan", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTipeKaryawan Is Nothing, DBNull.Value, pTipeKaryawan)
				SqlTransObj.SqlCmd.Parameters.Add("@pNama", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pNama Is Nothing, DBNull.Value, pNama)
				SqlTransObj.SqlCmd.Parameters.Add("@pNoKTP", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pNoKTP Is Nothing, DBNull.Value, pNoKTP)
				SqlTransObj.SqlCmd.Parameters.Add("@pTanggalLahir", SQLDBType.DateTime)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pTanggalLahir Is Nothing, DBNull.Value, pTanggalLahir)
				SqlTransObj.SqlCmd.Parameters.Add("@pJenisKelamin", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pJenisKelamin Is Nothing, DBNull.Value, pJenisKelamin)
				SqlTransObj.SqlCmd.Parameters.Add("@pNoTlp", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pNoTlp Is Nothing, DBNull.Value, pNoTlp)
				SqlTransObj.SqlCmd.Parameters.Add("@pNoHP", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pNoHP Is Nothing, DBNull.Value, pNoHP)
				SqlTransObj.SqlCmd.Parameters.Add("@pAlamat", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pAlamat Is Nothing, DBNull.Value, pAlamat)
				SqlTransObj.SqlCmd.Parameters.Add("@pKota", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pKota Is Nothing, DBNull.Value, pKota)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodePos", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pKodePos Is Nothing, DBNull.Value, pKodePos)
				SqlTransObj.SqlCmd.Parameters.Add("@pEmail", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pEmail Is Nothing, DBNull.Value, pEmail)
				SqlTransObj.SqlCmd.Parameters.Add("@pFoto", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pFoto Is Nothing, DBNull.Value, pFoto)
				SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SQLDBType.DateTime)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SQLDBType.DateTime)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeLokasi", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pKodeLokasi Is Nothing, DBNull.Value, pKodeLokasi)
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

           ' Reads the trailing SELECT, so Rows holds the row as the database stored it.
           Res.IsHasResult = AssignResult(SqlDr)

           SqlDr.Close()
           SqlDr = Nothing
           ' No row count is checked: SUCCESS means only that no exception was raised.
           Res.Result = RESULTTYPE.SUCCESS

       Catch ex As Exception
           If SqlDr IsNot Nothing Then SqlDr.Close()
           Res.MessageException = ex.Message
           Res.Result = RESULTTYPE.FAILED
       End Try
        
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        
        LastExecutionResult = Res
        Return Res
    End Function
    
	''' <summary>
	''' Deletes by key and returns the deleted rows. Because the batch selects before deleting, Rows
	''' and IsHasResult describe what was removed, and a key that matches nothing still gives
	''' SUCCESS with IsHasResult False.
	''' </summary>
	Public Function DeleteByKey(ByVal pKodeKaryawan As String) As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult()
        
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing
        
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand()
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FAdministration_EmployeeD
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_EmployeeD
        End If
        
        Try
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pKodeKaryawan", SQLDBType.VarChar)
                SqlCmd.Parameters(0).Value = pKodeKaryawan
                ' The reader exposes the SELECT's rows; the DELETE that follows in the batch
                ' finishes when the reader finishes the batch, at the latest when it is closed
                ' below.
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKaryawan", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeKaryawan
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
        
            Res.IsHasResult =  AssignResult(SqlDr)

            ' Closing the reader here lets the rest of the batch, the DELETE, complete before the
            ' result is marked SUCCESS; any exception raised at that point is caught below as
            ' FAILED.
            SqlDr.Close()
            SqlDr = Nothing
            Res.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        
        LastExecutionResult = Res
        Return Res
    End Function
    
    ''' <summary>
    ''' Deletes every row that matches a raw WHERE condition, after selecting the same rows into
    ''' Rows, so the caller gets back exactly what was removed. The filter text is placed unchanged
    ''' at both {0} positions.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult()
        
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing
        
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand()
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            ' For Filter = "[Kota] = 'A'" the text becomes SELECT ... WHERE [Kota] = 'A'; DELETE
            ' FROM [Administration_Employee] WHERE [Kota] = 'A';.
            SqlCmd.CommandText = String.Format(FAdministration_EmployeeDF, Filter)
            SqlCmd.Connection.Open()
         Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_EmployeeDF, Filter)
        End If
        
        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
        
            Res.IsHasResult =  AssignResult(SqlDr)

            SqlDr.Close()
            SqlDr = Nothing
            ' SUCCESS regardless of how many rows matched; check IsHasResult or RowCount for that.
            Res.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        
        LastExecutionResult = Res
        Return Res
    End Function
    
    ''' <summary>
    ''' Removes every row of the table with TRUNCATE TABLE, inside the caller's transaction in
    ''' transaction mode. The statement returns no rows, so on success Rows ends up empty and
    ''' IsHasResult False whether or not the table held anything.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult()
        
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing
        
        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand()
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FAdministration_EmployeeT
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_EmployeeT
        End If
        
        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

           ' Here AssignResult only clears Rows, because TRUNCATE has no result set to read.
           Res.IsHasResult =  AssignResult(SqlDr)

           SqlDr.Close()
           SqlDr = Nothing
           Res.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try
        
        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
        End If
        
        LastExecutionResult = Res
        Return Res
    End Function
    
	''' <summary>
	''' First step of a keyed update: remembers the key and reads the row into UpdateRow for the
	''' caller to edit. Result is EMPTY when no row matched and SUCCESS when one did; IsHasResult is
	''' not set.
	''' </summary>
	Public Function BeginUpdate(ByVal pKodeKaryawan As String) As ExecutionResult
        ' Stored before the query runs, so the key is kept even when the read fails or finds
        ' nothing, and a later Update still targets it.
        Me.pkKodeKaryawan = pKodeKaryawan
        Dim Res As ExecutionResult = New ExecutionResult()
        
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing
        
         If SqlTransObj Is Nothing Then
             SqlCmd = New SqlClient.SqlCommand()
             SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
             SqlCmd.CommandType = CommandType.Text
             SqlCmd.CommandTimeout = Common.CommandTimeout
             SqlCmd.CommandText = FAdministration_EmployeeSK
             SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_EmployeeSK
        End If
        
        Try
             If SqlTransObj Is Nothing Then
				SqlCmd.Parameters.Add("@pKodeKaryawan", SQLDBType.VarChar)
                SqlCmd.Parameters(0).Value = pKodeKaryawan
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
                SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeKaryawan", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeKaryawan
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows is emptied and not refilled; the loaded row goes only to UpdateRow.
            Rows.Clear()
            ' A fresh object replaces UpdateRow, so edits left from an earlier BeginUpdate that
            ' were never sent by Update are lost.
            UpdateRow = New Administration_EmployeeRow()
            ' Starts as EMPTY and becomes SUCCESS only once a row has been read.
            Res.Result = RESULTTYPE.EMPTY
           ' If several rows matched, each read overwrites the same UpdateRow, so the last row
           ' read is the one kept.
           While SqlDr.Read()
			    ' Ordinals follow the SELECT column list; the key is copied without a DBNull test,
			    ' unlike most of the other fields.
			    UpdateRow.KodeKaryawan = SqlDr(0)
				UpdateRow.TipeKaryawan = IIf(SqlDr.IsDBNull(1), Nothing, SqlDr(1))
				UpdateRow.Nama = IIf(SqlDr.IsDBNull(2), Nothing, SqlDr(2))
				UpdateRow.NoKTP = IIf(SqlDr.IsDBNull(3), Nothing, SqlDr(3))
				UpdateRow.TanggalLahir = IIf(SqlDr.IsDBNull(4), Nothing, SqlDr(4))
				UpdateRow.JenisKelamin = IIf(SqlDr.IsDBNull(5), Nothing, SqlDr(5))
				UpdateRow.NoTlp = IIf(SqlDr.IsDBNull(6), Nothing, SqlDr(6))
				UpdateRow.NoHP = IIf(SqlDr.IsDBNull(7), Nothing, SqlDr(7))
				UpdateRow.Alamat = IIf(SqlDr.IsDBNull(8), Nothing, SqlDr(8))
				UpdateRow.Kota = IIf(SqlDr.IsDBNull(9), Nothing, SqlDr(9))
				UpdateRow.KodePos = IIf(SqlDr.IsDBNull(10), Nothing, SqlDr(10))
				UpdateRow.Email = IIf(SqlDr.IsDBNull(11), Nothing, SqlDr(11))
				UpdateRow.Foto = IIf(SqlDr.IsDBNull(12), Nothing, SqlDr(12))
				UpdateRow.Status = IIf(SqlDr.IsDBNull(13), Nothing, SqlDr(13))
				' CB and CO, like the key, are read with no DBNull test, so the code expects them
				' to be present; Update likewise sends them without mapping Nothing to DBNull.
				UpdateRow.CB = SqlDr(14)
				UpdateRow.CO = SqlDr(15)
				UpdateRow.MB = IIf(SqlDr.IsDBNull(16), Nothing, SqlDr(16))
				UpdateRow.MO = IIf(SqlDr.IsDBNull(17), Nothing, SqlDr(17))
				UpdateRow.KodeLokasi = IIf(SqlDr.IsDBNull(18), Nothing, SqlDr(18))
				Res.Result = RESULTTYPE.SUCCESS
            End While
            
            SqlDr.Close()
            SqlDr = Nothing
           
       Catch ex As Exception
           If SqlDr IsNot Nothing Then SqlDr.Close()
           Res.MessageException = ex.Message
           Res.Result = RESULTTYPE.FAILED
       End Try
        
       If SqlTransObj Is Nothing Then
           SqlCmd.Connection.Close()
           SqlCmd.Dispose()
       End If
        
       LastExecutionResult = Res
       Return Res
	End Function
    
    ''' <summary>
    ''' Writes UpdateRow back to the row found by the key that BeginUpdate stored, then reads that
    ''' row back into Rows under its possibly new key. Example: after BeginUpdate("K1"), setting
    ''' UpdateRow.KodeKaryawan = "K2" and calling Update sets KodeKaryawan to K2 where it was K1 and
    ''' re-reads K2; pkKodeKaryawan then becomes K2, so a second Update targets the renamed row.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' In Visual Basic, a String compared with = Nothing is also true for an empty string. So
        ' without a prior BeginUpdate, or after one with an empty key, this returns a new
        ' ExecutionResult without running anything and without touching LastExecutionResult.
        If pkKodeKaryawan = Nothing Then  
            Return New ExecutionResult()
        End If
        
        Dim Res As ExecutionResult = New ExecutionResult()
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand()
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FAdministration_EmployeeU
            SqlCmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_EmployeeU
        End If
        
        Try
            If SqlTransObj Is Nothing Then
                GetDataByKey(pkKodeKaryawan)
				' Index 0 is the original key for the WHERE clause and index 1 is the new key
				' taken from UpdateRow; the 18 field parameters follow at indexes 2 to 19, each
				' one place later than in Insert.
				SqlCmd.Parameters.Add("@pkKodeKaryawan", SQLDBType.VarChar)
                SqlCmd.Parameters(0).Value = pkKodeKaryawan
				SqlCmd.Parameters.Add("@ppkKodeKaryawan", SQLDBType.VarChar)
                SqlCmd.Parameters(1).Value = UpdateRow.KodeKaryawan
				SqlCmd.Parameters.Add("@pTipeKaryawan", SQLDBType.VarChar)
                SqlCmd.Parameters(2).Value = IIf(UpdateRow.TipeKaryawan Is Nothing, DBNull.Value, UpdateRow.TipeKaryawan)
				SqlCmd.Parameters.Add("@pNama", SQLDBType.VarChar)
                SqlCmd.Parameters(3).Value = IIf(UpdateRow.Nama Is Nothing, DBNull.Value, UpdateRow.Nama)
				SqlCmd.Parameters.Add("@pNoKTP", SQLDBType.VarChar)
                SqlCmd.Parameters(4).Value = IIf(UpdateRow.NoKTP Is Nothing, DBNull.Value, UpdateRow.NoKTP)
				SqlCmd.Parameters.Add("@pTanggalLahir", SQLDBType.DateTime)
                SqlCmd.Parameters(5).Value = IIf(UpdateRow.TanggalLahir Is Nothing, DBNull.Value, UpdateRow.TanggalLahir)
				SqlCmd.Parameters.Add("@pJenisKelamin", SQLDBType.VarChar)
                SqlCmd.Parameters(6).Value = IIf(UpdateRow.JenisKelamin Is Nothing, DBNull.Value, UpdateRow.JenisKelamin)
				SqlCmd.Parameters.Add("@pNoTlp", SQLDBType.VarChar)
                SqlCmd.Parameters(7).Value = IIf(UpdateRow.NoTlp Is Nothing, DBNull.Value, UpdateRow.NoTlp)
				SqlCmd.Parameters.Add("@pNoHP", SQLDBType.VarChar)
                SqlCmd.Parameters(8).Value = IIf(UpdateRow.NoHP Is Nothing, DBNull.Value, UpdateRow.NoHP)
				SqlCmd.Parameters.Add("@pAlamat", SQLDBType.VarChar)
                SqlCmd.Parameters(9).Value = IIf(UpdateRow.Alamat Is Nothing, DBNull.Value, UpdateRow.Alamat)
				SqlCmd.Parameters.Add("@pKota", SQLDBType.VarChar)
                SqlCmd.Parameters(10).Value = IIf(UpdateRow.Kota Is Nothing, DBNull.Value, UpdateRow.Kota)
				SqlCmd.Parameters.Add("@pKodePos", SQLDBType.VarChar)
                SqlCmd.Parameters(11).Value = IIf(UpdateRow.KodePos Is Nothing, DBNull.Value, UpdateRow.KodePos)
				SqlCmd.Parameters.Add("@pEmail", SQLDBType.VarChar)
                SqlCmd.Parameters(12).Value = IIf(UpdateRow.Email Is Nothing, DBNull.Value, UpdateRow.Email)
				SqlCmd.Parameters.Add("@pFoto", SQLDBType.VarChar)
                SqlCmd.Parameters(13).Value = IIf(UpdateRow.Foto Is Nothing, DBNull.Value, UpdateRow.Foto)
				SqlCmd.Parameters.Add("@pStatus", SQLDBType.VarChar)
                SqlCmd.Parameters(14).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
				SqlCmd.Parameters.Add("@pCB", SQLDBType.VarChar)
                ' CB and CO are sent as they are, without mapping Nothing to DBNull.
                SqlCmd.Parameters(15).Value = UpdateRow.CB
				SqlCmd.Parameters.Add("@pCO", SQLDBType.DateTime)
                SqlCmd.Parameters(16).Value = UpdateRow.CO
				SqlCmd.Parameters.Add("@pMB", SQLDBType.VarChar)
                SqlCmd.Parameters(17).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				SqlCmd.Parameters.Add("@pMO", SQLDBType.DateTime)
                SqlCmd.Parameters(18).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				SqlCmd.Parameters.Add("@pKodeLokasi", SQLDBType.VarChar)
                SqlCmd.Parameters(19).Value = IIf(UpdateRow.KodeLokasi Is Nothing, DBNull.Value, UpdateRow.KodeLokasi)
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                ' The transaction branch builds the same 20 parameters on the shared command after
                ' clearing it.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeKaryawan", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeKaryawan
				SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeKaryawan", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeKaryawan
				SqlTransObj.SqlCmd.Parameters.Add("@pTipeKaryawan", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.TipeKaryawan Is Nothing, DBNull.Value, UpdateRow.TipeKaryawan)
				SqlTransObj.SqlCmd.Parameters.Add("@pNama", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.Nama Is Nothing, DBNull.Value, UpdateRow.Nama)
				SqlTransObj.SqlCmd.Parameters.Add("@pNoKTP", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.NoKTP Is Nothing, DBNull.Value, UpdateRow.NoKTP)
				SqlTransObj.SqlCmd.Parameters.Add("@pTanggalLahir", SQLDBType.DateTime)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.TanggalLahir Is Nothing, DBNull.Value, UpdateRow.TanggalLahir)
				SqlTransObj.SqlCmd.Parameters.Add("@pJenisKelamin", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.JenisKelamin Is Nothing, DBNull.Value, UpdateRow.JenisKelamin)
				SqlTransObj.SqlCmd.Parameters.Add("@pNoTlp", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.NoTlp Is Nothing, DBNull.Value, UpdateRow.NoTlp)
				SqlTransObj.SqlCmd.Parameters.Add("@pNoHP", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.NoHP Is Nothing, DBNull.Value, UpdateRow.NoHP)
				SqlTransObj.SqlCmd.Parameters.Add("@pAlamat", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.Alamat Is Nothing, DBNull.Value, UpdateRow.Alamat)
				SqlTransObj.SqlCmd.Parameters.Add("@pKota", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.Kota Is Nothing, DBNull.Value, UpdateRow.Kota)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodePos", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.KodePos Is Nothing, DBNull.Value, UpdateRow.KodePos)
				SqlTransObj.SqlCmd.Parameters.Add("@pEmail", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.Email Is Nothing, DBNull.Value, UpdateRow.Email)
				SqlTransObj.SqlCmd.Parameters.Add("@pFoto", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.Foto Is Nothing, DBNull.Value, UpdateRow.Foto)
				SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = UpdateRow.CB
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SQLDBType.DateTime)
                SqlTransObj.SqlCmd.Parameters(16).Value = UpdateRow.CO
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SQLDBType.DateTime)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeLokasi", SQLDBType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(UpdateRow.KodeLokasi Is Nothing, DBNull.Value, UpdateRow.KodeLokasi)
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' The trailing SELECT reads by the new key, so Rows receives the updated row;
            ' IsHasResult False means no row carries that key afterwards.
            Res.IsHasResult = AssignResult(SqlDr)

            SqlDr.Close()
            SqlDr = Nothing
            ' Moving the stored key to the new value keeps later Update calls aimed at the same
            ' row if KodeKaryawan was changed.
            pkKodeKaryawan = UpdateRow.KodeKaryawan
            Res.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If SqlDr IsNot Nothing Then SqlDr.Close()
            ' On failure the standalone connection is closed here; on success, closing the reader
            ' does it through CommandBehaviour.
            If SqlTransObj Is Nothing Then SqlCmd.Connection.Close()
            Res.MessageException = ex.Message
            Res.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Dispose()
        End If

        LastExecutionResult = Res
        Return Res
    End Function
    
    ''' <summary>
    ''' Applies a raw SET list to every row that matches a raw WHERE condition, both formatted into
    ''' the statement text, after selecting those rows into Rows as they were before the change. For
    ''' Filter "[Kota]='A'" and SetValues "[Status]='B'" the batch is SELECT ... WHERE [Kota]='A';
    ''' UPDATE [Administration_Employee] SET [Status]='B' WHERE [Kota]='A';.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Res As ExecutionResult = New ExecutionResult()

        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlDr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            SqlCmd = New SqlClient.SqlCommand()
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
           SqlCmd.CommandTimeout = Common.CommandTimeout
            ' Filter fills both {0} positions and SetValues fills {1}; an empty SetValues leaves
            ' nothing after SET, the server rejects the whole batch, and the result is FAILED.
            SqlCmd.CommandText = String.Format(FAdministration_EmployeeUF, Filter, SetValues)
            SqlCmd.Connection.Open()
       Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
         SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
         SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_EmployeeUF, Filter, SetValues)
      End If

        Try
            If SqlTransObj Is Nothing Then
                SqlDr = SqlCmd.ExecuteReader(CommandBehaviour)
             Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlDr = SqlTransObj.SqlCmd.ExecuteReader()
             End If

            Res.IsHasResult = AssignResult(SqlDr)

            ' Closing the reader lets the UPDATE that follows the SELECT complete before SUCCESS
            ' is set; any exception raised here is caught below as FAILED.
            SqlDr.Close()
            SqlDr = Nothing
            Res.Result = RESULTTYPE.SUCCESS

         Catch ex As Exception
             If SqlDr IsNot Nothing Then SqlDr.Close()
             Res.MessageException = ex.Message
             Res.Result = RESULTTYPE.FAILED
         End Try

        If SqlTransObj Is Nothing Then
            SqlCmd.Connection.Close()
            SqlCmd.Dispose()
         End If

        LastExecutionResult = Res
        Return Res
    End Function
    
 
    ''' <summary>
    ''' Sends every row queued in InsertRow to the table in one SqlBulkCopy write, over a new
    ''' connection in standalone mode or over the SqlTrans connection and transaction otherwise.
    ''' Rows and IsHasResult are not touched. On success the queue is emptied; on failure it keeps
    ''' its rows and the result is FAILED with the message.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Res As New ExecutionResult()

        Try
            Dim oDT As New DataTable("Administration_Employee")
			' Columns added without a type default to String, so every value must convert to its
			' destination column type during the copy or WriteToServer throws.
			oDT.Columns.Add("KodeKaryawan")
			oDT.Columns.Add("TipeKaryawan")
			oDT.Columns.Add("Nama")
			oDT.Columns.Add("NoKTP")
			oDT.Columns.Add("TanggalLahir")
			oDT.Columns.Add("JenisKelamin")
			oDT.Columns.Add("NoTlp")
			oDT.Columns.Add("NoHP")
			oDT.Columns.Add("Alamat")
			oDT.Columns.Add("Kota")
			oDT.Columns.Add("KodePos")
			oDT.Columns.Add("Email")
			oDT.Columns.Add("Foto")
			oDT.Columns.Add("Status")
			oDT.Columns.Add("CB")
			oDT.Columns.Add("CO")
			oDT.Columns.Add("MB")
			oDT.Columns.Add("MO")
			oDT.Columns.Add("KodeLokasi")
            
           ' RowArray fills the columns by position, so its element order must match the column
           ' order above.
           For Each Row As Administration_EmployeeRow In InsertRow
               oDT.Rows.Add(Row.RowArray)
            Next
            
           If SqlTransObj Is Nothing Then
                Using SqlCon As New SqlConnection(ConnectionString)
                    SqlCon.Open()
                    ' With no ColumnMappings, SqlBulkCopy matches the DataTable's columns to the
                    ' destination columns by ordinal position, so the order above must also follow
                    ' the table's own column order.
                    Using sqlBulk As New SqlBulkCopy(SqlCon)
                        sqlBulk.DestinationTableName = "Administration_Employee"
                        sqlBulk.WriteToServer(oDT)
                    End Using
                  oDT.Dispose()
                  Res.Result = RESULTTYPE.SUCCESS
               End Using
           Else
                ' Passing the SqlTrans transaction makes the copy part of the caller's
                ' transaction, so it is undone if that transaction is rolled back.
                Using sqlBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    sqlBulk.DestinationTableName = "Administration_Employee"
                    sqlBulk.WriteToServer(oDT)
                 End Using
               oDT.Dispose()
            Res.Result = RESULTTYPE.SUCCESS
         End If
            ' Reached only when the write did not throw, so a batch that failed stays queued.
            InsertRow.Clear()

       Catch ex As Exception
           Res.MessageException = ex.Message
           Res.Result = RESULTTYPE.FAILED
       End Try

       LastExecutionResult = Res
       Return Res
     End Function

	''' <summary>
	''' Returns True when a row with this key exists, so True means the key is present, not free. It
	''' works through GetDataByKey, so it also replaces Rows and LastExecutionResult.
	''' </summary>
	Public Function IsKeyAvailable(ByVal pKodeKaryawan As String) As Boolean
        Try
            ' A query error that GetDataByKey catches does not raise an exception here; only
            ' errors that escape it, such as a failure to open the connection, reach the rethrow.
            If GetDataByKey(pKodeKaryawan).IsHasResult Then
               Return True
            Else
               Return False
            End If
        Catch ex As Exception
            ' Throw without an argument rethrows the same exception with its stack trace intact.
            Throw
        End Try
    End Function
    
    ''' <summary>
    ''' Public, so a caller with its own reader can load rows too. It reads only the reader's
    ''' current result set, from its current position, and maps columns by ordinals 0 to 18 in the
    ''' order of the SELECT lists above. It returns whether at least one row was loaded.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlClient.SqlDataReader) As Boolean
        ' Clearing first means Rows always reflects only this reader, even when the reader yields
        ' nothing.
        Rows.Clear()
        Dim NewRow As Administration_EmployeeRow
        While Dr.Read()
            NewRow = New Administration_EmployeeRow()
			' The key, CB and CO are assigned straight from the reader without a DBNull test, so
			' the code treats those columns as never NULL.
			NewRow.KodeKaryawan = Dr(0)
			' IIf evaluates both branches, which does no harm here because reading a NULL column
			' returns DBNull.Value rather than throwing; the IsDBNull test then picks Nothing
			' instead.
			NewRow.TipeKaryawan = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
			NewRow.Nama = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
			NewRow.NoKTP = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
			NewRow.TanggalLahir = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
			NewRow.JenisKelamin = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
			NewRow.NoTlp = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
			NewRow.NoHP = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
			NewRow.Alamat = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
			NewRow.Kota = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
			NewRow.KodePos = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
			NewRow.Email = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
			NewRow.Foto = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
			NewRow.Status = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
			NewRow.CB = Dr(14)
			NewRow.CO = Dr(15)
			NewRow.MB = IIf(Dr.IsDBNull(16), Nothing, Dr(16))
			NewRow.MO = IIf(Dr.IsDBNull(17), Nothing, Dr(17))
			NewRow.KodeLokasi = IIf(Dr.IsDBNull(18), Nothing, Dr(18))
            Rows.Add(NewRow)
        End While
        
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    
    
 End Class
