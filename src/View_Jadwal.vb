Imports System.Data.SqlClient

''' <summary>
''' Data access for the View_Jadwal view. One instance runs in one of two modes. In connection mode,
''' each call opens its own connection and closes it afterwards. In transaction mode, every
''' statement goes through the caller's SqlTrans command. Each read or write fills the public Rows
''' list through AssignResult and records its outcome in LastExecutionResult. Updates use UpdateRow,
''' which BeginUpdate loads, the caller edits, and Update or UpdateNoSelect then writes back. Bulk
''' loads collect rows in InsertRow through AddToInsertRow and send them all at once with
''' BulkInsert.
''' </summary>
Public Class View_Jadwal
    
    
    ''' <summary>
    ''' Used only in connection mode, where each call builds a new SqlConnection from it. The
    ''' transaction constructor never sets it, so it stays empty there and the transaction's own
    ''' connection is used instead.
    ''' </summary>
    Public ConnectionString As String = ""
    
    ''' <summary>
    ''' Passed to ExecuteReader in connection mode only. With CloseConnection, closing the reader
    ''' also closes the connection, so the explicit Connection.Close that follows finds it already
    ''' closed. Transaction-mode calls ignore this field so the shared connection stays open for the
    ''' next statement.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    
    ''' <summary>
    ''' Every data method overwrites this with the result it returns. A method that calls another
    ''' one internally, such as Update calling GetDataByKey, leaves only the outer method's result
    ''' here once it finishes.
    ''' </summary>
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    
    ''' <summary>
    ''' Rebuilt by AssignResult on every statement that goes through it, including inserts, deletes
    ''' and truncates. After a call, it holds whatever the statement's first result set returned, or
    ''' nothing.
    ''' </summary>
    Public Rows As List(Of View_JadwalRow) = New List(Of View_JadwalRow)
    
    ''' <summary>
    ''' The single row that BeginUpdate fills and that Update and UpdateNoSelect read their
    ''' parameter values from. The same instance is reused across calls, so any field not
    ''' overwritten by a later BeginUpdate keeps its earlier value.
    ''' </summary>
    Public UpdateRow As View_JadwalRow = New View_JadwalRow
    
    ''' <summary>
    ''' Staging list for BulkInsert. AddToInsertRow appends to it, and BulkInsert clears it only
    ''' after the server accepted the rows. After a failed bulk copy, the same rows are still here
    ''' and would be sent again on the next BulkInsert.
    ''' </summary>
    Public InsertRow As List(Of View_JadwalRow) = New List(Of View_JadwalRow)
    
    ''' <summary>
    ''' Named parameters queued by AddParam for GetDataByQuery and GetDataByParam. Those two methods
    ''' replace it with a fresh empty list only after a successful read. If the read throws, the
    ''' queued parameters remain and are bound again on the next such call.
    ''' </summary>
    Public SqlCmdParamList As List(Of SqlCmdParam) = New List(Of SqlCmdParam)
    
    ''' <summary>
    ''' Pairs of column name and display name. PrepareNewColName rebuilds this each time the
    ''' DataTable property is read.
    ''' </summary>
    Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
    
    ''' <summary>
    ''' Set only by the transaction constructor. Every method tests it against Nothing to choose
    ''' between its own command and the shared SqlCmd, SqlCon and SqlTrn of this object.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    
    ''' <summary>
    ''' Plain full read used by GetData. The column order here defines the ordinals that
    ''' AssignResult and BeginUpdate read, from KodePerjalanan at 0 to BasedPrice at 24, so any
    ''' change to the column list must be matched there.
    ''' </summary>
    Private FView_JadwalSA As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeKenek], [W" & _ 
        "aktuKeberangkatan], [WaktuSampai], [Catatan], [KodeDriver2], [Status], [CB], [CO" & _ 
        "], [MB], [MO], [OpenAPI], [KodeJadwalRute], [Tripcode], [KodeRestoran], [WaktuTi" & _ 
        "baRestoran], [Harga], [PotonganHarga], [TipeBangku], [IdJadwal], [RN], [BasedPri" & _ 
        "ce] FROM [View_Jadwal];"
    
    ''' <summary>
    ''' Same text as FView_JadwalSAF, with {0} receiving a raw SQL condition through String.Format.
    ''' </summary>
    Private FView_JadwalSAP As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeKenek], [W" & _ 
        "aktuKeberangkatan], [WaktuSampai], [Catatan], [KodeDriver2], [Status], [CB], [CO" & _ 
        "], [MB], [MO], [OpenAPI], [KodeJadwalRute], [Tripcode], [KodeRestoran], [WaktuTi" & _ 
        "baRestoran], [Harga], [PotonganHarga], [TipeBangku], [IdJadwal], [RN], [BasedPri" & _ 
        "ce] FROM [View_Jadwal] WHERE {0};"
    
    ''' <summary>
    ''' Filtered read used by GetDataFilter and GetDataByParam. The caller's Filter is pasted
    ''' verbatim after WHERE, so it must be a complete non-empty condition, for example Status =
    ''' 'A'. Values can be passed as @-named parameters instead, but only GetDataByParam binds
    ''' those.
    ''' </summary>
    Private FView_JadwalSAF As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeKenek], [W" & _ 
        "aktuKeberangkatan], [WaktuSampai], [Catatan], [KodeDriver2], [Status], [CB], [CO" & _ 
        "], [MB], [MO], [OpenAPI], [KodeJadwalRute], [Tripcode], [KodeRestoran], [WaktuTi" & _ 
        "baRestoran], [Harga], [PotonganHarga], [TipeBangku], [IdJadwal], [RN], [BasedPri" & _ 
        "ce] FROM [View_Jadwal] WHERE {0};"
    
    ''' <summary>
    ''' {1} is the row limit and {0} the condition. Both are formatted into the text rather than
    ''' bound as parameters, so NumberOfRows appears in the SQL as its integer digits.
    ''' </summary>
    Private FView_JadwalSAFTOPN As String = "SELECT TOP {1} [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeKene" & _ 
        "k], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [KodeDriver2], [Status], [CB" & _ 
        "], [CO], [MB], [MO], [OpenAPI], [KodeJadwalRute], [Tripcode], [KodeRestoran], [W" & _ 
        "aktuTibaRestoran], [Harga], [PotonganHarga], [TipeBangku], [IdJadwal], [RN], [Ba" & _ 
        "sedPrice] FROM [View_Jadwal] WHERE {0};"
    
    ''' <summary>
    ''' Key read shared by GetDataByKey, BeginUpdate and, indirectly, IsKeyAvailable, Update and
    ''' UpdateNoSelect. It has the same column order as FView_JadwalSA so the same ordinal mapping
    ''' applies.
    ''' </summary>
    Private FView_JadwalSK As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeKenek], [W" & _ 
        "aktuKeberangkatan], [WaktuSampai], [Catatan], [KodeDriver2], [Status], [CB], [CO" & _ 
        "], [MB], [MO], [OpenAPI], [KodeJadwalRute], [Tripcode], [KodeRestoran], [WaktuTi" & _ 
        "baRestoran], [Harga], [PotonganHarga], [TipeBangku], [IdJadwal], [RN], [BasedPri" & _ 
        "ce] FROM [View_Jadwal] WHERE ;"
    
    ''' <summary>
    ''' Insert followed by a SELECT in one batch. IdJadwal is absent from the column list and the
    ''' VALUES list, so the statement supplies no value for it, while the trailing SELECT does
    ''' return it. The INSERT produces no result set, so the reader's first result set is the
    ''' SELECT, which AssignResult puts into Rows.
    ''' </summary>
    Private FView_JadwalI As String = "INSERT INTO [View_Jadwal] ([KodePerjalanan], [KodeRute], [KodeBus], [KodeDrive" & _ 
        "r], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [KodeDriver2], " & _ 
        "[Status], [CB], [CO], [MB], [MO], [OpenAPI], [KodeJadwalRute], [Tripcode], [Kode" & _ 
        "Restoran], [WaktuTibaRestoran], [Harga], [PotonganHarga], [TipeBangku], [RN], [B" & _ 
        "asedPrice]) VALUES (@pKodePerjalanan, @pKodeRute, @pKodeBus, @pKodeDriver, @pKod" & _ 
        "eKenek, @pWaktuKeberangkatan, @pWaktuSampai, @pCatatan, @pKodeDriver2, @pStatus," & _ 
        " @pCB, @pCO, @pMB, @pMO, @pOpenAPI, @pKodeJadwalRute, @pTripcode, @pKodeRestoran," & _ 
        " @pWaktuTibaRestoran, @pHarga, @pPotonganHarga, @pTipeBangku, @pRN, @pBasedPrice" & _ 
        "); SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeKenek], [Wa" & _ 
        "ktuKeberangkatan], [WaktuSampai], [Catatan], [KodeDriver2], [Status], [CB], [CO]" & _ 
        ", [MB], [MO], [OpenAPI], [KodeJadwalRute], [Tripcode], [KodeRestoran], [WaktuTib" & _ 
        "aRestoran], [Harga], [PotonganHarga], [TipeBangku], [IdJadwal], [RN], [BasedPric" & _ 
        "e] FROM [View_Jadwal] WHERE ;"
    
    ''' <summary>
    ''' The same INSERT without the trailing SELECT. The reader therefore has no rows, and Rows ends
    ''' up empty after the call.
    ''' </summary>
    Private FView_JadwalI_NS As String = "INSERT INTO [View_Jadwal] ([KodePerjalanan], [KodeRute], [KodeBus], [KodeDrive" & _ 
        "r], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [KodeDriver2], " & _ 
        "[Status], [CB], [CO], [MB], [MO], [OpenAPI], [KodeJadwalRute], [Tripcode], [Kode" & _ 
        "Restoran], [WaktuTibaRestoran], [Harga], [PotonganHarga], [TipeBangku], [RN], [B" & _ 
        "asedPrice]) VALUES (@pKodePerjalanan, @pKodeRute, @pKodeBus, @pKodeDriver, @pKod" & _ 
        "eKenek, @pWaktuKeberangkatan, @pWaktuSampai, @pCatatan, @pKodeDriver2, @pStatus," & _ 
        " @pCB, @pCO, @pMB, @pMO, @pOpenAPI, @pKodeJadwalRute, @pTripcode, @pKodeRestoran," & _ 
        " @pWaktuTibaRestoran, @pHarga, @pPotonganHarga, @pTipeBangku, @pRN, @pBasedPrice" & _ 
        ");"
    
    ''' <summary>
    ''' SELECT placed before DELETE, so the reader's first result set shows the rows as they were
    ''' before deletion.
    ''' </summary>
    Private FView_JadwalD As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeKenek], [W" & _ 
        "aktuKeberangkatan], [WaktuSampai], [Catatan], [KodeDriver2], [Status], [CB], [CO" & _ 
        "], [MB], [MO], [OpenAPI], [KodeJadwalRute], [Tripcode], [KodeRestoran], [WaktuTi" & _ 
        "baRestoran], [Harga], [PotonganHarga], [TipeBangku], [IdJadwal], [RN], [BasedPri" & _ 
        "ce] FROM [View_Jadwal] WHERE ; DELETE FROM [View_Jadwal] WHERE ;"
    
    ''' <summary>
    ''' {0} appears twice, so the same Filter drives both the SELECT and the DELETE. The rows read
    ''' back are therefore exactly those the DELETE is given to remove, captured before removal.
    ''' </summary>
    Private FView_JadwalDF As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeKenek], [W" & _ 
        "aktuKeberangkatan], [WaktuSampai], [Catatan], [KodeDriver2], [Status], [CB], [CO" & _ 
        "], [MB], [MO], [OpenAPI], [KodeJadwalRute], [Tripcode], [KodeRestoran], [WaktuTi" & _ 
        "baRestoran], [Harga], [PotonganHarga], [TipeBangku], [IdJadwal], [RN], [BasedPri" & _ 
        "ce] FROM [View_Jadwal] WHERE {0}; DELETE FROM [View_Jadwal] WHERE {0};"
    
    ''' <summary>
    ''' Holds no parameters or placeholders. Truncate runs it as is through a reader.
    ''' </summary>
    Private FView_JadwalT As String = "TRUNCATE TABLE [View_Jadwal];"
    
    Private FView_JadwalU As String = "UPDATE [View_Jadwal] SET [KodePerjalanan] = @pKodePerjalanan, [KodeRute] = @pKo" & _ 
        "deRute, [KodeBus] = @pKodeBus, [KodeDriver] = @pKodeDriver, [KodeKenek] = @pKode" & _ 
        "Kenek, [WaktuKeberangkatan] = @pWaktuKeberangkatan, [WaktuSampai] = @pWaktuSampa" & _ 
        "i, [Catatan] = @pCatatan, [KodeDriver2] = @pKodeDriver2, [Status] = @pStatus, [C" & _ 
        "B] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [OpenAPI] = @pOpenAPI, [KodeJa" & _ 
        "dwalRute] = @pKodeJadwalRute, [Tripcode] = @pTripcode, [KodeRestoran] = @pKodeRe" & _ 
        "storan, [WaktuTibaRestoran] = @pWaktuTibaRestoran, [Harga] = @pHarga, [PotonganH" & _ 
        "arga] = @pPotonganHarga, [TipeBangku] = @pTipeBangku, [RN] = @pRN, [BasedPrice] " & _ 
        "= @pBasedPrice WHERE ; SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDrive" & _ 
        "r], [KodeKenek], [WaktuKeberangkatan], [WaktuSampai], [Catatan], [KodeDriver2], " & _ 
        "[Status], [CB], [CO], [MB], [MO], [OpenAPI], [KodeJadwalRute], [Tripcode], [Kode" & _ 
        "Restoran], [WaktuTibaRestoran], [Harga], [PotonganHarga], [TipeBangku], [IdJadwa" & _ 
        "l], [RN], [BasedPrice] FROM [View_Jadwal] WHERE ;"
    
    ''' <summary>
    ''' The same UPDATE with no trailing SELECT, so Rows is left empty after UpdateNoSelect.
    ''' </summary>
    Private FView_JadwalU_NS As String = "UPDATE [View_Jadwal] SET [KodePerjalanan] = @pKodePerjalanan, [KodeRute] = @pKo" & _ 
        "deRute, [KodeBus] = @pKodeBus, [KodeDriver] = @pKodeDriver, [KodeKenek] = @pKode" & _ 
        "Kenek, [WaktuKeberangkatan] = @pWaktuKeberangkatan, [WaktuSampai] = @pWaktuSampa" & _ 
        "i, [Catatan] = @pCatatan, [KodeDriver2] = @pKodeDriver2, [Status] = @pStatus, [C" & _ 
        "B] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [OpenAPI] = @pOpenAPI, [KodeJa" & _ 
        "dwalRute] = @pKodeJadwalRute, [Tripcode] = @pTripcode, [KodeRestoran] = @pKodeRe" & _ 
        "storan, [WaktuTibaRestoran] = @pWaktuTibaRestoran, [Harga] = @pHarga, [PotonganH" & _ 
        "arga] = @pPotonganHarga, [TipeBangku] = @pTipeBangku, [RN] = @pRN, [BasedPrice] " & _ 
        "= @pBasedPrice WHERE ;"
    
    ''' <summary>
    ''' {0} is the condition and {1} a raw SET list such as Status = 'X'. The SELECT runs before the
    ''' UPDATE with the same {0}, so Rows receives the matching rows with their values before the
    ''' update.
    ''' </summary>
    Private FView_JadwalUF As String = "SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeKenek], [W" & _ 
        "aktuKeberangkatan], [WaktuSampai], [Catatan], [KodeDriver2], [Status], [CB], [CO" & _ 
        "], [MB], [MO], [OpenAPI], [KodeJadwalRute], [Tripcode], [KodeRestoran], [WaktuTi" & _ 
        "baRestoran], [Harga], [PotonganHarga], [TipeBangku], [IdJadwal], [RN], [BasedPri" & _ 
        "ce] FROM [View_Jadwal] WHERE {0}; UPDATE [View_Jadwal] SET {1} WHERE {0};"
    
    ''' <summary>
    ''' Connection mode. No connection is opened here; each data method opens its own connection and
    ''' releases it before returning.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        MyBase.New
        ConnectionString = pConnectionString
    End Sub
    
    ''' <summary>
    ''' Transaction mode. The SqlTrans object is kept, not copied, and its SqlCmd is reconfigured on
    ''' each call: CommandText, timeout and parameters. Calls from different table objects sharing
    ''' one SqlTrans must therefore run one after another, each reader closed before the next call.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        MyBase.New
        SqlTransObj = pSqlTransaction
    End Sub
    
    ''' <summary>
    ''' Returns the first element of Rows with no emptiness check. When the last call found nothing,
    ''' List indexing throws ArgumentOutOfRangeException, so check RowCount or the result's
    ''' IsHasResult first.
    ''' </summary>
    Public ReadOnly Property Row() As View_JadwalRow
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
    ''' Builds a new typed DataTable from the current Rows on every read, so later changes to Rows
    ''' are not reflected in a table already returned. IdJadwal is typed Integer and the price
    ''' columns Decimal. Values held in the row objects are converted by DataRow on Add and throw if
    ''' incompatible.
    ''' </summary>
    Public ReadOnly Property View_JadwalDataTable() As DataTable
        Get
            Dim Result As DataTable = New DataTable("View_Jadwal")
            Result.Columns.Add("KodePerjalanan", GetType(String))
            Result.Columns.Add("KodeRute", GetType(String))
            Result.Columns.Add("KodeBus", GetType(String))
            Result.Columns.Add("KodeDriver", GetType(String))
            Result.Columns.Add("KodeKenek", GetType(String))
            Result.Columns.Add("WaktuKeberangkatan", GetType(DateTime))
            Result.Columns.Add("WaktuSampai", GetType(DateTime))
            Result.Columns.Add("Catatan", GetType(String))
            Result.Columns.Add("KodeDriver2", GetType(String))
            Result.Columns.Add("Status", GetType(String))
            Result.Columns.Add("CB", GetType(String))
            Result.Columns.Add("CO", GetType(DateTime))
            Result.Columns.Add("MB", GetType(String))
            Result.Columns.Add("MO", GetType(DateTime))
            Result.Columns.Add("OpenAPI", GetType(String))
            Result.Columns.Add("KodeJadwalRute", GetType(String))
            Result.Columns.Add("Tripcode", GetType(String))
            Result.Columns.Add("KodeRestoran", GetType(String))
            Result.Columns.Add("WaktuTibaRestoran", GetType(DateTime))
            Result.Columns.Add("Harga", GetType(Decimal))
            Result.Columns.Add("PotonganHarga", GetType(Decimal))
            Result.Columns.Add("TipeBangku", GetType(String))
            Result.Columns.Add("IdJadwal", GetType(Integer))
            Result.Columns.Add("RN", GetType(String))
            Result.Columns.Add("BasedPrice", GetType(String))
            Dim r As View_JadwalRow
            For Each r In Me.Rows
                ' The array order must match the Columns.Add order above, because
                ' Rows.Add(Object()) assigns by position, not by name.
                Result.Rows.Add(New Object() {r.KodePerjalanan, r.KodeRute, r.KodeBus, r.KodeDriver, r.KodeKenek, r.WaktuKeberangkatan, r.WaktuSampai, r.Catatan, r.KodeDriver2, r.Status, r.CB, r.CO, r.MB, r.MO, r.OpenAPI, r.KodeJadwalRute, r.Tripcode, r.KodeRestoran, r.WaktuTibaRestoran, r.Harga, r.PotonganHarga, r.TipeBangku, r.IdJadwal, r.RN, r.BasedPrice})
            Next
            ' Refreshes the name pairs before the renaming step, so every read of the property
            ' starts from the same complete list of 25 pairs.
            PrepareNewColName()
            Return Common.ReplaceColumnName(Result, SubColNameList)
        End Get
    End Property
    
    ''' <summary>
    ''' Queues one named parameter for the next GetDataByQuery or GetDataByParam call. Name must
    ''' match the placeholder in the SQL including its @ sign, because the parameter is added to the
    ''' command under exactly this name.
    ''' </summary>
    Public Sub AddParam(ByVal Name As String, ByVal DbType As SqlDbType, ByVal Value As Object)
        SqlCmdParamList.Add(New SqlCmdParam(Name, DbType, Value))
    End Sub
    
    ''' <summary>
    ''' Clears the list first so repeated calls don't accumulate duplicates. Each entry pairs a
    ''' column name with a spaced label, for example KodeJadwalRute becomes Kode Jadwal Rute and CB
    ''' becomes C B.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear
        SubColNameList.Add(New SubsColName("KodePerjalanan", "Kode Perjalanan"))
        SubColNameList.Add(New SubsColName("KodeRute", "Kode Rute"))
        SubColNameList.Add(New SubsColName("KodeBus", "Kode Bus"))
        SubColNameList.Add(New SubsColName("KodeDriver", "Kode Driver"))
        SubColNameList.Add(New SubsColName("KodeKenek", "Kode Kenek"))
        SubColNameList.Add(New SubsColName("WaktuKeberangkatan", "Waktu Keberangkatan"))
        SubColNameList.Add(New SubsColName("WaktuSampai", "Waktu Sampai"))
        SubColNameList.Add(New SubsColName("Catatan", "Catatan"))
        SubColNameList.Add(New SubsColName("KodeDriver2", "Kode Driver2"))
        SubColNameList.Add(New SubsColName("Status", "Status"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
        SubColNameList.Add(New SubsColName("OpenAPI", "Open A P I"))
        SubColNameList.Add(New SubsColName("KodeJadwalRute", "Kode Jadwal Rute"))
        SubColNameList.Add(New SubsColName("Tripcode", "Tripcode"))
        SubColNameList.Add(New SubsColName("KodeRestoran", "Kode Restoran"))
        SubColNameList.Add(New SubsColName("WaktuTibaRestoran", "Waktu Tiba Restoran"))
        SubColNameList.Add(New SubsColName("Harga", "Harga"))
        SubColNameList.Add(New SubsColName("PotonganHarga", "Potongan Harga"))
        SubColNameList.Add(New SubsColName("TipeBangku", "Tipe Bangku"))
        SubColNameList.Add(New SubsColName("IdJadwal", "Id Jadwal"))
        SubColNameList.Add(New SubsColName("RN", "R N"))
        SubColNameList.Add(New SubsColName("BasedPrice", "Based Price"))
    End Sub
    
    ''' <summary>
    ''' Reads the whole view into Rows. EMPTY means the query ran but returned no rows; FAILED
    ''' carries the exception message. No exception escapes from within the Try.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        ' In connection mode, a fresh command and connection are built for this call alone. In
        ' transaction mode, only the shared command's settings are changed; its connection and
        ' transaction stay as the SqlTrans object holds them.
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            Cm.CommandText = FView_JadwalSA
            ' Open runs before the Try, so a bad connection string or an unreachable server raises
            ' an exception to the caller. No FAILED result is returned and LastExecutionResult is
            ' not updated in that case.
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FView_JadwalSA
        End If
        Try 
            If (SqlTransObj Is Nothing) Then
                ' Closing this reader also closes the connection because of CommandBehaviour. The
                ' close and dispose below still run afterwards.
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command may still carry parameters from an earlier call on any object
                ' using the same SqlTrans. Clearing them avoids sending stale values with this
                ' parameterless query.
                SqlTransObj.SqlCmd.Parameters.Clear
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' AssignResult empties Rows and refills it, returning True when at least one row was
            ' read.
            R.IsHasResult = AssignResult(Dr)
            Dr.Close
            Dr = Nothing
            ' The choice between EMPTY and SUCCESS reads the row count directly, so it agrees with
            ' IsHasResult.
            If (Rows.Count = 0) Then
                R.Result = RESULTTYPE.EMPTY
            Else
                R.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        ' Runs in both success and failure cases because it sits after the Try. Transaction mode
        ' leaves the shared connection open for the caller to commit or roll back.
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        ' Stored before returning, so callers can read LastExecutionResult instead of the return
        ' value.
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' Runs caller-supplied SQL, binding whatever AddParam queued. AssignResult reads by ordinal,
    ''' so the query must return the same 25 columns in the same order as FView_JadwalSA. With
    ''' another shape, the casts fail and the result is FAILED, or values land in the wrong fields.
    ''' </summary>
    Public Function GetDataByQuery(ByVal Query As String) As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            Cm.CommandText = Query
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = Query
        End If
        Try 
            ' Picks the command actually used so one loop binds parameters for both modes. The
            ' Clear matters in transaction mode, where the shared command may hold earlier
            ' parameters.
            Dim ParCmd As SqlCommand = If(SqlTransObj Is Nothing, Cm, SqlTransObj.SqlCmd)
            ParCmd.Parameters.Clear()
            Dim ParItem As SqlCmdParam
            For Each ParItem In SqlCmdParamList
                ParCmd.Parameters.Add(ParItem.Name, ParItem.DbType)
                ' The value is set through the last index instead of the Add return value. With
                ' two parameters queued, for example, the second Add makes Count 2 and index 1
                ' receives its value.
                ParCmd.Parameters.Item(ParCmd.Parameters.Count - 1).Value = ParItem.Value
            Next
            If (SqlTransObj Is Nothing) Then
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close
            Dr = Nothing
            ' The list is reset only on success. After an exception, the queued parameters remain
            ' and are bound again on the next parameter-aware call.
            SqlCmdParamList = New List(Of SqlCmdParam)
            If (Rows.Count = 0) Then
                R.Result = RESULTTYPE.EMPTY
            Else
                R.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' Reads through FView_JadwalSK. The key SQL carries no parameters, and in transaction mode the
    ''' shared command's parameters are cleared before execution.
    ''' </summary>
    Public Function GetDataByKey() As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            Cm.CommandText = FView_JadwalSK
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FView_JadwalSK
        End If
        Try 
            If (SqlTransObj Is Nothing) Then
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close
            Dr = Nothing
            If (Rows.Count = 0) Then
                R.Result = RESULTTYPE.EMPTY
            Else
                R.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        LastExecutionResult = R
        Return R
    End Function
    
    Public Function GetDataByParam(ByVal Filter As String) As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            ' String.Format inserts Filter verbatim; braces inside Filter are not interpreted
            ' because only the template is parsed for placeholders.
            Cm.CommandText = String.Format(FView_JadwalSAF, Filter)
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FView_JadwalSAF, Filter)
        End If
        Try 
            Dim ParCmd As SqlCommand = If(SqlTransObj Is Nothing, Cm, SqlTransObj.SqlCmd)
            ParCmd.Parameters.Clear()
            Dim ParItem As SqlCmdParam
            For Each ParItem In SqlCmdParamList
                ParCmd.Parameters.Add(ParItem.Name, ParItem.DbType)
                ParCmd.Parameters.Item(ParCmd.Parameters.Count - 1).Value = ParItem.Value
            Next
            If (SqlTransObj Is Nothing) Then
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close
            Dr = Nothing
            ' Resetting here pairs each AddParam batch with one successful read, mirroring
            ' GetDataByQuery.
            SqlCmdParamList = New List(Of SqlCmdParam)
            If (Rows.Count = 0) Then
                R.Result = RESULTTYPE.EMPTY
            Else
                R.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' Filtered read with no parameter binding. Any values must be written directly into Filter as
    ''' literals.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            Cm.CommandText = String.Format(FView_JadwalSAF, Filter)
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FView_JadwalSAF, Filter)
        End If
        Try 
            If (SqlTransObj Is Nothing) Then
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                ' In transaction mode, any parameters queued by AddParam are not used here. The
                ' shared command's parameters are cleared, and SqlCmdParamList is left untouched
                ' for a later call.
                SqlTransObj.SqlCmd.Parameters.Clear
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close
            Dr = Nothing
            If (Rows.Count = 0) Then
                R.Result = RESULTTYPE.EMPTY
            Else
                R.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' Limited filtered read. Without an ORDER BY in the template, which rows fall within the limit
    ''' is left to SQL Server.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            ' With Filter "Status = 'A'" and NumberOfRows 5, the text becomes SELECT TOP 5
            ' followed by the columns, then FROM [View_Jadwal] WHERE Status = 'A';.
            Cm.CommandText = String.Format(FView_JadwalSAFTOPN, Filter, NumberOfRows)
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FView_JadwalSAFTOPN, Filter, NumberOfRows)
        End If
        Try 
            If (SqlTransObj Is Nothing) Then
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close
            Dr = Nothing
            If (Rows.Count = 0) Then
                R.Result = RESULTTYPE.EMPTY
            Else
                R.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' Inserts one row from 24 positional values and reads back through the batch's trailing
    ''' SELECT. Arguments are Object, so any type reaches the parameter, and SqlClient converts it
    ''' to the declared SqlDbType when the command runs.
    ''' </summary>
    Public Function Insert( _
                ByVal pKodePerjalanan As Object,  _
                ByVal pKodeRute As Object,  _
                ByVal pKodeBus As Object,  _
                ByVal pKodeDriver As Object,  _
                ByVal pKodeKenek As Object,  _
                ByVal pWaktuKeberangkatan As Object,  _
                ByVal pWaktuSampai As Object,  _
                ByVal pCatatan As Object,  _
                ByVal pKodeDriver2 As Object,  _
                ByVal pStatus As Object,  _
                ByVal pCB As Object,  _
                ByVal pCO As Object,  _
                ByVal pMB As Object,  _
                ByVal pMO As Object,  _
                ByVal pOpenAPI As Object,  _
                ByVal pKodeJadwalRute As Object,  _
                ByVal pTripcode As Object,  _
                ByVal pKodeRestoran As Object,  _
                ByVal pWaktuTibaRestoran As Object,  _
                ByVal pHarga As Object,  _
                ByVal pPotonganHarga As Object,  _
                ByVal pTipeBangku As Object,  _
                ByVal pRN As Object,  _
                ByVal pBasedPrice As Object _
            ) As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            Cm.CommandText = FView_JadwalI
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FView_JadwalI
        End If
        Try 
            If (SqlTransObj Is Nothing) Then
                Cm.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                ' A parameter whose Value is Nothing is treated by SqlClient as not supplied, so
                ' Nothing is turned into DBNull.Value to send SQL NULL. IIf evaluates both
                ' branches, which is harmless here because neither branch has side effects.
                Cm.Parameters.Item(0).Value = IIf((pKodePerjalanan Is Nothing),CType(DBNull.Value, Object),pKodePerjalanan)
                Cm.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                Cm.Parameters.Item(1).Value = IIf((pKodeRute Is Nothing),CType(DBNull.Value, Object),pKodeRute)
                Cm.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                Cm.Parameters.Item(2).Value = IIf((pKodeBus Is Nothing),CType(DBNull.Value, Object),pKodeBus)
                Cm.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
                Cm.Parameters.Item(3).Value = IIf((pKodeDriver Is Nothing),CType(DBNull.Value, Object),pKodeDriver)
                Cm.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                Cm.Parameters.Item(4).Value = IIf((pKodeKenek Is Nothing),CType(DBNull.Value, Object),pKodeKenek)
                Cm.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                Cm.Parameters.Item(5).Value = IIf((pWaktuKeberangkatan Is Nothing),CType(DBNull.Value, Object),pWaktuKeberangkatan)
                Cm.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                Cm.Parameters.Item(6).Value = IIf((pWaktuSampai Is Nothing),CType(DBNull.Value, Object),pWaktuSampai)
                Cm.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                Cm.Parameters.Item(7).Value = IIf((pCatatan Is Nothing),CType(DBNull.Value, Object),pCatatan)
                Cm.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
                Cm.Parameters.Item(8).Value = IIf((pKodeDriver2 Is Nothing),CType(DBNull.Value, Object),pKodeDriver2)
                Cm.Parameters.Add("@pStatus", SqlDbType.VarChar)
                Cm.Parameters.Item(9).Value = IIf((pStatus Is Nothing),CType(DBNull.Value, Object),pStatus)
                Cm.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cm.Parameters.Item(10).Value = IIf((pCB Is Nothing),CType(DBNull.Value, Object),pCB)
                Cm.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cm.Parameters.Item(11).Value = IIf((pCO Is Nothing),CType(DBNull.Value, Object),pCO)
                Cm.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cm.Parameters.Item(12).Value = IIf((pMB Is Nothing),CType(DBNull.Value, Object),pMB)
                Cm.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cm.Parameters.Item(13).Value = IIf((pMO Is Nothing),CType(DBNull.Value, Object),pMO)
                Cm.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                Cm.Parameters.Item(14).Value = IIf((pOpenAPI Is Nothing),CType(DBNull.Value, Object),pOpenAPI)
                Cm.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                Cm.Parameters.Item(15).Value = IIf((pKodeJadwalRute Is Nothing),CType(DBNull.Value, Object),pKodeJadwalRute)
                Cm.Parameters.Add("@pTripcode", SqlDbType.VarChar)
                Cm.Parameters.Item(16).Value = IIf((pTripcode Is Nothing),CType(DBNull.Value, Object),pTripcode)
                Cm.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                Cm.Parameters.Item(17).Value = IIf((pKodeRestoran Is Nothing),CType(DBNull.Value, Object),pKodeRestoran)
                Cm.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
                Cm.Parameters.Item(18).Value = IIf((pWaktuTibaRestoran Is Nothing),CType(DBNull.Value, Object),pWaktuTibaRestoran)
                Cm.Parameters.Add("@pHarga", SqlDbType.Decimal)
                Cm.Parameters.Item(19).Value = IIf((pHarga Is Nothing),CType(DBNull.Value, Object),pHarga)
                Cm.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                Cm.Parameters.Item(20).Value = IIf((pPotonganHarga Is Nothing),CType(DBNull.Value, Object),pPotonganHarga)
                Cm.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                Cm.Parameters.Item(21).Value = IIf((pTipeBangku Is Nothing),CType(DBNull.Value, Object),pTipeBangku)
                Cm.Parameters.Add("@pRN", SqlDbType.VarChar)
                Cm.Parameters.Item(22).Value = IIf((pRN Is Nothing),CType(DBNull.Value, Object),pRN)
                Cm.Parameters.Add("@pBasedPrice", SqlDbType.VarChar)
                Cm.Parameters.Item(23).Value = IIf((pBasedPrice Is Nothing),CType(DBNull.Value, Object),pBasedPrice)
                ' Parameter indexes 0 to 23 follow the Add order above. Adding or removing a
                ' parameter in the middle means renumbering every later Item index.
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                ' The transaction branch clears first because the shared command keeps its
                ' collection between calls. The connection branch starts from a new, empty
                ' command.
                SqlTransObj.SqlCmd.Parameters.Clear
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(0).Value = IIf((pKodePerjalanan Is Nothing),CType(DBNull.Value, Object),pKodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(1).Value = IIf((pKodeRute Is Nothing),CType(DBNull.Value, Object),pKodeRute)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(2).Value = IIf((pKodeBus Is Nothing),CType(DBNull.Value, Object),pKodeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(3).Value = IIf((pKodeDriver Is Nothing),CType(DBNull.Value, Object),pKodeDriver)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(4).Value = IIf((pKodeKenek Is Nothing),CType(DBNull.Value, Object),pKodeKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(5).Value = IIf((pWaktuKeberangkatan Is Nothing),CType(DBNull.Value, Object),pWaktuKeberangkatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(6).Value = IIf((pWaktuSampai Is Nothing),CType(DBNull.Value, Object),pWaktuSampai)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(7).Value = IIf((pCatatan Is Nothing),CType(DBNull.Value, Object),pCatatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(8).Value = IIf((pKodeDriver2 Is Nothing),CType(DBNull.Value, Object),pKodeDriver2)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(9).Value = IIf((pStatus Is Nothing),CType(DBNull.Value, Object),pStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(10).Value = IIf((pCB Is Nothing),CType(DBNull.Value, Object),pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(11).Value = IIf((pCO Is Nothing),CType(DBNull.Value, Object),pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(12).Value = IIf((pMB Is Nothing),CType(DBNull.Value, Object),pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(13).Value = IIf((pMO Is Nothing),CType(DBNull.Value, Object),pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(14).Value = IIf((pOpenAPI Is Nothing),CType(DBNull.Value, Object),pOpenAPI)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(15).Value = IIf((pKodeJadwalRute Is Nothing),CType(DBNull.Value, Object),pKodeJadwalRute)
                SqlTransObj.SqlCmd.Parameters.Add("@pTripcode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(16).Value = IIf((pTripcode Is Nothing),CType(DBNull.Value, Object),pTripcode)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(17).Value = IIf((pKodeRestoran Is Nothing),CType(DBNull.Value, Object),pKodeRestoran)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(18).Value = IIf((pWaktuTibaRestoran Is Nothing),CType(DBNull.Value, Object),pWaktuTibaRestoran)
                SqlTransObj.SqlCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters.Item(19).Value = IIf((pHarga Is Nothing),CType(DBNull.Value, Object),pHarga)
                SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters.Item(20).Value = IIf((pPotonganHarga Is Nothing),CType(DBNull.Value, Object),pPotonganHarga)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(21).Value = IIf((pTipeBangku Is Nothing),CType(DBNull.Value, Object),pTipeBangku)
                SqlTransObj.SqlCmd.Parameters.Add("@pRN", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(22).Value = IIf((pRN Is Nothing),CType(DBNull.Value, Object),pRN)
                SqlTransObj.SqlCmd.Parameters.Add("@pBasedPrice", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(23).Value = IIf((pBasedPrice Is Nothing),CType(DBNull.Value, Object),pBasedPrice)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' Rows receives the trailing SELECT's output. IsHasResult reports whether it returned
            ' anything.
            R.IsHasResult = AssignResult(Dr)
            Dr.Close
            Dr = Nothing
            ' SUCCESS is set whenever no exception occurred, regardless of row count; inserts
            ' never report EMPTY.
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' Same parameter binding as Insert but with the INSERT-only text. The reader carries no result
    ''' set, so IsHasResult is False and Rows is empty after a successful call.
    ''' </summary>
    Public Function InsertNoSelect( _
                ByVal pKodePerjalanan As Object,  _
                ByVal pKodeRute As Object,  _
                ByVal pKodeBus As Object,  _
                ByVal pKodeDriver As Object,  _
                ByVal pKodeKenek As Object,  _
                ByVal pWaktuKeberangkatan As Object,  _
                ByVal pWaktuSampai As Object,  _
                ByVal pCatatan As Object,  _
                ByVal pKodeDriver2 As Object,  _
                ByVal pStatus As Object,  _
                ByVal pCB As Object,  _
                ByVal pCO As Object,  _
                ByVal pMB As Object,  _
                ByVal pMO As Object,  _
                ByVal pOpenAPI As Object,  _
                ByVal pKodeJadwalRute As Object,  _
                ByVal pTripcode As Object,  _
                ByVal pKodeRestoran As Object,  _
                ByVal pWaktuTibaRestoran As Object,  _
                ByVal pHarga As Object,  _
                ByVal pPotonganHarga As Object,  _
                ByVal pTipeBangku As Object,  _
                ByVal pRN As Object,  _
                ByVal pBasedPrice As Object _
            ) As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            Cm.CommandText = FView_JadwalI_NS
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FView_JadwalI_NS
        End If
        Try 
            If (SqlTransObj Is Nothing) Then
                Cm.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cm.Parameters.Item(0).Value = IIf((pKodePerjalanan Is Nothing),CType(DBNull.Value, Object),pKodePerjalanan)
                Cm.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                Cm.Parameters.Item(1).Value = IIf((pKodeRute Is Nothing),CType(DBNull.Value, Object),pKodeRute)
                Cm.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                Cm.Parameters.Item(2).Value = IIf((pKodeBus Is Nothing),CType(DBNull.Value, Object),pKodeBus)
                Cm.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
                Cm.Parameters.Item(3).Value = IIf((pKodeDriver Is Nothing),CType(DBNull.Value, Object),pKodeDriver)
                Cm.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                Cm.Parameters.Item(4).Value = IIf((pKodeKenek Is Nothing),CType(DBNull.Value, Object),pKodeKenek)
                Cm.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                Cm.Parameters.Item(5).Value = IIf((pWaktuKeberangkatan Is Nothing),CType(DBNull.Value, Object),pWaktuKeberangkatan)
                Cm.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                Cm.Parameters.Item(6).Value = IIf((pWaktuSampai Is Nothing),CType(DBNull.Value, Object),pWaktuSampai)
                Cm.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                Cm.Parameters.Item(7).Value = IIf((pCatatan Is Nothing),CType(DBNull.Value, Object),pCatatan)
                Cm.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
                Cm.Parameters.Item(8).Value = IIf((pKodeDriver2 Is Nothing),CType(DBNull.Value, Object),pKodeDriver2)
                Cm.Parameters.Add("@pStatus", SqlDbType.VarChar)
                Cm.Parameters.Item(9).Value = IIf((pStatus Is Nothing),CType(DBNull.Value, Object),pStatus)
                Cm.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cm.Parameters.Item(10).Value = IIf((pCB Is Nothing),CType(DBNull.Value, Object),pCB)
                Cm.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cm.Parameters.Item(11).Value = IIf((pCO Is Nothing),CType(DBNull.Value, Object),pCO)
                Cm.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cm.Parameters.Item(12).Value = IIf((pMB Is Nothing),CType(DBNull.Value, Object),pMB)
                Cm.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cm.Parameters.Item(13).Value = IIf((pMO Is Nothing),CType(DBNull.Value, Object),pMO)
                Cm.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                Cm.Parameters.Item(14).Value = IIf((pOpenAPI Is Nothing),CType(DBNull.Value, Object),pOpenAPI)
                Cm.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                Cm.Parameters.Item(15).Value = IIf((pKodeJadwalRute Is Nothing),CType(DBNull.Value, Object),pKodeJadwalRute)
                Cm.Parameters.Add("@pTripcode", SqlDbType.VarChar)
                Cm.Parameters.Item(16).Value = IIf((pTripcode Is Nothing),CType(DBNull.Value, Object),pTripcode)
                Cm.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                Cm.Parameters.Item(17).Value = IIf((pKodeRestoran Is Nothing),CType(DBNull.Value, Object),pKodeRestoran)
                Cm.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
                Cm.Parameters.Item(18).Value = IIf((pWaktuTibaRestoran Is Nothing),CType(DBNull.Value, Object),pWaktuTibaRestoran)
                Cm.Parameters.Add("@pHarga", SqlDbType.Decimal)
                Cm.Parameters.Item(19).Value = IIf((pHarga Is Nothing),CType(DBNull.Value, Object),pHarga)
                Cm.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                Cm.Parameters.Item(20).Value = IIf((pPotonganHarga Is Nothing),CType(DBNull.Value, Object),pPotonganHarga)
                Cm.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                Cm.Parameters.Item(21).Value = IIf((pTipeBangku Is Nothing),CType(DBNull.Value, Object),pTipeBangku)
                Cm.Parameters.Add("@pRN", SqlDbType.VarChar)
                Cm.Parameters.Item(22).Value = IIf((pRN Is Nothing),CType(DBNull.Value, Object),pRN)
                Cm.Parameters.Add("@pBasedPrice", SqlDbType.VarChar)
                Cm.Parameters.Item(23).Value = IIf((pBasedPrice Is Nothing),CType(DBNull.Value, Object),pBasedPrice)
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(0).Value = IIf((pKodePerjalanan Is Nothing),CType(DBNull.Value, Object),pKodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(1).Value = IIf((pKodeRute Is Nothing),CType(DBNull.Value, Object),pKodeRute)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(2).Value = IIf((pKodeBus Is Nothing),CType(DBNull.Value, Object),pKodeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(3).Value = IIf((pKodeDriver Is Nothing),CType(DBNull.Value, Object),pKodeDriver)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(4).Value = IIf((pKodeKenek Is Nothing),CType(DBNull.Value, Object),pKodeKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(5).Value = IIf((pWaktuKeberangkatan Is Nothing),CType(DBNull.Value, Object),pWaktuKeberangkatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(6).Value = IIf((pWaktuSampai Is Nothing),CType(DBNull.Value, Object),pWaktuSampai)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(7).Value = IIf((pCatatan Is Nothing),CType(DBNull.Value, Object),pCatatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(8).Value = IIf((pKodeDriver2 Is Nothing),CType(DBNull.Value, Object),pKodeDriver2)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(9).Value = IIf((pStatus Is Nothing),CType(DBNull.Value, Object),pStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(10).Value = IIf((pCB Is Nothing),CType(DBNull.Value, Object),pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(11).Value = IIf((pCO Is Nothing),CType(DBNull.Value, Object),pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(12).Value = IIf((pMB Is Nothing),CType(DBNull.Value, Object),pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(13).Value = IIf((pMO Is Nothing),CType(DBNull.Value, Object),pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(14).Value = IIf((pOpenAPI Is Nothing),CType(DBNull.Value, Object),pOpenAPI)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(15).Value = IIf((pKodeJadwalRute Is Nothing),CType(DBNull.Value, Object),pKodeJadwalRute)
                SqlTransObj.SqlCmd.Parameters.Add("@pTripcode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(16).Value = IIf((pTripcode Is Nothing),CType(DBNull.Value, Object),pTripcode)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(17).Value = IIf((pKodeRestoran Is Nothing),CType(DBNull.Value, Object),pKodeRestoran)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(18).Value = IIf((pWaktuTibaRestoran Is Nothing),CType(DBNull.Value, Object),pWaktuTibaRestoran)
                SqlTransObj.SqlCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters.Item(19).Value = IIf((pHarga Is Nothing),CType(DBNull.Value, Object),pHarga)
                SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters.Item(20).Value = IIf((pPotonganHarga Is Nothing),CType(DBNull.Value, Object),pPotonganHarga)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(21).Value = IIf((pTipeBangku Is Nothing),CType(DBNull.Value, Object),pTipeBangku)
                SqlTransObj.SqlCmd.Parameters.Add("@pRN", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(22).Value = IIf((pRN Is Nothing),CType(DBNull.Value, Object),pRN)
                SqlTransObj.SqlCmd.Parameters.Add("@pBasedPrice", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(23).Value = IIf((pBasedPrice Is Nothing),CType(DBNull.Value, Object),pBasedPrice)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' Still called so that Rows is cleared, keeping Rows from showing data from an earlier
            ' call.
            R.IsHasResult = AssignResult(Dr)
            Dr.Close
            Dr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' Runs the key-based SELECT and DELETE batch, with no parameters sent. Rows receives the
    ''' SELECT's output. SUCCESS only means no exception; the number of rows removed is not
    ''' reported.
    ''' </summary>
    Public Function DeleteByKey() As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            Cm.CommandText = FView_JadwalD
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FView_JadwalD
        End If
        Try 
            If (SqlTransObj Is Nothing) Then
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close
            Dr = Nothing
            ' Like the other write methods, this never reports EMPTY, even when nothing matched.
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' Deletes the rows matching a raw condition. The matching rows are returned first through
    ''' Rows. With Filter "IdJadwal = 7", both statements get WHERE IdJadwal = 7.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            ' The same Filter fills both {0} placeholders, so the SELECT and the DELETE can't
            ' disagree about which rows they target.
            Cm.CommandText = String.Format(FView_JadwalDF, Filter)
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FView_JadwalDF, Filter)
        End If
        Try 
            If (SqlTransObj Is Nothing) Then
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' Only the first result set, the SELECT, is read, so Rows lists the deleted rows with
            ' their values from before deletion.
            R.IsHasResult = AssignResult(Dr)
            Dr.Close
            Dr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' Sends TRUNCATE TABLE for View_Jadwal. No rows come back, so Rows is cleared and IsHasResult
    ''' is False on success.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            Cm.CommandText = FView_JadwalT
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FView_JadwalT
        End If
        Try 
            If (SqlTransObj Is Nothing) Then
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' Called only for its side effect of emptying Rows, since TRUNCATE returns no result
            ' set.
            R.IsHasResult = AssignResult(Dr)
            Dr.Close
            Dr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' First step of the update sequence: load the key row into UpdateRow, let the caller change
    ''' its fields, then call Update or UpdateNoSelect. Rows is emptied and not refilled here. On an
    ''' empty result, UpdateRow keeps its previous contents while the result is still SUCCESS.
    ''' </summary>
    Public Function BeginUpdate() As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            Cm.CommandText = FView_JadwalSK
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FView_JadwalSK
        End If
        Try 
            If (SqlTransObj Is Nothing) Then
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            
            ' Rows is cleared but not refilled, so after this call Rows and RowCount show nothing
            ' even when a row was loaded.
            Rows.Clear
            Do While Dr.Read
                ' Each row read overwrites the same UpdateRow. If several rows come back, the last
                ' one read is what remains. Ordinals match FView_JadwalSK's column order, and
                ' columns 0, 1 and 23 are taken without a DBNull check.
                UpdateRow.KodePerjalanan = Dr.Item(0)
                UpdateRow.KodeRute = Dr.Item(1)
                UpdateRow.KodeBus = IIf(Dr.IsDbNull(2),Nothing,Dr(2))
                UpdateRow.KodeDriver = IIf(Dr.IsDbNull(3),Nothing,Dr(3))
                UpdateRow.KodeKenek = IIf(Dr.IsDbNull(4),Nothing,Dr(4))
                UpdateRow.WaktuKeberangkatan = IIf(Dr.IsDbNull(5),Nothing,Dr(5))
                UpdateRow.WaktuSampai = IIf(Dr.IsDbNull(6),Nothing,Dr(6))
                UpdateRow.Catatan = IIf(Dr.IsDbNull(7),Nothing,Dr(7))
                UpdateRow.KodeDriver2 = IIf(Dr.IsDbNull(8),Nothing,Dr(8))
                UpdateRow.Status = IIf(Dr.IsDbNull(9),Nothing,Dr(9))
                UpdateRow.CB = IIf(Dr.IsDbNull(10),Nothing,Dr(10))
                UpdateRow.CO = IIf(Dr.IsDbNull(11),Nothing,Dr(11))
                UpdateRow.MB = IIf(Dr.IsDbNull(12),Nothing,Dr(12))
                UpdateRow.MO = IIf(Dr.IsDbNull(13),Nothing,Dr(13))
                UpdateRow.OpenAPI = IIf(Dr.IsDbNull(14),Nothing,Dr(14))
                UpdateRow.KodeJadwalRute = IIf(Dr.IsDbNull(15),Nothing,Dr(15))
                UpdateRow.Tripcode = IIf(Dr.IsDbNull(16),Nothing,Dr(16))
                UpdateRow.KodeRestoran = IIf(Dr.IsDbNull(17),Nothing,Dr(17))
                UpdateRow.WaktuTibaRestoran = IIf(Dr.IsDbNull(18),Nothing,Dr(18))
                ' Explicit branches instead of IIf, because IIf evaluates both sides and CDbl on a
                ' DBNull would throw even when the column is null.
                If (Dr.IsDbNull(19)) Then
                    UpdateRow.Harga = Nothing
                Else
                    UpdateRow.Harga = CDbl(Dr(19))
                End If
                If (Dr.IsDbNull(20)) Then
                    UpdateRow.PotonganHarga = Nothing
                Else
                    UpdateRow.PotonganHarga = CDbl(Dr(20))
                End If
                UpdateRow.TipeBangku = IIf(Dr.IsDbNull(21),Nothing,Dr(21))
                If (Dr.IsDbNull(22)) Then
                    UpdateRow.IdJadwal = Nothing
                Else
                    UpdateRow.IdJadwal = Dr(22)
                End If
                UpdateRow.RN = Dr.Item(23)
                UpdateRow.BasedPrice = IIf(Dr.IsDbNull(24),Nothing,Dr(24))
            Loop
            Dr.Close
            Dr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' Writes UpdateRow's current values through FView_JadwalU and loads the trailing SELECT into
    ''' Rows. SUCCESS only means the batch raised no exception; it does not confirm that any row
    ''' matched.
    ''' </summary>
    Public Function Update() As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            Cm.CommandText = FView_JadwalU
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FView_JadwalU
        End If
        Try 
            If (SqlTransObj Is Nothing) Then
                ' In connection mode, GetDataByKey runs first on its own connection. It replaces
                ' Rows and LastExecutionResult, then its results are overwritten by this call's
                ' own. The transaction branch does not make this call.
                GetDataByKey
                Cm.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                ' KodePerjalanan, KodeRute, IdJadwal and RN are sent without the DBNull mapping.
                ' These four must hold values, because a Nothing value counts as an unsupplied
                ' parameter.
                Cm.Parameters.Item(0).Value = UpdateRow.KodePerjalanan
                Cm.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                Cm.Parameters.Item(1).Value = UpdateRow.KodeRute
                Cm.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                Cm.Parameters.Item(2).Value = IIf((UpdateRow.KodeBus Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeBus)
                Cm.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
                Cm.Parameters.Item(3).Value = IIf((UpdateRow.KodeDriver Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeDriver)
                Cm.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                Cm.Parameters.Item(4).Value = IIf((UpdateRow.KodeKenek Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeKenek)
                Cm.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                Cm.Parameters.Item(5).Value = IIf((UpdateRow.WaktuKeberangkatan Is Nothing),CType(DBNull.Value, Object),UpdateRow.WaktuKeberangkatan)
                Cm.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                Cm.Parameters.Item(6).Value = IIf((UpdateRow.WaktuSampai Is Nothing),CType(DBNull.Value, Object),UpdateRow.WaktuSampai)
                Cm.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                Cm.Parameters.Item(7).Value = IIf((UpdateRow.Catatan Is Nothing),CType(DBNull.Value, Object),UpdateRow.Catatan)
                Cm.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
                Cm.Parameters.Item(8).Value = IIf((UpdateRow.KodeDriver2 Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeDriver2)
                Cm.Parameters.Add("@pStatus", SqlDbType.VarChar)
                Cm.Parameters.Item(9).Value = IIf((UpdateRow.Status Is Nothing),CType(DBNull.Value, Object),UpdateRow.Status)
                Cm.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cm.Parameters.Item(10).Value = IIf((UpdateRow.CB Is Nothing),CType(DBNull.Value, Object),UpdateRow.CB)
                Cm.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cm.Parameters.Item(11).Value = IIf((UpdateRow.CO Is Nothing),CType(DBNull.Value, Object),UpdateRow.CO)
                Cm.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cm.Parameters.Item(12).Value = IIf((UpdateRow.MB Is Nothing),CType(DBNull.Value, Object),UpdateRow.MB)
                Cm.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cm.Parameters.Item(13).Value = IIf((UpdateRow.MO Is Nothing),CType(DBNull.Value, Object),UpdateRow.MO)
                Cm.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                Cm.Parameters.Item(14).Value = IIf((UpdateRow.OpenAPI Is Nothing),CType(DBNull.Value, Object),UpdateRow.OpenAPI)
                Cm.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                Cm.Parameters.Item(15).Value = IIf((UpdateRow.KodeJadwalRute Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeJadwalRute)
                Cm.Parameters.Add("@pTripcode", SqlDbType.VarChar)
                Cm.Parameters.Item(16).Value = IIf((UpdateRow.Tripcode Is Nothing),CType(DBNull.Value, Object),UpdateRow.Tripcode)
                Cm.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                Cm.Parameters.Item(17).Value = IIf((UpdateRow.KodeRestoran Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeRestoran)
                Cm.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
                Cm.Parameters.Item(18).Value = IIf((UpdateRow.WaktuTibaRestoran Is Nothing),CType(DBNull.Value, Object),UpdateRow.WaktuTibaRestoran)
                Cm.Parameters.Add("@pHarga", SqlDbType.Decimal)
                Cm.Parameters.Item(19).Value = IIf((UpdateRow.Harga Is Nothing),CType(DBNull.Value, Object),UpdateRow.Harga)
                Cm.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                Cm.Parameters.Item(20).Value = IIf((UpdateRow.PotonganHarga Is Nothing),CType(DBNull.Value, Object),UpdateRow.PotonganHarga)
                Cm.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                Cm.Parameters.Item(21).Value = IIf((UpdateRow.TipeBangku Is Nothing),CType(DBNull.Value, Object),UpdateRow.TipeBangku)
                ' IdJadwal takes index 22 here, which shifts RN to 23 and BasedPrice to 24. The
                ' numbering therefore differs from Insert, where RN is 22.
                Cm.Parameters.Add("@pIdJadwal", SqlDbType.Int)
                Cm.Parameters.Item(22).Value = UpdateRow.IdJadwal
                Cm.Parameters.Add("@pRN", SqlDbType.VarChar)
                Cm.Parameters.Item(23).Value = UpdateRow.RN
                Cm.Parameters.Add("@pBasedPrice", SqlDbType.VarChar)
                Cm.Parameters.Item(24).Value = IIf((UpdateRow.BasedPrice Is Nothing),CType(DBNull.Value, Object),UpdateRow.BasedPrice)
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                ' The transaction branch binds the same 25 parameters in the same order. Any
                ' change to one branch's list must be repeated in the other.
                SqlTransObj.SqlCmd.Parameters.Clear
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(0).Value = UpdateRow.KodePerjalanan
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(1).Value = UpdateRow.KodeRute
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(2).Value = IIf((UpdateRow.KodeBus Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(3).Value = IIf((UpdateRow.KodeDriver Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeDriver)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(4).Value = IIf((UpdateRow.KodeKenek Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(5).Value = IIf((UpdateRow.WaktuKeberangkatan Is Nothing),CType(DBNull.Value, Object),UpdateRow.WaktuKeberangkatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(6).Value = IIf((UpdateRow.WaktuSampai Is Nothing),CType(DBNull.Value, Object),UpdateRow.WaktuSampai)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(7).Value = IIf((UpdateRow.Catatan Is Nothing),CType(DBNull.Value, Object),UpdateRow.Catatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(8).Value = IIf((UpdateRow.KodeDriver2 Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeDriver2)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(9).Value = IIf((UpdateRow.Status Is Nothing),CType(DBNull.Value, Object),UpdateRow.Status)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(10).Value = IIf((UpdateRow.CB Is Nothing),CType(DBNull.Value, Object),UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(11).Value = IIf((UpdateRow.CO Is Nothing),CType(DBNull.Value, Object),UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(12).Value = IIf((UpdateRow.MB Is Nothing),CType(DBNull.Value, Object),UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(13).Value = IIf((UpdateRow.MO Is Nothing),CType(DBNull.Value, Object),UpdateRow.MO)
                SqlTransObj.SqlCmd.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(14).Value = IIf((UpdateRow.OpenAPI Is Nothing),CType(DBNull.Value, Object),UpdateRow.OpenAPI)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(15).Value = IIf((UpdateRow.KodeJadwalRute Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeJadwalRute)
                SqlTransObj.SqlCmd.Parameters.Add("@pTripcode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(16).Value = IIf((UpdateRow.Tripcode Is Nothing),CType(DBNull.Value, Object),UpdateRow.Tripcode)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(17).Value = IIf((UpdateRow.KodeRestoran Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeRestoran)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(18).Value = IIf((UpdateRow.WaktuTibaRestoran Is Nothing),CType(DBNull.Value, Object),UpdateRow.WaktuTibaRestoran)
                SqlTransObj.SqlCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters.Item(19).Value = IIf((UpdateRow.Harga Is Nothing),CType(DBNull.Value, Object),UpdateRow.Harga)
                SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters.Item(20).Value = IIf((UpdateRow.PotonganHarga Is Nothing),CType(DBNull.Value, Object),UpdateRow.PotonganHarga)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(21).Value = IIf((UpdateRow.TipeBangku Is Nothing),CType(DBNull.Value, Object),UpdateRow.TipeBangku)
                SqlTransObj.SqlCmd.Parameters.Add("@pIdJadwal", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters.Item(22).Value = UpdateRow.IdJadwal
                SqlTransObj.SqlCmd.Parameters.Add("@pRN", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(23).Value = UpdateRow.RN
                SqlTransObj.SqlCmd.Parameters.Add("@pBasedPrice", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(24).Value = IIf((UpdateRow.BasedPrice Is Nothing),CType(DBNull.Value, Object),UpdateRow.BasedPrice)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' Rows now holds the trailing SELECT's output, reflecting the values after the update.
            R.IsHasResult = AssignResult(Dr)
            Dr.Close
            Dr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' Same parameters and order as Update, using the UPDATE-only text. Rows is left empty and
    ''' IsHasResult False on success.
    ''' </summary>
    Public Function UpdateNoSelect() As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            Cm.CommandText = FView_JadwalU_NS
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FView_JadwalU_NS
        End If
        Try 
            If (SqlTransObj Is Nothing) Then
                ' In connection mode, GetDataByKey is called before binding, just as in Update,
                ' with the same side effects on Rows and LastExecutionResult.
                GetDataByKey
                Cm.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cm.Parameters.Item(0).Value = UpdateRow.KodePerjalanan
                Cm.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                Cm.Parameters.Item(1).Value = UpdateRow.KodeRute
                Cm.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                Cm.Parameters.Item(2).Value = IIf((UpdateRow.KodeBus Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeBus)
                Cm.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
                Cm.Parameters.Item(3).Value = IIf((UpdateRow.KodeDriver Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeDriver)
                Cm.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                Cm.Parameters.Item(4).Value = IIf((UpdateRow.KodeKenek Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeKenek)
                Cm.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                Cm.Parameters.Item(5).Value = IIf((UpdateRow.WaktuKeberangkatan Is Nothing),CType(DBNull.Value, Object),UpdateRow.WaktuKeberangkatan)
                Cm.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                Cm.Parameters.Item(6).Value = IIf((UpdateRow.WaktuSampai Is Nothing),CType(DBNull.Value, Object),UpdateRow.WaktuSampai)
                Cm.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                Cm.Parameters.Item(7).Value = IIf((UpdateRow.Catatan Is Nothing),CType(DBNull.Value, Object),UpdateRow.Catatan)
                Cm.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
                Cm.Parameters.Item(8).Value = IIf((UpdateRow.KodeDriver2 Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeDriver2)
                Cm.Parameters.Add("@pStatus", SqlDbType.VarChar)
                Cm.Parameters.Item(9).Value = IIf((UpdateRow.Status Is Nothing),CType(DBNull.Value, Object),UpdateRow.Status)
                Cm.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cm.Parameters.Item(10).Value = IIf((UpdateRow.CB Is Nothing),CType(DBNull.Value, Object),UpdateRow.CB)
                Cm.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cm.Parameters.Item(11).Value = IIf((UpdateRow.CO Is Nothing),CType(DBNull.Value, Object),UpdateRow.CO)
                Cm.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cm.Parameters.Item(12).Value = IIf((UpdateRow.MB Is Nothing),CType(DBNull.Value, Object),UpdateRow.MB)
                Cm.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cm.Parameters.Item(13).Value = IIf((UpdateRow.MO Is Nothing),CType(DBNull.Value, Object),UpdateRow.MO)
                Cm.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                Cm.Parameters.Item(14).Value = IIf((UpdateRow.OpenAPI Is Nothing),CType(DBNull.Value, Object),UpdateRow.OpenAPI)
                Cm.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                Cm.Parameters.Item(15).Value = IIf((UpdateRow.KodeJadwalRute Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeJadwalRute)
                Cm.Parameters.Add("@pTripcode", SqlDbType.VarChar)
                Cm.Parameters.Item(16).Value = IIf((UpdateRow.Tripcode Is Nothing),CType(DBNull.Value, Object),UpdateRow.Tripcode)
                Cm.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                Cm.Parameters.Item(17).Value = IIf((UpdateRow.KodeRestoran Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeRestoran)
                Cm.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
                Cm.Parameters.Item(18).Value = IIf((UpdateRow.WaktuTibaRestoran Is Nothing),CType(DBNull.Value, Object),UpdateRow.WaktuTibaRestoran)
                Cm.Parameters.Add("@pHarga", SqlDbType.Decimal)
                Cm.Parameters.Item(19).Value = IIf((UpdateRow.Harga Is Nothing),CType(DBNull.Value, Object),UpdateRow.Harga)
                Cm.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                Cm.Parameters.Item(20).Value = IIf((UpdateRow.PotonganHarga Is Nothing),CType(DBNull.Value, Object),UpdateRow.PotonganHarga)
                Cm.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                Cm.Parameters.Item(21).Value = IIf((UpdateRow.TipeBangku Is Nothing),CType(DBNull.Value, Object),UpdateRow.TipeBangku)
                Cm.Parameters.Add("@pIdJadwal", SqlDbType.Int)
                Cm.Parameters.Item(22).Value = UpdateRow.IdJadwal
                Cm.Parameters.Add("@pRN", SqlDbType.VarChar)
                Cm.Parameters.Item(23).Value = UpdateRow.RN
                Cm.Parameters.Add("@pBasedPrice", SqlDbType.VarChar)
                Cm.Parameters.Item(24).Value = IIf((UpdateRow.BasedPrice Is Nothing),CType(DBNull.Value, Object),UpdateRow.BasedPrice)
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(0).Value = UpdateRow.KodePerjalanan
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(1).Value = UpdateRow.KodeRute
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(2).Value = IIf((UpdateRow.KodeBus Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDriver", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(3).Value = IIf((UpdateRow.KodeDriver Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeDriver)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(4).Value = IIf((UpdateRow.KodeKenek Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuKeberangkatan", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(5).Value = IIf((UpdateRow.WaktuKeberangkatan Is Nothing),CType(DBNull.Value, Object),UpdateRow.WaktuKeberangkatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuSampai", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(6).Value = IIf((UpdateRow.WaktuSampai Is Nothing),CType(DBNull.Value, Object),UpdateRow.WaktuSampai)
                SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(7).Value = IIf((UpdateRow.Catatan Is Nothing),CType(DBNull.Value, Object),UpdateRow.Catatan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDriver2", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(8).Value = IIf((UpdateRow.KodeDriver2 Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeDriver2)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(9).Value = IIf((UpdateRow.Status Is Nothing),CType(DBNull.Value, Object),UpdateRow.Status)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(10).Value = IIf((UpdateRow.CB Is Nothing),CType(DBNull.Value, Object),UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(11).Value = IIf((UpdateRow.CO Is Nothing),CType(DBNull.Value, Object),UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(12).Value = IIf((UpdateRow.MB Is Nothing),CType(DBNull.Value, Object),UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(13).Value = IIf((UpdateRow.MO Is Nothing),CType(DBNull.Value, Object),UpdateRow.MO)
                SqlTransObj.SqlCmd.Parameters.Add("@pOpenAPI", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(14).Value = IIf((UpdateRow.OpenAPI Is Nothing),CType(DBNull.Value, Object),UpdateRow.OpenAPI)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeJadwalRute", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(15).Value = IIf((UpdateRow.KodeJadwalRute Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeJadwalRute)
                SqlTransObj.SqlCmd.Parameters.Add("@pTripcode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(16).Value = IIf((UpdateRow.Tripcode Is Nothing),CType(DBNull.Value, Object),UpdateRow.Tripcode)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeRestoran", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(17).Value = IIf((UpdateRow.KodeRestoran Is Nothing),CType(DBNull.Value, Object),UpdateRow.KodeRestoran)
                SqlTransObj.SqlCmd.Parameters.Add("@pWaktuTibaRestoran", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters.Item(18).Value = IIf((UpdateRow.WaktuTibaRestoran Is Nothing),CType(DBNull.Value, Object),UpdateRow.WaktuTibaRestoran)
                SqlTransObj.SqlCmd.Parameters.Add("@pHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters.Item(19).Value = IIf((UpdateRow.Harga Is Nothing),CType(DBNull.Value, Object),UpdateRow.Harga)
                SqlTransObj.SqlCmd.Parameters.Add("@pPotonganHarga", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters.Item(20).Value = IIf((UpdateRow.PotonganHarga Is Nothing),CType(DBNull.Value, Object),UpdateRow.PotonganHarga)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(21).Value = IIf((UpdateRow.TipeBangku Is Nothing),CType(DBNull.Value, Object),UpdateRow.TipeBangku)
                SqlTransObj.SqlCmd.Parameters.Add("@pIdJadwal", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters.Item(22).Value = UpdateRow.IdJadwal
                SqlTransObj.SqlCmd.Parameters.Add("@pRN", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(23).Value = UpdateRow.RN
                SqlTransObj.SqlCmd.Parameters.Add("@pBasedPrice", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters.Item(24).Value = IIf((UpdateRow.BasedPrice Is Nothing),CType(DBNull.Value, Object),UpdateRow.BasedPrice)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            R.IsHasResult = AssignResult(Dr)
            Dr.Close
            Dr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' Bulk update driven by two raw strings. No parameters are bound, and in transaction mode the
    ''' shared command's parameters are cleared. Rows receives the matching rows as they were before
    ''' the SET was applied.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        
        Dim R As ExecutionResult = New ExecutionResult
        
        Dim Cm As SqlCommand = Nothing
        
        Dim Dr As SqlDataReader = Nothing
        
        If (SqlTransObj Is Nothing) Then
            Cm = New SqlCommand
            Cm.Connection = New SqlConnection(ConnectionString)
            Cm.CommandType = CommandType.Text
            Cm.CommandTimeout = Common.CommandTimeout
            ' With Filter "KodeBus = 'B1'" and SetValues "Status = 'X'", the batch reads the rows
            ' where KodeBus = 'B1', then sets Status = 'X' on those same rows.
            Cm.CommandText = String.Format(FView_JadwalUF, Filter, SetValues)
            Cm.Connection.Open
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FView_JadwalUF, Filter, SetValues)
        End If
        Try 
            If (SqlTransObj Is Nothing) Then
                Dr = Cm.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' Only the SELECT's result set is read, so a change in SetValues is not visible in
            ' Rows. Re-read with a Get method to see the new values.
            R.IsHasResult = AssignResult(Dr)
            Dr.Close
            Dr = Nothing
            R.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        If (SqlTransObj Is Nothing) Then
            Cm.Connection.Close
            Cm.Dispose
        End If
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' Converts one positional array into a staged row for BulkInsert and returns it. On any
    ''' exception, including a wrong length or a failed cast, it returns Nothing and stages nothing.
    ''' Callers must check for Nothing.
    ''' </summary>
    Public Function AddToInsertRow(ByVal Items() As Object) As View_JadwalRow
        Try 
            ' Exactly 24 items are required: every column except IdJadwal, in view order, with RN
            ' at index 22 and BasedPrice at 23.
            If (Items.Length <> 24) Then
                Throw New Exception("Length not matched")
            End If
            Dim NewRow As View_JadwalRow = New View_JadwalRow
            NewRow.KodePerjalanan = Items(0)
            NewRow.KodeRute = Items(1)
            ' vbNullChar, Chr(0), marks an item meant to become Nothing. The = comparison on
            ' Object operands is late-bound, so it is used only for the text fields.
            NewRow.KodeBus = IIf((Items(2) = vbNullChar),Nothing,Items(2))
            NewRow.KodeDriver = IIf((Items(3) = vbNullChar),Nothing,Items(3))
            NewRow.KodeKenek = IIf((Items(4) = vbNullChar),Nothing,Items(4))
            ' Date and price items use String.Equals, which returns False for any non-string
            ' argument, so a Date or Decimal item is never converted to text just to be compared.
            If (vbNullChar.Equals(Items(5))) Then
                NewRow.WaktuKeberangkatan = Nothing
            Else
                NewRow.WaktuKeberangkatan = Items(5)
            End If
            If (vbNullChar.Equals(Items(6))) Then
                NewRow.WaktuSampai = Nothing
            Else
                NewRow.WaktuSampai = Items(6)
            End If
            NewRow.Catatan = IIf((Items(7) = vbNullChar),Nothing,Items(7))
            NewRow.KodeDriver2 = IIf((Items(8) = vbNullChar),Nothing,Items(8))
            NewRow.Status = IIf((Items(9) = vbNullChar),Nothing,Items(9))
            NewRow.CB = IIf((Items(10) = vbNullChar),Nothing,Items(10))
            If (vbNullChar.Equals(Items(11))) Then
                NewRow.CO = Nothing
            Else
                NewRow.CO = Items(11)
            End If
            NewRow.MB = IIf((Items(12) = vbNullChar),Nothing,Items(12))
            If (vbNullChar.Equals(Items(13))) Then
                NewRow.MO = Nothing
            Else
                NewRow.MO = Items(13)
            End If
            NewRow.OpenAPI = IIf((Items(14) = vbNullChar),Nothing,Items(14))
            NewRow.KodeJadwalRute = IIf((Items(15) = vbNullChar),Nothing,Items(15))
            NewRow.Tripcode = IIf((Items(16) = vbNullChar),Nothing,Items(16))
            NewRow.KodeRestoran = IIf((Items(17) = vbNullChar),Nothing,Items(17))
            If (vbNullChar.Equals(Items(18))) Then
                NewRow.WaktuTibaRestoran = Nothing
            Else
                NewRow.WaktuTibaRestoran = Items(18)
            End If
            If (vbNullChar.Equals(Items(19))) Then
                NewRow.Harga = Nothing
            Else
                NewRow.Harga = Items(19)
            End If
            If (vbNullChar.Equals(Items(20))) Then
                NewRow.PotonganHarga = Nothing
            Else
                NewRow.PotonganHarga = Items(20)
            End If
            NewRow.TipeBangku = IIf((Items(21) = vbNullChar),Nothing,Items(21))
            ' IdJadwal is set to Nothing instead of being read from Items, because the array has
            ' no slot for it. This is why index 22 feeds RN.
            NewRow.IdJadwal = Nothing
            NewRow.RN = Items(22)
            NewRow.BasedPrice = IIf((Items(23) = vbNullChar),Nothing,Items(23))
            ' The returned reference is the same object held in InsertRow, so changes made to it
            ' before BulkInsert are included in the copy.
            InsertRow.Add(NewRow)
            Return NewRow
        Catch 
            Return Nothing
        End Try
    End Function
    
    ''' <summary>
    ''' Copies every staged row in InsertRow into View_Jadwal with SqlBulkCopy in a single write,
    ''' then empties InsertRow. It does not go through AssignResult, so Rows and IsHasResult are not
    ''' touched.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim R As ExecutionResult = New ExecutionResult
        Try 
            ' Columns are added without a type, which makes them String columns in the DataTable.
            ' SqlBulkCopy converts the values to the destination column types on the server side.
            Dim tmpDataTable As DataTable = New DataTable("View_Jadwal")
            tmpDataTable.Columns.Add("KodePerjalanan")
            tmpDataTable.Columns.Add("KodeRute")
            tmpDataTable.Columns.Add("KodeBus")
            tmpDataTable.Columns.Add("KodeDriver")
            tmpDataTable.Columns.Add("KodeKenek")
            tmpDataTable.Columns.Add("WaktuKeberangkatan")
            tmpDataTable.Columns.Add("WaktuSampai")
            tmpDataTable.Columns.Add("Catatan")
            tmpDataTable.Columns.Add("KodeDriver2")
            tmpDataTable.Columns.Add("Status")
            tmpDataTable.Columns.Add("CB")
            tmpDataTable.Columns.Add("CO")
            tmpDataTable.Columns.Add("MB")
            tmpDataTable.Columns.Add("MO")
            tmpDataTable.Columns.Add("OpenAPI")
            tmpDataTable.Columns.Add("KodeJadwalRute")
            tmpDataTable.Columns.Add("Tripcode")
            tmpDataTable.Columns.Add("KodeRestoran")
            tmpDataTable.Columns.Add("WaktuTibaRestoran")
            tmpDataTable.Columns.Add("Harga")
            tmpDataTable.Columns.Add("PotonganHarga")
            tmpDataTable.Columns.Add("TipeBangku")
            tmpDataTable.Columns.Add("IdJadwal")
            tmpDataTable.Columns.Add("RN")
            tmpDataTable.Columns.Add("BasedPrice")
            Dim Row As View_JadwalRow
            For Each Row In InsertRow
                ' Each row's RowArray is added by position against these 25 columns. With no
                ' ColumnMappings set, SqlBulkCopy also maps by ordinal, so this column order must
                ' match the destination's.
                tmpDataTable.Rows.Add(Row.RowArray)
            Next
            ' Connection mode opens a dedicated connection. The nested Using blocks dispose the
            ' bulk copier and the connection even when WriteToServer throws.
            If (SqlTransObj Is Nothing) Then
                Using Cn As SqlConnection = New SqlConnection(ConnectionString)
                    Cn.Open
                    Using SqlBCopy As SqlBulkCopy = New SqlBulkCopy(Cn)
                        SqlBCopy.DestinationTableName = "View_Jadwal"
                        SqlBCopy.WriteToServer(tmpDataTable)
                    End Using
                    tmpDataTable.Dispose
                    R.Result = RESULTTYPE.SUCCESS
                    InsertRow.Clear()
                    ' Exit Try skips the transaction path below. Leaving the Using block on the
                    ' way out still disposes the connection.
                    Exit Try
                End Using
            End If
            ' Reached only in transaction mode. The copy is enlisted in the caller's transaction
            ' through SqlTrn on SqlCon, so it commits or rolls back with the rest of that
            ' transaction.
            Using SqlBCopy As SqlBulkCopy = New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                SqlBCopy.DestinationTableName = "View_Jadwal"
                SqlBCopy.WriteToServer(tmpDataTable)
            End Using
            tmpDataTable.Dispose
            R.Result = RESULTTYPE.SUCCESS
            ' Cleared only after WriteToServer returns, so a failed copy leaves the staged rows
            ' for another attempt.
            InsertRow.Clear()
        Catch ex As Exception
            R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = R
        Return R
    End Function
    
    ''' <summary>
    ''' One queued parameter for GetDataByQuery or GetDataByParam: the name including @, the
    ''' SqlDbType declared on the command, and the value sent as is.
    ''' </summary>
    Public Class SqlCmdParam
        
        Public Name As String = ""
        
        Public DbType As SqlDbType
        
        Public Value As Object
        
        Public Sub New(ByVal Name As String, ByVal DbType As SqlDbType, ByVal Value As Object)
            MyBase.New
            Me.Name = Name
            Me.DbType = DbType
            Me.Value = Value
        End Sub
    End Class
    
    ''' <summary>
    ''' Shared reader-to-Rows mapper for every method except BeginUpdate and BulkInsert. It relies
    ''' on the fixed 25-column ordinal order of the SELECT templates and reads only the current
    ''' result set, never calling NextResult.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        Rows.Clear
        Do While Dr.Read
            Dim R As View_JadwalRow = New View_JadwalRow
            ' Ordinals 0, 1 and 23 are assigned without a DBNull check. A NULL in KodePerjalanan,
            ' KodeRute or RN throws here, and the calling method turns that into a FAILED result.
            R.KodePerjalanan = Dr(0)
            R.KodeRute = Dr(1)
            R.KodeBus = IIf(Dr.IsDbNull(2),Nothing,Dr(2))
            R.KodeDriver = IIf(Dr.IsDbNull(3),Nothing,Dr(3))
            R.KodeKenek = IIf(Dr.IsDbNull(4),Nothing,Dr(4))
            R.WaktuKeberangkatan = IIf(Dr.IsDbNull(5),Nothing,Dr(5))
            R.WaktuSampai = IIf(Dr.IsDbNull(6),Nothing,Dr(6))
            R.Catatan = IIf(Dr.IsDbNull(7),Nothing,Dr(7))
            R.KodeDriver2 = IIf(Dr.IsDbNull(8),Nothing,Dr(8))
            R.Status = IIf(Dr.IsDbNull(9),Nothing,Dr(9))
            R.CB = IIf(Dr.IsDbNull(10),Nothing,Dr(10))
            R.CO = IIf(Dr.IsDbNull(11),Nothing,Dr(11))
            R.MB = IIf(Dr.IsDbNull(12),Nothing,Dr(12))
            R.MO = IIf(Dr.IsDbNull(13),Nothing,Dr(13))
            R.OpenAPI = IIf(Dr.IsDbNull(14),Nothing,Dr(14))
            R.KodeJadwalRute = IIf(Dr.IsDbNull(15),Nothing,Dr(15))
            R.Tripcode = IIf(Dr.IsDbNull(16),Nothing,Dr(16))
            R.KodeRestoran = IIf(Dr.IsDbNull(17),Nothing,Dr(17))
            R.WaktuTibaRestoran = IIf(Dr.IsDbNull(18),Nothing,Dr(18))
            ' The decimal is passed through CDbl on its way into the row. Explicit branches are
            ' used instead of IIf because IIf would run CDbl on DBNull.
            If (Dr.IsDbNull(19)) Then
                R.Harga = Nothing
            Else
                R.Harga = CDbl(Dr(19))
            End If
            If (Dr.IsDbNull(20)) Then
                R.PotonganHarga = Nothing
            Else
                R.PotonganHarga = CDbl(Dr(20))
            End If
            R.TipeBangku = IIf(Dr.IsDbNull(21),Nothing,Dr(21))
            ' IdJadwal is taken from the reader's value directly, with no conversion applied.
            If (Dr.IsDbNull(22)) Then
                R.IdJadwal = Nothing
            Else
                R.IdJadwal = Dr(22)
            End If
            R.RN = Dr(23)
            R.BasedPrice = IIf(Dr.IsDbNull(24),Nothing,Dr(24))
            Rows.Add(R)
        Loop
        ' True means at least one row was read, for example three rows give Rows.Count 3 and True.
        ' An empty reader, or a statement with no result set, gives False with Rows empty.
        If (Rows.Count > 0) Then
            Return True
        End If
        Return False
    End Function
    
    ''' <summary>
    ''' Runs GetDataByKey and reports whether it returned a row. As side effects, Rows and
    ''' LastExecutionResult are replaced.
    ''' </summary>
    Public Function IsKeyAvailable() As Boolean
        Try 
            ' A FAILED lookup, such as a SQL error, has IsHasResult left unset, so it is reported
            ' as False instead of as an error.
            If (GetDataByKey.IsHasResult = True) Then
                Return True
            End If
            Return False
        Catch ex As Exception
            ' The bare Throw rethrows with the original stack trace intact. In practice,
            ' exceptions that reach here come from outside GetDataByKey's own Try, such as
            ' connection opening.
            Throw
        End Try
    End Function
End Class
