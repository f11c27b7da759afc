Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic

  
''' <summary>
''' Reads and writes the Process_Service table in SQL Server. The query, insert, delete, truncate
''' and update methods run fixed or formatted T-SQL and copy any returned records into the public
''' Rows list through AssignResult. Each SQL method runs in one of two modes, chosen by the
''' constructor. With a connection string it opens, uses and closes its own SqlConnection per call.
''' With a SqlTrans object it reuses that object's shared SqlCmd and leaves the connection open.
''' Editing a record takes two calls in order: BeginUpdate records the current key and loads
''' UpdateRow, then Update writes UpdateRow back, while rows staged in InsertRow are sent together
''' by BulkInsert.
''' </summary>
Public Class [Process_Service]
'local variable definitions
Public ConnectionString As String = ""
''' <summary>
''' Passed to ExecuteReader in connection-string mode only. With CloseConnection, closing the reader
''' also closes the connection, so the explicit Connection.Close at the end of each method normally
''' finds it already closed.
''' </summary>
Public CommandBehaviour As Data.CommandBehavior = CommandBehavior.CloseConnection

''' <summary>
''' Holds the ExecutionResult most recently produced by this object, so a caller can check status
''' after the fact. Update's early return for a missing key leaves it untouched.
''' </summary>
Public LastExecutionResult As New ExecutionResult
''' <summary>
''' Result rows of the latest query. AssignResult clears and refills it, so each call that reaches
''' AssignResult replaces the earlier contents, and BeginUpdate empties it.
''' </summary>
Public Rows As List(Of Process_ServiceRow) = New List(Of Process_ServiceRow)
''' <summary>
''' Working copy for the BeginUpdate and Update pair. BeginUpdate replaces it with a fresh row
''' loaded from the database and the caller edits its fields. Update then sends every field back,
''' including KodeService, which may be changed to rename the key.
''' </summary>
Public UpdateRow As Process_ServiceRow = New Process_ServiceRow
''' <summary>
''' Staging list for BulkInsert: callers add rows here, and BulkInsert empties it only after the
''' copy to the server has succeeded.
''' </summary>
Public InsertRow As List(Of Process_ServiceRow) = New List(Of Process_ServiceRow)
''' <summary>
''' Pairs of a database column name and a display caption, rebuilt by PrepareNewColName and handed
''' to Common.ReplaceColumnName by Process_ServiceDataTable.
''' </summary>
Private SubColNameList As New List(Of SubsColName)

''' <summary>
''' Set only by the transaction constructor. When present, every SQL method runs through its shared
''' SqlCmd, and BulkInsert through its SqlCon and SqlTrn, instead of opening a connection.
''' </summary>
Private SqlTransObj As SqlTrans
''' <summary>
''' Key of the record being edited. BeginUpdate stores the caller's key here, and Update uses it in
''' the WHERE clause. Update then replaces it with UpdateRow.KodeService, so a second Update after a
''' key change still reaches the same record.
''' </summary>
Private pkKodeService As String = Nothing

''' <summary>
''' Every SELECT list in these strings names the nineteen columns in the same order, and
''' AssignResult and BeginUpdate read them by ordinal 0 to 18. Adding, removing or reordering a
''' column means changing every string and both readers together.
''' </summary>
Private FProcess_ServiceSA As String = "SELECT [KodeService], [KodePerintahKerja], [KodeBus], [KodeKaryawan], [KodeLokasi], [TipeService], [Kilometer], [TanggalJamInspeksiMulai], [TanggalJamInspeksiSelesai], [TanggalJamGudangMulai], [TanggalJamGudangSelesai], [TanggalServis], [TanggalJamServiceMulai], [TanggalJamServiceSelesai], [TipeServisBerkala], [CB], [CO], [MB], [MO] FROM [Process_Service];"
''' <summary>
''' String.Format puts the caller's filter into {0} as given. An empty filter leaves "WHERE ;",
''' which the server rejects, so pass a condition such as 1=1 to match all rows.
''' </summary>
Private FProcess_ServiceSAF As String = "SELECT [KodeService], [KodePerintahKerja], [KodeBus], [KodeKaryawan], [KodeLokasi], [TipeService], [Kilometer], [TanggalJamInspeksiMulai], [TanggalJamInspeksiSelesai], [TanggalJamGudangMulai], [TanggalJamGudangSelesai], [TanggalServis], [TanggalJamServiceMulai], [TanggalJamServiceSelesai], [TipeServisBerkala], [CB], [CO], [MB], [MO] FROM [Process_Service] WHERE {0};"
''' <summary>
''' {0} takes the filter text and {1} the row count, both placed straight into the statement by
''' String.Format.
''' </summary>
Private FProcess_ServiceSAFTOPN As String = "SELECT TOP {1} [KodeService], [KodePerintahKerja], [KodeBus], [KodeKaryawan], [KodeLokasi], [TipeService], [Kilometer], [TanggalJamInspeksiMulai], [TanggalJamInspeksiSelesai], [TanggalJamGudangMulai], [TanggalJamGudangSelesai], [TanggalServis], [TanggalJamServiceMulai], [TanggalJamServiceSelesai], [TipeServisBerkala], [CB], [CO], [MB], [MO] FROM [Process_Service] WHERE {0};"
Private FProcess_ServiceSK As String = "SELECT [KodeService], [KodePerintahKerja], [KodeBus], [KodeKaryawan], [KodeLokasi], [TipeService], [Kilometer], [TanggalJamInspeksiMulai], [TanggalJamInspeksiSelesai], [TanggalJamGudangMulai], [TanggalJamGudangSelesai], [TanggalServis], [TanggalJamServiceMulai], [TanggalJamServiceSelesai], [TipeServisBerkala], [CB], [CO], [MB], [MO] FROM [Process_Service] WHERE [KodeService] = @pKodeService;"
''' <summary>
''' The trailing SELECT reads the new record back by its key in the same batch, so after Insert the
''' Rows list holds the record as the server stored it.
''' </summary>
Private FProcess_ServiceI As String = "INSERT INTO [Process_Service] ([KodeService], [KodePerintahKerja], [KodeBus], [KodeKaryawan], [KodeLokasi], [TipeService], [Kilometer], [TanggalJamInspeksiMulai], [TanggalJamInspeksiSelesai], [TanggalJamGudangMulai], [TanggalJamGudangSelesai], [TanggalServis], [TanggalJamServiceMulai], [TanggalJamServiceSelesai], [TipeServisBerkala], [CB], [CO], [MB], [MO]) VALUES (@pKodeService, @pKodePerintahKerja, @pKodeBus, @pKodeKaryawan, @pKodeLokasi, @pTipeService, @pKilometer, @pTanggalJamInspeksiMulai, @pTanggalJamInspeksiSelesai, @pTanggalJamGudangMulai, @pTanggalJamGudangSelesai, @pTanggalServis, @pTanggalJamServiceMulai, @pTanggalJamServiceSelesai, @pTipeServisBerkala, @pCB, @pCO, @pMB, @pMO); SELECT [KodeService], [KodePerintahKerja], [KodeBus], [KodeKaryawan], [KodeLokasi], [TipeService], [Kilometer], [TanggalJamInspeksiMulai], [TanggalJamInspeksiSelesai], [TanggalJamGudangMulai], [TanggalJamGudangSelesai], [TanggalServis], [TanggalJamServiceMulai], [TanggalJamServiceSelesai], [TipeServisBerkala], [CB], [CO], [MB], [MO] FROM [Process_Service] WHERE [KodeService] = @pKodeService;"
''' <summary>
''' The SELECT runs before the DELETE in one batch, so the reader returns the record as it was just
''' before its removal.
''' </summary>
Private FProcess_ServiceD As String = "SELECT [KodeService], [KodePerintahKerja], [KodeBus], [KodeKaryawan], [KodeLokasi], [TipeService], [Kilometer], [TanggalJamInspeksiMulai], [TanggalJamInspeksiSelesai], [TanggalJamGudangMulai], [TanggalJamGudangSelesai], [TanggalServis], [TanggalJamServiceMulai], [TanggalJamServiceSelesai], [TipeServisBerkala], [CB], [CO], [MB], [MO] FROM [Process_Service] WHERE [KodeService] = @pKodeService; DELETE FROM [Process_Service] WHERE [KodeService] = @pKodeService;"
''' <summary>
''' The same {0} filter fills both WHERE clauses, so the rows returned are the ones the filter
''' matched just before the delete ran.
''' </summary>
Private FProcess_ServiceDF As String = "SELECT [KodeService], [KodePerintahKerja], [KodeBus], [KodeKaryawan], [KodeLokasi], [TipeService], [Kilometer], [TanggalJamInspeksiMulai], [TanggalJamInspeksiSelesai], [TanggalJamGudangMulai], [TanggalJamGudangSelesai], [TanggalServis], [TanggalJamServiceMulai], [TanggalJamServiceSelesai], [TipeServisBerkala], [CB], [CO], [MB], [MO] FROM [Process_Service] WHERE {0}; DELETE FROM [Process_Service] WHERE {0};"
''' <summary>
''' Returns no result set, so the reader that runs it yields no rows and Rows ends up empty.
''' </summary>
Private FProcess_ServiceT As String = "TRUNCATE TABLE [Process_Service];"
Private FProcess_ServiceU As String = "UPDATE [Process_Service] SET [KodeService] = @ppkKodeService, [KodePerintahKerja] = @pKodePerintahKerja, [KodeBus] = @pKodeBus, [KodeKaryawan] = @pKodeKaryawan, [KodeLokasi] = @pKodeLokasi, [TipeService] = @pTipeService, [Kilometer] = @pKilometer, [TanggalJamInspeksiMulai] = @pTanggalJamInspeksiMulai, [TanggalJamInspeksiSelesai] = @pTanggalJamInspeksiSelesai, [TanggalJamGudangMulai] = @pTanggalJamGudangMulai, [TanggalJamGudangSelesai] = @pTanggalJamGudangSelesai, [TanggalServis] = @pTanggalServis, [TanggalJamServiceMulai] = @pTanggalJamServiceMulai, [TanggalJamServiceSelesai] = @pTanggalJamServiceSelesai, [TipeServisBerkala] = @pTipeServisBerkala, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [KodeService] = @pkKodeService; SELECT [KodeService], [KodePerintahKerja], [KodeBus], [KodeKaryawan], [KodeLokasi], [TipeService], [Kilometer], [TanggalJamInspeksiMulai], [TanggalJamInspeksiSelesai], [TanggalJamGudangMulai], [TanggalJamGudangSelesai], [TanggalServis], [TanggalJamServiceMulai], [TanggalJamServiceSelesai], [TipeServisBerkala], [CB], [CO], [MB], [MO] FROM [Process_Service] WHERE [KodeService] = @ppkKodeService;"
''' <summary>
''' {0} is the filter used by both the leading SELECT and the UPDATE, and {1} is the raw SET list.
''' Because the SELECT comes first, the rows returned carry their values from before the update.
''' </summary>
Private FProcess_ServiceUF As String = "SELECT [KodeService], [KodePerintahKerja], [KodeBus], [KodeKaryawan], [KodeLokasi], [TipeService], [Kilometer], [TanggalJamInspeksiMulai], [TanggalJamInspeksiSelesai], [TanggalJamGudangMulai], [TanggalJamGudangSelesai], [TanggalServis], [TanggalJamServiceMulai], [TanggalJamServiceSelesai], [TipeServisBerkala], [CB], [CO], [MB], [MO] FROM [Process_Service] WHERE {0}; UPDATE [Process_Service] SET {1} WHERE {0};"


'kontruktor dengan parameter sting connection
Sub New(ByVal pConnectionString As String)
' Connection-string mode: SqlTransObj stays Nothing, so each SQL method opens and closes its own
' connection.
Me.ConnectionString = pConnectionString
End Sub
'kontruktor dengan parameter Sqltrans yang merupakan suatu transaksi
Sub New(ByRef pSqlTransaction As SqlTrans)
' Transaction mode keeps only the reference. No method here commits, rolls back or closes it, so
' the work stays part of whatever the SqlTrans owner later commits or rolls back.
Me.SqlTransObj = pSqlTransaction
End Sub

'Mengembalikan row pertama pada query.
Public ReadOnly Property Row As Process_ServiceRow
Get
' Indexes position 0 without a check, so read it only when RowCount is above zero. On an empty
' Rows list the List indexer raises ArgumentOutOfRangeException.
Return Rows(0)
End Get
End Property

'Mengembalikan jumlah baris pada query.
Public ReadOnly Property RowCount As Integer
Get
Return Rows.Count
End Get
End Property

'Mengembalikan hasil query dalam bentuk DataTable.
Public ReadOnly Property Process_ServiceDataTable As DataTable
Get
' Built fresh on each read of the property from the current Rows, so it reflects only the latest
' query and not the table itself.
Dim Dt As New DataTable("Process_Service")

    Dt.Columns.Add("KodeService", GetType(String))
    Dt.Columns.Add("KodePerintahKerja", GetType(String))
    Dt.Columns.Add("KodeBus", GetType(String))
    Dt.Columns.Add("KodeKaryawan", GetType(String))
    Dt.Columns.Add("KodeLokasi", GetType(String))
    Dt.Columns.Add("TipeService", GetType(String))
    Dt.Columns.Add("Kilometer", GetType(Integer))
    Dt.Columns.Add("TanggalJamInspeksiMulai", GetType(Date))
    Dt.Columns.Add("TanggalJamInspeksiSelesai", GetType(Date))
    Dt.Columns.Add("TanggalJamGudangMulai", GetType(Date))
    Dt.Columns.Add("TanggalJamGudangSelesai", GetType(Date))
    Dt.Columns.Add("TanggalServis", GetType(Date))
    Dt.Columns.Add("TanggalJamServiceMulai", GetType(Date))
    Dt.Columns.Add("TanggalJamServiceSelesai", GetType(Date))
    Dt.Columns.Add("TipeServisBerkala", GetType(String))
    Dt.Columns.Add("CB", GetType(String))
    ' CO and MO are typed Date while CB and MB are String, matching the DateTime and VarChar
    ' parameters that Insert and Update use for them.
    Dt.Columns.Add("CO", GetType(Date))
    Dt.Columns.Add("MB", GetType(String))
    Dt.Columns.Add("MO", GetType(Date))
    For Each Row As Process_ServiceRow In Rows
        ' DataRowCollection.Add with a value list fills columns by position, so this argument
        ' order must follow the order in which the columns were added above.
        Dt.Rows.Add(Row.KodeService, Row.KodePerintahKerja, Row.KodeBus, Row.KodeKaryawan, Row.KodeLokasi, Row.TipeService, Row.Kilometer, Row.TanggalJamInspeksiMulai, Row.TanggalJamInspeksiSelesai, Row.TanggalJamGudangMulai, Row.TanggalJamGudangSelesai, Row.TanggalServis, Row.TanggalJamServiceMulai, Row.TanggalJamServiceSelesai, Row.TipeServisBerkala, Row.CB, Row.CO, Row.MB, Row.MO)
    Next
    ' PrepareNewColName runs first so SubColNameList holds the full set of pairs, such as
    ' TanggalJamInspeksiMulai with Tanggal Jam Inspeksi Mulai, when it is passed to
    ' Common.ReplaceColumnName with the table.
    PrepareNewColName()
    Return Common.ReplaceColumnName(Dt, SubColNameList)
End Get
End Property

Public Sub PrepareNewColName()
    ' Cleared first so that repeated calls, one per read of Process_ServiceDataTable, do not pile
    ' up duplicate pairs.
    SubColNameList.Clear()
    SubColNameList.Add(New SubsColName("KodeService", "Kode Service"))
    SubColNameList.Add(New SubsColName("KodePerintahKerja", "Kode Perintah Kerja"))
    SubColNameList.Add(New SubsColName("KodeBus", "Kode Bus"))
    SubColNameList.Add(New SubsColName("KodeKaryawan", "Kode Karyawan"))
    SubColNameList.Add(New SubsColName("KodeLokasi", "Kode Lokasi"))
    SubColNameList.Add(New SubsColName("TipeService", "Tipe Service"))
    SubColNameList.Add(New SubsColName("Kilometer", "Kilometer"))
    SubColNameList.Add(New SubsColName("TanggalJamInspeksiMulai", "Tanggal Jam Inspeksi Mulai"))
    SubColNameList.Add(New SubsColName("TanggalJamInspeksiSelesai", "Tanggal Jam Inspeksi Selesai"))
    SubColNameList.Add(New SubsColName("TanggalJamGudangMulai", "Tanggal Jam Gudang Mulai"))
    SubColNameList.Add(New SubsColName("TanggalJamGudangSelesai", "Tanggal Jam Gudang Selesai"))
    SubColNameList.Add(New SubsColName("TanggalServis", "Tanggal Servis"))
    SubColNameList.Add(New SubsColName("TanggalJamServiceMulai", "Tanggal Jam Service Mulai"))
    SubColNameList.Add(New SubsColName("TanggalJamServiceSelesai", "Tanggal Jam Service Selesai"))
    SubColNameList.Add(New SubsColName("TipeServisBerkala", "Tipe Servis Berkala"))
    SubColNameList.Add(New SubsColName("CB", "C B"))
    SubColNameList.Add(New SubsColName("CO", "C O"))
    SubColNameList.Add(New SubsColName("MB", "M B"))
    SubColNameList.Add(New SubsColName("MO", "M O"))
End Sub


' Fungsi-fungsi pada Class Process_Service
' ----------------------------------------------

' 1. Public Function GetData() : Mengambil semua baris
Public Function GetData() As ExecutionResult
    ' Reads the whole table into Rows. The other query methods repeat the same pattern. They
    ' prepare either a private command or the transaction's shared command and run it inside Try.
    ' The reader goes to AssignResult, then any private connection is closed.
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    Dim Ret As New ExecutionResult

    ' Connection-string mode builds a throwaway command and opens its connection before the Try. A
    ' failure while opening is therefore not turned into a FAILED result here; it reaches the
    ' caller as an exception.
    If SqlTransObj Is Nothing Then
        Cmd = New SqlCommand
        Cmd.Connection = New SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        ' Common.CommandTimeout sets the limit, in seconds, for how long the command may run
        ' before SqlClient stops it.
        Cmd.CommandTimeout = Common.CommandTimeout
        Cmd.CommandText = FProcess_ServiceSA
        Cmd.Connection.Open()
    Else
        ' Transaction mode reuses the shared SqlCmd, so its CommandText, timeout and parameters
        ' are overwritten by whichever method ran on it last.
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        SqlTransObj.SqlCmd.CommandText = FProcess_ServiceSA
    End If

    Try
        If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            ' Removes parameters left on the shared command by an earlier keyed call; this
            ' statement takes none.
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader
        End If

        ' AssignResult empties and refills Rows and reports whether at least one record came back.
        Ret.IsHasResult = AssignResult(Dr)

        ' SQL Server allows one open reader per connection unless MARS is on, so the reader is
        ' closed here before another call reuses the connection.
        Dr.Close()
        Dr = Nothing

        ' An empty table is not a failure: zero rows gives EMPTY, and one or more gives SUCCESS.
        If Rows.Count = 0 Then Ret.Result = RESULTTYPE.EMPTY Else Ret.Result = RESULTTYPE.SUCCESS

    Catch Ex As Exception
        ' On any error inside the Try, the reader is closed if it was opened. The message is then
        ' returned in the result instead of being thrown.
        If Dr IsNot Nothing Then Dr.Close()
        Ret.MessageException = Ex.Message
        Ret.Result = RESULTTYPE.FAILED
    End Try

    ' Only the private connection is closed and its command disposed. In transaction mode the
    ' shared command and connection stay open for the next call.
    If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
    LastExecutionResult = Ret
    Return Ret
End Function

' 2. Public Function GetDataByKey(...) : Mengambil satu baris data berdasarkan indeks
Public Function GetDataByKey(ByVal pKodeService As String) As ExecutionResult
    ' Looks up the record whose KodeService equals the given key. Rows ends up holding that record
    ' or nothing, and Result is SUCCESS or EMPTY to match.
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    Dim Ret As New ExecutionResult

    If SqlTransObj Is Nothing Then
        Cmd = New SqlCommand
        Cmd.Connection = New SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = Common.CommandTimeout
        Cmd.CommandText = FProcess_ServiceSK
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        SqlTransObj.SqlCmd.CommandText = FProcess_ServiceSK
    End If

    Try
        If SqlTransObj Is Nothing Then
            ' The key is sent as a VarChar at parameter position 0, matching @pKodeService in the
            ' lookup text.
            Cmd.Parameters.Add("@pKodeService", SqlDbType.VarChar)
            Cmd.Parameters(0).Value = pKodeService
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeService", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(0).Value = pKodeService
            Dr = SqlTransObj.SqlCmd.ExecuteReader
        End If

        Ret.IsHasResult = AssignResult(Dr)

        Dr.Close()
        Dr = Nothing

        If Rows.Count = 0 Then Ret.Result = RESULTTYPE.EMPTY Else Ret.Result = RESULTTYPE.SUCCESS

    Catch Ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Ret.MessageException = Ex.Message
        Ret.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
    LastExecutionResult = Ret
    Return Ret
End Function

' 3. Public Function GetDataFilter(...) : Mengambil data berdasar filter ...
Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
    ' Fills Rows with the records matching a WHERE condition written by the caller. For example,
    ' Filter "KodeBus = 'B01'" gives "... FROM [Process_Service] WHERE KodeBus = 'B01';". The
    ' filter is T-SQL text, so string values inside it need their own quotes.
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    Dim Ret As New ExecutionResult

    If SqlTransObj Is Nothing Then
        Cmd = New SqlCommand
        Cmd.Connection = New SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = Common.CommandTimeout
        Cmd.CommandText = String.Format(FProcess_ServiceSAF, Filter)
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_ServiceSAF, Filter)
    End If

    Try
        If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            ' No parameters apply to a filtered query, so the shared command's old ones are
            ' removed.
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader
        End If

        Ret.IsHasResult = AssignResult(Dr)

        Dr.Close()
        Dr = Nothing

        If Rows.Count = 0 Then Ret.Result = RESULTTYPE.EMPTY Else Ret.Result = RESULTTYPE.SUCCESS

    Catch Ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Ret.MessageException = Ex.Message
        Ret.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
    LastExecutionResult = Ret
    Return Ret
End Function

' 3.1. Public Function GetDataFilterTopN(...) : Mengambil data berdasar filter ...
Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
    ' Works like GetDataFilter but caps the result at NumberOfRows records. Filter "TipeService =
    ' 'X'" with 5 becomes "SELECT TOP 5 ... WHERE TipeService = 'X';". No ORDER BY is added, so
    ' unless the filter text appends one, the server decides which five come back.
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    Dim Ret As New ExecutionResult


    If SqlTransObj Is Nothing Then
        Cmd = New SqlCommand
        Cmd.Connection = New SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = Common.CommandTimeout
        Cmd.CommandText = String.Format(FProcess_ServiceSAFTOPN, Filter, NumberOfRows)
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_ServiceSAFTOPN, Filter, NumberOfRows)
    End If

    Try
        If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader
        End If

        Ret.IsHasResult = AssignResult(Dr)

        Dr.Close()
        Dr = Nothing

        If Rows.Count = 0 Then Ret.Result = RESULTTYPE.EMPTY Else Ret.Result = RESULTTYPE.SUCCESS

    Catch Ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Ret.MessageException = Ex.Message
        Ret.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
    LastExecutionResult = Ret
    Return Ret
End Function

' 4. Public Function Insert(...) : Menyisipkan data
Public Function Insert(ByVal pKodeService As Object, ByVal pKodePerintahKerja As Object, ByVal pKodeBus As Object, ByVal pKodeKaryawan As Object, ByVal pKodeLokasi As Object, ByVal pTipeService As Object, ByVal pKilometer As Object, ByVal pTanggalJamInspeksiMulai As Object, ByVal pTanggalJamInspeksiSelesai As Object, ByVal pTanggalJamGudangMulai As Object, ByVal pTanggalJamGudangSelesai As Object, ByVal pTanggalServis As Object, ByVal pTanggalJamServiceMulai As Object, ByVal pTanggalJamServiceSelesai As Object, ByVal pTipeServisBerkala As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
    ' Inserts one record from nineteen values given in table column order and reads it back into
    ' Rows. The arguments are Object so that any of them can be Nothing, which is stored as NULL.
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    Dim Ret As New ExecutionResult


    If SqlTransObj Is Nothing Then
        Cmd = New SqlCommand
        Cmd.Connection = New SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = Common.CommandTimeout
        Cmd.CommandText = FProcess_ServiceI
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        SqlTransObj.SqlCmd.CommandText = FProcess_ServiceI
    End If

    Try
        If SqlTransObj Is Nothing Then
            Cmd.Parameters.Add("@pKodeService", SqlDbType.VarChar)
	            ' IIf maps Nothing to DBNull.Value, which ADO.NET sends as SQL NULL. The parameter
	            ' positions 0 to 18 follow the order of the Add calls, so a new column needs its
	            ' Add and its index changed together.
	            Cmd.Parameters(0).Value = IIf(pKodeService Is Nothing, DBNull.Value, pKodeService)
            Cmd.Parameters.Add("@pKodePerintahKerja", SqlDbType.VarChar)
	            Cmd.Parameters(1).Value = IIf(pKodePerintahKerja Is Nothing, DBNull.Value, pKodePerintahKerja)
            Cmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
	            Cmd.Parameters(2).Value = IIf(pKodeBus Is Nothing, DBNull.Value, pKodeBus)
            Cmd.Parameters.Add("@pKodeKaryawan", SqlDbType.VarChar)
	            Cmd.Parameters(3).Value = IIf(pKodeKaryawan Is Nothing, DBNull.Value, pKodeKaryawan)
            Cmd.Parameters.Add("@pKodeLokasi", SqlDbType.VarChar)
	            Cmd.Parameters(4).Value = IIf(pKodeLokasi Is Nothing, DBNull.Value, pKodeLokasi)
            Cmd.Parameters.Add("@pTipeService", SqlDbType.VarChar)
	            Cmd.Parameters(5).Value = IIf(pTipeService Is Nothing, DBNull.Value, pTipeService)
            ' Kilometer is the one Int parameter; the rest are VarChar or DateTime. Under Option
            ' Strict Off any Object reaches the parameter, and a value that cannot convert fails
            ' when the command runs and is caught below as FAILED.
            Cmd.Parameters.Add("@pKilometer", SqlDbType.Int)
	            Cmd.Parameters(6).Value = IIf(pKilometer Is Nothing, DBNull.Value, pKilometer)
            Cmd.Parameters.Add("@pTanggalJamInspeksiMulai", SqlDbType.DateTime)
	            Cmd.Parameters(7).Value = IIf(pTanggalJamInspeksiMulai Is Nothing, DBNull.Value, pTanggalJamInspeksiMulai)
            Cmd.Parameters.Add("@pTanggalJamInspeksiSelesai", SqlDbType.DateTime)
	            Cmd.Parameters(8).Value = IIf(pTanggalJamInspeksiSelesai Is Nothing, DBNull.Value, pTanggalJamInspeksiSelesai)
            Cmd.Parameters.Add("@pTanggalJamGudangMulai", SqlDbType.DateTime)
	            Cmd.Parameters(9).Value = IIf(pTanggalJamGudangMulai Is Nothing, DBNull.Value, pTanggalJamGudangMulai)
            Cmd.Parameters.Add("@pTanggalJamGudangSelesai", SqlDbType.DateTime)
	            Cmd.Parameters(10).Value = IIf(pTanggalJamGudangSelesai Is Nothing, DBNull.Value, pTanggalJamGudangSelesai)
            Cmd.Parameters.Add("@pTanggalServis", SqlDbType.DateTime)
	            Cmd.Parameters(11).Value = IIf(pTanggalServis Is Nothing, DBNull.Value, pTanggalServis)
            Cmd.Parameters.Add("@pTanggalJamServiceMulai", SqlDbType.DateTime)
	            Cmd.Parameters(12).Value = IIf(pTanggalJamServiceMulai Is Nothing, DBNull.Value, pTanggalJamServiceMulai)
            Cmd.Parameters.Add("@pTanggalJamServiceSelesai", SqlDbType.DateTime)
	            Cmd.Parameters(13).Value = IIf(pTanggalJamServiceSelesai Is Nothing, DBNull.Value, pTanggalJamServiceSelesai)
            Cmd.Parameters.Add("@pTipeServisBerkala", SqlDbType.VarChar)
	            Cmd.Parameters(14).Value = IIf(pTipeServisBerkala Is Nothing, DBNull.Value, pTipeServisBerkala)
            Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
	            Cmd.Parameters(15).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
            Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
	            Cmd.Parameters(16).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
            Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
	            Cmd.Parameters(17).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
            Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
	            Cmd.Parameters(18).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            ' Transaction mode clears any parameters left from an earlier call, then adds the same
            ' nineteen parameters to the shared command.
            SqlTransObj.SqlCmd.Parameters.Clear()
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeService", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeService Is Nothing, DBNull.Value, pKodeService)
            SqlTransObj.SqlCmd.Parameters.Add("@pKodePerintahKerja", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodePerintahKerja Is Nothing, DBNull.Value, pKodePerintahKerja)
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodeBus Is Nothing, DBNull.Value, pKodeBus)
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeKaryawan", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pKodeKaryawan Is Nothing, DBNull.Value, pKodeKaryawan)
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeLokasi", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pKodeLokasi Is Nothing, DBNull.Value, pKodeLokasi)
            SqlTransObj.SqlCmd.Parameters.Add("@pTipeService", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pTipeService Is Nothing, DBNull.Value, pTipeService)
            SqlTransObj.SqlCmd.Parameters.Add("@pKilometer", SqlDbType.Int)
            SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pKilometer Is Nothing, DBNull.Value, pKilometer)
            SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamInspeksiMulai", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pTanggalJamInspeksiMulai Is Nothing, DBNull.Value, pTanggalJamInspeksiMulai)
            SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamInspeksiSelesai", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pTanggalJamInspeksiSelesai Is Nothing, DBNull.Value, pTanggalJamInspeksiSelesai)
            SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamGudangMulai", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pTanggalJamGudangMulai Is Nothing, DBNull.Value, pTanggalJamGudangMulai)
            SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamGudangSelesai", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pTanggalJamGudangSelesai Is Nothing, DBNull.Value, pTanggalJamGudangSelesai)
            SqlTransObj.SqlCmd.Parameters.Add("@pTanggalServis", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pTanggalServis Is Nothing, DBNull.Value, pTanggalServis)
            SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamServiceMulai", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pTanggalJamServiceMulai Is Nothing, DBNull.Value, pTanggalJamServiceMulai)
            SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamServiceSelesai", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pTanggalJamServiceSelesai Is Nothing, DBNull.Value, pTanggalJamServiceSelesai)
            SqlTransObj.SqlCmd.Parameters.Add("@pTipeServisBerkala", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pTipeServisBerkala Is Nothing, DBNull.Value, pTipeServisBerkala)
            SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
            SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
            SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
            SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
            SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
            Dr = SqlTransObj.SqlCmd.ExecuteReader
        End If

        ' The batch's trailing SELECT returns the inserted record, so IsHasResult is True when the
        ' record could be read back by its key.
        Ret.IsHasResult = AssignResult(Dr)

        Dr.Close()
        Dr = Nothing

        ' Reaching this line means the batch ran without error, so the result is SUCCESS; Insert
        ' does not set EMPTY.
        Ret.Result = RESULTTYPE.SUCCESS

    Catch Ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Ret.MessageException = Ex.Message
        Ret.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
    LastExecutionResult = Ret
    Return Ret
End Function

' 5. Public Function DeleteByKey(...) : Menghapus data berdasarkan indeks
Public Function DeleteByKey(ByVal pKodeService As String) As ExecutionResult
    ' Deletes the record with the given key and leaves a copy of it in Rows. A key that matches
    ' nothing still ends with SUCCESS, an empty Rows and IsHasResult False.
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    Dim Ret As New ExecutionResult


    If SqlTransObj Is Nothing Then
        Cmd = New SqlCommand
        Cmd.Connection = New SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = Common.CommandTimeout
        Cmd.CommandText = FProcess_ServiceD
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        SqlTransObj.SqlCmd.CommandText = FProcess_ServiceD
    End If

    Try
        If SqlTransObj Is Nothing Then
            Cmd.Parameters.Add("@pKodeService", SqlDbType.VarChar)
            Cmd.Parameters(0).Value = pKodeService
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeService", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(0).Value = pKodeService
            Dr = SqlTransObj.SqlCmd.ExecuteReader
        End If

        Ret.IsHasResult = AssignResult(Dr)

        Dr.Close()
        Dr = Nothing

        Ret.Result = RESULTTYPE.SUCCESS

    Catch Ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Ret.MessageException = Ex.Message
        Ret.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
    LastExecutionResult = Ret
    Return Ret
End Function

' 5.1. Public Function DeleteFilter(...) : Menghapus data berdasarkan filter ...
Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult

    ' Deletes the records matching the filter after reading them into Rows, so the caller can see
    ' what was removed. For a filter that matched three records, RowCount afterwards is 3.
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    Dim Ret As New ExecutionResult

    If SqlTransObj Is Nothing Then
        Cmd = New SqlCommand
        Cmd.Connection = New SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = Common.CommandTimeout
        ' String.Format puts Filter into both {0} slots of the template, so the SELECT and the
        ' DELETE use the same condition.
        Cmd.CommandText = String.Format(FProcess_ServiceDF, Filter)
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_ServiceDF, Filter)
    End If

    Try
        If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader
        End If

        Ret.IsHasResult = AssignResult(Dr)

        Dr.Close()
        Dr = Nothing

        Ret.Result = RESULTTYPE.SUCCESS

    Catch Ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Ret.MessageException = Ex.Message
        Ret.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
    LastExecutionResult = Ret
    Return Ret
End Function

' 6. Public Function Truncate() : Mengosongkan tabel
Public Function Truncate() As ExecutionResult

    ' Empties the whole table with TRUNCATE TABLE. The statement returns no rows, so Rows is
    ' cleared and IsHasResult is False even when the call succeeds.
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    Dim Ret As New ExecutionResult

    If SqlTransObj Is Nothing Then
        Cmd = New SqlCommand
        Cmd.Connection = New SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = Common.CommandTimeout
        Cmd.CommandText = FProcess_ServiceT
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        SqlTransObj.SqlCmd.CommandText = FProcess_ServiceT
    End If

    Try
        If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader
        End If

        Ret.IsHasResult = AssignResult(Dr)

        Dr.Close()
        Dr = Nothing

        Ret.Result = RESULTTYPE.SUCCESS

    Catch Ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Ret.MessageException = Ex.Message
        Ret.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
    LastExecutionResult = Ret
    Return Ret
End Function

' 7. Public Function BeginUpdate(...) : Menandai awal update dan memuat record terkait ke UpdateRow.
Public Function BeginUpdate(ByVal pKodeService As String) As ExecutionResult
    ' The key is recorded before the query runs, so Update will aim at it even if the lookup below
    ' fails or finds no record.
    pkKodeService = pKodeService
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    Dim Ret As New ExecutionResult


    If SqlTransObj Is Nothing Then
        Cmd = New SqlCommand
        Cmd.Connection = New SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = Common.CommandTimeout
        Cmd.CommandText = FProcess_ServiceSK
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        SqlTransObj.SqlCmd.CommandText = FProcess_ServiceSK
    End If

    Try
        If SqlTransObj Is Nothing Then
            Cmd.Parameters.Add("@pKodeService", SqlDbType.VarChar)
            Cmd.Parameters(0).Value = pKodeService
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            SqlTransObj.SqlCmd.Parameters.Add("@pKodeService", SqlDbType.VarChar)
            SqlTransObj.SqlCmd.Parameters(0).Value = pKodeService
            Dr = SqlTransObj.SqlCmd.ExecuteReader
        End If
        ' Unlike the other queries, this one does not go through AssignResult: Rows is emptied and
        ' the record goes into UpdateRow instead.
        Rows.Clear()
        ' A new row object is created each time, so any edits made after an earlier BeginUpdate
        ' are discarded. If no record matches, UpdateRow keeps this new object's default field
        ' values.
        UpdateRow = New Process_ServiceRow
        ' Stays EMPTY unless the loop below reads a record, which switches it to SUCCESS.
        Ret.Result = RESULTTYPE.EMPTY
        While Dr.Read()

            ' KodeService is read without a null check because the lookup matched it with =, which
            ' a NULL column never satisfies.
            UpdateRow.KodeService = Dr(0)
            ' IIf evaluates both of its branches, so Dr(1) is read even when the column is NULL.
            ' The reader returns DBNull there without raising, and the IsDBNull test then picks
            ' Nothing.
            UpdateRow.KodePerintahKerja = IIf(Dr.IsDBNull(1) = True, Nothing, Dr(1))
            UpdateRow.KodeBus = IIf(Dr.IsDBNull(2) = True, Nothing, Dr(2))
            UpdateRow.KodeKaryawan = IIf(Dr.IsDBNull(3) = True, Nothing, Dr(3))
            UpdateRow.KodeLokasi = IIf(Dr.IsDBNull(4) = True, Nothing, Dr(4))
            UpdateRow.TipeService = IIf(Dr.IsDBNull(5) = True, Nothing, Dr(5))
            ' A NULL Kilometer becomes 0 rather than Nothing. A missing reading then looks like a
            ' reading of 0, and Update writes 0 back to the column.
            If Dr.IsDBNull(6) Then
            UpdateRow.Kilometer = 0
            Else
            UpdateRow.Kilometer = Dr(6)
            End If
            UpdateRow.TanggalJamInspeksiMulai = IIf(Dr.IsDBNull(7) = True, Nothing, Dr(7))
            UpdateRow.TanggalJamInspeksiSelesai = IIf(Dr.IsDBNull(8) = True, Nothing, Dr(8))
            UpdateRow.TanggalJamGudangMulai = IIf(Dr.IsDBNull(9) = True, Nothing, Dr(9))
            UpdateRow.TanggalJamGudangSelesai = IIf(Dr.IsDBNull(10) = True, Nothing, Dr(10))
            UpdateRow.TanggalServis = IIf(Dr.IsDBNull(11) = True, Nothing, Dr(11))
            UpdateRow.TanggalJamServiceMulai = IIf(Dr.IsDBNull(12) = True, Nothing, Dr(12))
            UpdateRow.TanggalJamServiceSelesai = IIf(Dr.IsDBNull(13) = True, Nothing, Dr(13))
            UpdateRow.TipeServisBerkala = IIf(Dr.IsDBNull(14) = True, Nothing, Dr(14))
            UpdateRow.CB = IIf(Dr.IsDBNull(15) = True, Nothing, Dr(15))
            UpdateRow.CO = IIf(Dr.IsDBNull(16) = True, Nothing, Dr(16))
            UpdateRow.MB = IIf(Dr.IsDBNull(17) = True, Nothing, Dr(17))
            UpdateRow.MO = IIf(Dr.IsDBNull(18) = True, Nothing, Dr(18))
            Ret.Result = RESULTTYPE.SUCCESS
        End While

        Dr.Close()
        Dr = Nothing

    Catch Ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Ret.MessageException = Ex.Message
        Ret.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
    LastExecutionResult = Ret
    Return Ret
End Function

' 8. Public Function Update() : Penyimpanan data hasil update
Public Function Update() As ExecutionResult
' A VB String compared with = Nothing also matches "". An unset key and an empty key both return
' at once with a new ExecutionResult, without touching the database or LastExecutionResult.
If pkKodeService = Nothing Then Return New ExecutionResult
Dim Ret As New ExecutionResult
Dim Cmd As SqlCommand = Nothing
Dim Dr As SqlDataReader = Nothing

If SqlTransObj Is Nothing Then
  Cmd = New SqlCommand

  Cmd.Connection = New SqlConnection(ConnectionString)
  Cmd.CommandType = CommandType.Text
  Cmd.CommandTimeout = Common.CommandTimeout
  Cmd.CommandText = FProcess_ServiceU

  Cmd.Connection.Open()
Else
  SqlTransObj.SqlCmd.CommandType = CommandType.Text
  SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
  SqlTransObj.SqlCmd.CommandText = FProcess_ServiceU
End If

Try
    If SqlTransObj Is Nothing Then
        ' Connection-string mode first reloads the record by its stored key through GetDataByKey,
        ' on a separate connection. That call refills Rows and sets LastExecutionResult, and both
        ' are overwritten again further down.
        GetDataByKey(pkKodeService)
        ' Positions matter here: 0 is the old key for the WHERE clause, 1 is the new key from
        ' UpdateRow, and 2 to 19 are the other eighteen columns in table order.
        Cmd.Parameters.Add("@pkKodeService", SqlDbType.VarChar)
	Cmd.Parameters(0).Value = pkKodeService
        Cmd.Parameters.Add("@ppkKodeService", SqlDbType.VarChar)
	Cmd.Parameters(1).Value = UpdateRow.KodeService
        Cmd.Parameters.Add("@pKodePerintahKerja", SqlDbType.VarChar)
	Cmd.Parameters(2).Value = IIf(UpdateRow.KodePerintahKerja Is Nothing, DBNull.Value, UpdateRow.KodePerintahKerja)
        Cmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
	Cmd.Parameters(3).Value = IIf(UpdateRow.KodeBus Is Nothing, DBNull.Value, UpdateRow.KodeBus)
        Cmd.Parameters.Add("@pKodeKaryawan", SqlDbType.VarChar)
	Cmd.Parameters(4).Value = IIf(UpdateRow.KodeKaryawan Is Nothing, DBNull.Value, UpdateRow.KodeKaryawan)
        Cmd.Parameters.Add("@pKodeLokasi", SqlDbType.VarChar)
	Cmd.Parameters(5).Value = IIf(UpdateRow.KodeLokasi Is Nothing, DBNull.Value, UpdateRow.KodeLokasi)
        Cmd.Parameters.Add("@pTipeService", SqlDbType.VarChar)
	Cmd.Parameters(6).Value = IIf(UpdateRow.TipeService Is Nothing, DBNull.Value, UpdateRow.TipeService)
        Cmd.Parameters.Add("@pKilometer", SqlDbType.Int)
	Cmd.Parameters(7).Value = IIf(UpdateRow.Kilometer Is Nothing, DBNull.Value, UpdateRow.Kilometer)
        Cmd.Parameters.Add("@pTanggalJamInspeksiMulai", SqlDbType.DateTime)
	Cmd.Parameters(8).Value = IIf(UpdateRow.TanggalJamInspeksiMulai Is Nothing, DBNull.Value, UpdateRow.TanggalJamInspeksiMulai)
        Cmd.Parameters.Add("@pTanggalJamInspeksiSelesai", SqlDbType.DateTime)
	Cmd.Parameters(9).Value = IIf(UpdateRow.TanggalJamInspeksiSelesai Is Nothing, DBNull.Value, UpdateRow.TanggalJamInspeksiSelesai)
        Cmd.Parameters.Add("@pTanggalJamGudangMulai", SqlDbType.DateTime)
	Cmd.Parameters(10).Value = IIf(UpdateRow.TanggalJamGudangMulai Is Nothing, DBNull.Value, UpdateRow.TanggalJamGudangMulai)
        Cmd.Parameters.Add("@pTanggalJamGudangSelesai", SqlDbType.DateTime)
	Cmd.Parameters(11).Value = IIf(UpdateRow.TanggalJamGudangSelesai Is Nothing, DBNull.Value, UpdateRow.TanggalJamGudangSelesai)
        Cmd.Parameters.Add("@pTanggalServis", SqlDbType.DateTime)
	Cmd.Parameters(12).Value = IIf(UpdateRow.TanggalServis Is Nothing, DBNull.Value, UpdateRow.TanggalServis)
        Cmd.Parameters.Add("@pTanggalJamServiceMulai", SqlDbType.DateTime)
	Cmd.Parameters(13).Value = IIf(UpdateRow.TanggalJamServiceMulai Is Nothing, DBNull.Value, UpdateRow.TanggalJamServiceMulai)
        Cmd.Parameters.Add("@pTanggalJamServiceSelesai", SqlDbType.DateTime)
	Cmd.Parameters(14).Value = IIf(UpdateRow.TanggalJamServiceSelesai Is Nothing, DBNull.Value, UpdateRow.TanggalJamServiceSelesai)
        Cmd.Parameters.Add("@pTipeServisBerkala", SqlDbType.VarChar)
	Cmd.Parameters(15).Value = IIf(UpdateRow.TipeServisBerkala Is Nothing, DBNull.Value, UpdateRow.TipeServisBerkala)
        Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
	Cmd.Parameters(16).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
        Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
	Cmd.Parameters(17).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
        Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
	Cmd.Parameters(18).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
        Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
	Cmd.Parameters(19).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
        Dr = Cmd.ExecuteReader(CommandBehaviour)
    Else

        ' Clears the shared command's earlier parameters before the twenty that the UPDATE batch
        ' needs are added.
        SqlTransObj.SqlCmd.Parameters.Clear()


        SqlTransObj.SqlCmd.Parameters.Add("@pkKodeService", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeService
        SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeService", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeService
        SqlTransObj.SqlCmd.Parameters.Add("@pKodePerintahKerja", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.KodePerintahKerja Is Nothing, DBNull.Value, UpdateRow.KodePerintahKerja)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.KodeBus Is Nothing, DBNull.Value, UpdateRow.KodeBus)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeKaryawan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.KodeKaryawan Is Nothing, DBNull.Value, UpdateRow.KodeKaryawan)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeLokasi", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.KodeLokasi Is Nothing, DBNull.Value, UpdateRow.KodeLokasi)
        SqlTransObj.SqlCmd.Parameters.Add("@pTipeService", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.TipeService Is Nothing, DBNull.Value, UpdateRow.TipeService)
        SqlTransObj.SqlCmd.Parameters.Add("@pKilometer", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Kilometer Is Nothing, DBNull.Value, UpdateRow.Kilometer)
        SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamInspeksiMulai", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.TanggalJamInspeksiMulai Is Nothing, DBNull.Value, UpdateRow.TanggalJamInspeksiMulai)
        SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamInspeksiSelesai", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.TanggalJamInspeksiSelesai Is Nothing, DBNull.Value, UpdateRow.TanggalJamInspeksiSelesai)
        SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamGudangMulai", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.TanggalJamGudangMulai Is Nothing, DBNull.Value, UpdateRow.TanggalJamGudangMulai)
        SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamGudangSelesai", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.TanggalJamGudangSelesai Is Nothing, DBNull.Value, UpdateRow.TanggalJamGudangSelesai)
        SqlTransObj.SqlCmd.Parameters.Add("@pTanggalServis", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.TanggalServis Is Nothing, DBNull.Value, UpdateRow.TanggalServis)
        SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamServiceMulai", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.TanggalJamServiceMulai Is Nothing, DBNull.Value, UpdateRow.TanggalJamServiceMulai)
        SqlTransObj.SqlCmd.Parameters.Add("@pTanggalJamServiceSelesai", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.TanggalJamServiceSelesai Is Nothing, DBNull.Value, UpdateRow.TanggalJamServiceSelesai)
        SqlTransObj.SqlCmd.Parameters.Add("@pTipeServisBerkala", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(15).Value = IIf(UpdateRow.TipeServisBerkala Is Nothing, DBNull.Value, UpdateRow.TipeServisBerkala)
        SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
        SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(17).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
        SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(18).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
        SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(19).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
        Dr = SqlTransObj.SqlCmd.ExecuteReader
    End If

    ' The trailing SELECT finds the record by its new key. For example, BeginUpdate("S1") with
    ' UpdateRow.KodeService changed to "S2" updates WHERE KodeService = 'S1'. It then reads the
    ' record now keyed 'S2' into Rows.
    Ret.IsHasResult = AssignResult(Dr)

    Dr.Close()
    Dr = Nothing
    ' Moving the stored key to the new value keeps a following Update aimed at the same record; in
    ' the example above, pkKodeService goes from S1 to S2.
    pkKodeService = UpdateRow.KodeService

    ' SUCCESS means the batch ran. An UPDATE that matched no record is still SUCCESS, with
    ' IsHasResult showing whether any record now has the new key.
    Ret.Result = RESULTTYPE.SUCCESS

Catch Ex As Exception
    If Dr IsNot Nothing Then Dr.Close()
    Ret.MessageException = Ex.Message
    Ret.Result = RESULTTYPE.FAILED
End Try

    If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
    LastExecutionResult = Ret
    Return Ret
End Function

' 8.1. Public Function UpdateFilter(...) : Penyimpanan data hasil update berdasar filter ...
Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult

    ' Applies a SET list written by the caller to every record matching the filter. For example,
    ' Filter "KodeBus = 'B01'" with SetValues "[KodeLokasi] = 'L2'". Both strings are placed into
    ' the SQL text as given.
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing
    Dim Ret As New ExecutionResult

    If SqlTransObj Is Nothing Then
        Cmd = New SqlCommand
        Cmd.Connection = New SqlConnection(ConnectionString)
        Cmd.CommandType = CommandType.Text
        Cmd.CommandTimeout = Common.CommandTimeout
        Cmd.CommandText = String.Format(FProcess_ServiceUF, Filter, SetValues)
        Cmd.Connection.Open()
    Else
        SqlTransObj.SqlCmd.CommandType = CommandType.Text
        SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_ServiceUF, Filter, SetValues)
    End If

    Try
        If SqlTransObj Is Nothing Then
            Dr = Cmd.ExecuteReader(CommandBehaviour)
        Else
            SqlTransObj.SqlCmd.Parameters.Clear()
            Dr = SqlTransObj.SqlCmd.ExecuteReader
        End If

        ' Rows receives the records as they were before the update, because the SELECT comes
        ' before the UPDATE in the batch.
        Ret.IsHasResult = AssignResult(Dr)

        Dr.Close()
        Dr = Nothing

        Ret.Result = RESULTTYPE.SUCCESS

    Catch Ex As Exception
        If Dr IsNot Nothing Then Dr.Close()
        Ret.MessageException = Ex.Message
        Ret.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
    LastExecutionResult = Ret
    Return Ret
End Function

' 9. Public Function BulkInsert() : Menyisipkan data dalam jumlah banyak
Public Function BulkInsert() As ExecutionResult
' Sends every row staged in InsertRow to the table in one SqlBulkCopy operation rather than one
' INSERT per row. Rows is not touched. On an error the message is returned and InsertRow keeps its
' contents.
Dim Ret As New ExecutionResult

Try
    Dim Dt As New DataTable("Process_Service")

    ' Columns are added by name only, so each one defaults to String. SqlBulkCopy converts the
    ' values to the destination column types as it writes.
    Dt.Columns.Add("KodeService")
    Dt.Columns.Add("KodePerintahKerja")
    Dt.Columns.Add("KodeBus")
    Dt.Columns.Add("KodeKaryawan")
    Dt.Columns.Add("KodeLokasi")
    Dt.Columns.Add("TipeService")
    Dt.Columns.Add("Kilometer")
    Dt.Columns.Add("TanggalJamInspeksiMulai")
    Dt.Columns.Add("TanggalJamInspeksiSelesai")
    Dt.Columns.Add("TanggalJamGudangMulai")
    Dt.Columns.Add("TanggalJamGudangSelesai")
    Dt.Columns.Add("TanggalServis")
    Dt.Columns.Add("TanggalJamServiceMulai")
    Dt.Columns.Add("TanggalJamServiceSelesai")
    Dt.Columns.Add("TipeServisBerkala")
    Dt.Columns.Add("CB")
    Dt.Columns.Add("CO")
    Dt.Columns.Add("MB")
    Dt.Columns.Add("MO")

    For Each Row As Process_ServiceRow In InsertRow
        ' RowArray must yield the nineteen values in this same column order, because SqlBulkCopy
        ' without column mappings matches source and destination columns by position.
        Dt.Rows.Add(Row.RowArray)
    Next

    If SqlTransObj Is Nothing Then
        ' Connection-string mode opens its own connection, which the Using block closes when the
        ' copy ends or fails.
        Using SqlConn As New SqlConnection(ConnectionString)
            SqlConn.Open()

            Using BlkCopy As New SqlBulkCopy(SqlConn)
                BlkCopy.DestinationTableName = "Process_Service"
                BlkCopy.WriteToServer(Dt)
            End Using

            Dt.Dispose()
            Ret.Result = RESULTTYPE.SUCCESS
        End Using
    Else
        ' Transaction mode passes the SqlTrans connection and transaction to SqlBulkCopy, so the
        ' copied rows commit or roll back with the rest of that transaction.
        Using BlkCopy As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
            BlkCopy.DestinationTableName = "Process_Service"
            BlkCopy.WriteToServer(Dt)
        End Using

        Dt.Dispose()
        Ret.Result = RESULTTYPE.SUCCESS
    End If
    ' Reached only when the copy raised no exception, so the staged rows are dropped only after
    ' they have reached the server.
    InsertRow.Clear()

Catch Ex As Exception
    Ret.MessageException = Ex.Message
    Ret.Result = RESULTTYPE.FAILED
End Try

LastExecutionResult = Ret
Return Ret
End Function

' 10. Public Function IsKeyAvailable(...) : Memeriksa apakah indeks tertentu tersedia.
Public Function IsKeyAvailable(ByVal pKodeService As String) As Boolean

    ' Reports whether a record with this key exists by running GetDataByKey. As a side effect,
    ' Rows and LastExecutionResult now hold that lookup's result.
    Try
        ' GetDataByKey catches query errors itself. A lookup that fails there returns normally,
        ' and its IsHasResult is left unset by AssignResult, rather than an exception being
        ' thrown.
        If GetDataByKey(pKodeService).IsHasResult = True Then
            IsKeyAvailable= True
        Else
            IsKeyAvailable= False
        End If

    Catch Ex As Exception
        ' Rethrows with the original stack trace. Only exceptions that GetDataByKey does not catch
        ' arrive here, such as a failure opening the connection before its Try.
        Throw

    End Try
End Function

#Region "Utility Function"
''' <summary>
''' Used by every reader-based method except BeginUpdate. It copies all records from the reader into
''' Rows, one Process_ServiceRow per record, and returns True when at least one was copied. Each
''' batch here holds at most one SELECT, so that is the result set read.
''' </summary>
Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
' Cleared first so a query that returns nothing leaves Rows empty rather than still holding the
' earlier results.
Rows.Clear()
While Dr.Read()
Dim Row As New Process_ServiceRow

Row.KodeService = Dr(0)
Row.KodePerintahKerja = IIf(Dr.IsDBNull(1) = True, Nothing, Dr(1))
Row.KodeBus = IIf(Dr.IsDBNull(2) = True, Nothing, Dr(2))
Row.KodeKaryawan = IIf(Dr.IsDBNull(3) = True, Nothing, Dr(3))
Row.KodeLokasi = IIf(Dr.IsDBNull(4) = True, Nothing, Dr(4))
Row.TipeService = IIf(Dr.IsDBNull(5) = True, Nothing, Dr(5))
' A NULL Kilometer gets 0, the same rule as in BeginUpdate, so both loading paths give the same
' value for a missing reading.
If Dr.IsDBNull(6) Then
Row.Kilometer = 0
Else
Row.Kilometer = Dr(6)
End If
Row.TanggalJamInspeksiMulai = IIf(Dr.IsDBNull(7) = True, Nothing, Dr(7))
Row.TanggalJamInspeksiSelesai = IIf(Dr.IsDBNull(8) = True, Nothing, Dr(8))
Row.TanggalJamGudangMulai = IIf(Dr.IsDBNull(9) = True, Nothing, Dr(9))
Row.TanggalJamGudangSelesai = IIf(Dr.IsDBNull(10) = True, Nothing, Dr(10))
Row.TanggalServis = IIf(Dr.IsDBNull(11) = True, Nothing, Dr(11))
Row.TanggalJamServiceMulai = IIf(Dr.IsDBNull(12) = True, Nothing, Dr(12))
Row.TanggalJamServiceSelesai = IIf(Dr.IsDBNull(13) = True, Nothing, Dr(13))
Row.TipeServisBerkala = IIf(Dr.IsDBNull(14) = True, Nothing, Dr(14))
Row.CB = IIf(Dr.IsDBNull(15) = True, Nothing, Dr(15))
Row.CO = IIf(Dr.IsDBNull(16) = True, Nothing, Dr(16))
Row.MB = IIf(Dr.IsDBNull(17) = True, Nothing, Dr(17))
Row.MO = IIf(Dr.IsDBNull(18) = True, Nothing, Dr(18))
Rows.Add(Row)
End While

' The return value becomes IsHasResult in the callers: two records read gives True, and none gives
' False.
If Rows.Count > 0 Then AssignResult = True Else AssignResult = False

End Function
#End Region
End Class
