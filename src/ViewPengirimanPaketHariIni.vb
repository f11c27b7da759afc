Imports System.Data.SqlClient
''' <summary>
''' Wraps one SQL Server table or view of shipment records with read, insert, delete, truncate and
''' update helpers. Each operation records its outcome in LastExecutionResult, and reads refill
''' Rows. The mode is fixed when the object is built: with a connection string, each call opens and
''' closes its own connection; with a SqlTrans, every call reuses that object's shared command.
''' </summary>
Public Class ViewPengirimanPaketHariIni
    ''' <summary>
    ''' Set by the string constructor and read only on the standalone path, where each call builds a
    ''' new SqlConnection from it.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the standalone path. With CloseConnection, closing the
    ''' reader also closes its connection, so the later explicit Close finds it already shut. The
    ''' transaction path ignores this field, so the shared connection stays open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Replaced at the end of each data operation that gets past opening its connection, whether it
    ''' succeeds or fails. Inside Update, GetDataByKey sets it first and Update then overwrites it.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Result cache that AssignResult clears and refills from each reader, so it holds only the
    ''' rows of the latest read, insert, delete or update. Row and RowCount read from it.
    ''' </summary>
    Public Rows As New List(Of ViewPengirimanPaketHariIniRow)
    ''' <summary>
    ''' Single row filled by BeginUpdate and read field by field by Update to build its parameters.
    ''' The same instance is changed in place, never replaced.
    ''' </summary>
    Public UpdateRow As New ViewPengirimanPaketHariIniRow
    ''' <summary>
    ''' Queue of rows for BulkInsert. Callers add to it, and it is emptied only after a bulk copy
    ''' succeeds.
    ''' </summary>
    Public InsertRow As New List(Of ViewPengirimanPaketHariIniRow)
    ''' <summary>
    ''' Pairs of original and display column names, rebuilt by PrepareNewColName each time the
    ''' DataTable property is read.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' Set only by the SqlTrans constructor. Every method tests it to choose between its own
    ''' connection and the shared command of this object.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Unfiltered select. Its column order is the ordinal layout AssignResult reads, from index 0
    ''' NoPengiriman through 22 KoliAkhir, so every select list in this class must keep this order.
    ''' </summary>
    Private FViewPengirimanPaketHariIniSA As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], " &
            "[NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], " &
            "[KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], " &
            "[Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], " &
            "[KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketHariIni];"
    ''' <summary>
    ''' Filtered select. String.Format puts the caller's filter text into {0} unchanged, so it must
    ''' be a complete SQL predicate written against these column names.
    ''' </summary>
    Private FViewPengirimanPaketHariIniSAF As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], " &
            "[NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], " &
            "[KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], " &
            "[Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], " &
            "[KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketHariIni] WHERE {0};"
    ''' <summary>
    ''' Top-N filtered select, where {0} takes the filter and {1} the row count. For example,
    ''' GetDataFilterTopN("Qty &gt; 1", 5) produces SELECT TOP 5 ... WHERE Qty &gt; 1;.
    ''' </summary>
    Private FViewPengirimanPaketHariIniSAFTOPN As String = "SELECT TOP {1} [NoPengiriman], [TglPengiriman], [TipeCustomer], " &
            "[NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], " &
            "[KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], " &
            "[Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], " &
            "[KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketHariIni] WHERE {0};"
    ''' <summary>
    ''' Key select text used by GetDataByKey and BeginUpdate. It has no format placeholders and is
    ''' sent unchanged.
    ''' </summary>
    Private FViewPengirimanPaketHariIniSK As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], " &
            "[NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], " &
            "[KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], " &
            "[Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], " &
            "[KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketHariIni] WHERE ;"
    ''' <summary>
    ''' Parameterised insert followed by a select in the same batch. The INSERT returns no rows, so
    ''' the reader's first result set comes from the trailing SELECT, and that is what Insert loads
    ''' into Rows.
    ''' </summary>
    Private FViewPengirimanPaketHariIniI As String = "INSERT INTO [ViewPengirimanPaketHariIni] ([NoPengiriman], " &
            "[TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], " &
            "[KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], " &
            "[NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], " &
            "[KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], " &
            "[KoliAkhir]) VALUES (@pNoPengiriman, @pTglPengiriman, @pTipeCustomer, @pNamaCustomer, " &
            "@pNamaPenerima, @pAlamatPenerima, @pKodePickup, @pPickupPoint, @pKodeDestinasi, " &
            "@pDestinationPoint, @pKodeProduk, @pNamaProduk, @pFlagProduk, @pQty, @pBeratFinal, " &
            "@pPaketKonten, @pTotalBiayaKirim, @pKodeAgen, @pNamaAgenPembuat, @pKodeAgenPenerima, " &
            "@pNamaAgenPenerima, @pFlagKoli, @pKoliAkhir); SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketHariIni] WHERE ;"
    ''' <summary>
    ''' Select-then-delete batch used by DeleteByKey. The select comes first, so its rows are
    ''' returned before the delete statement in the batch runs.
    ''' </summary>
    Private FViewPengirimanPaketHariIniD As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], " &
            "[NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], " &
            "[KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], " &
            "[Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], " &
            "[KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketHariIni] WHERE ; " &
            "DELETE FROM [ViewPengirimanPaketHariIni] WHERE ;"
    ''' <summary>
    ''' Filtered select followed by a delete with the same {0} filter, so Rows ends up holding the
    ''' rows as they were before deletion. For example, a filter matching three rows leaves RowCount
    ''' at 3 even though those rows are gone.
    ''' </summary>
    Private FViewPengirimanPaketHariIniDF As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], " &
            "[NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], " &
            "[KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], " &
            "[Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], " &
            "[KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketHariIni] WHERE {0}; " &
            "DELETE FROM [ViewPengirimanPaketHariIni] WHERE {0};"
    ''' <summary>
    ''' TRUNCATE returns no result set, so the AssignResult call in Truncate reads nothing and
    ''' leaves Rows empty.
    ''' </summary>
    Private FViewPengirimanPaketHariIniT As String = "TRUNCATE TABLE [ViewPengirimanPaketHariIni];"
    Private FViewPengirimanPaketHariIniU As String = "UPDATE [ViewPengirimanPaketHariIni] SET [NoPengiriman] = @pNoPengiriman, [TglPengiriman] = @pTglPengiriman, " &
            "[TipeCustomer] = @pTipeCustomer, [NamaCustomer] = @pNamaCustomer, [NamaPenerima] = @pNamaPenerima, " &
            "[AlamatPenerima] = @pAlamatPenerima, [KodePickup] = @pKodePickup, [PickupPoint] = @pPickupPoint, " &
            "[KodeDestinasi] = @pKodeDestinasi, [DestinationPoint] = @pDestinationPoint, [KodeProduk] = @pKodeProduk, " &
            "[NamaProduk] = @pNamaProduk, [FlagProduk] = @pFlagProduk, [Qty] = @pQty, " &
            "[BeratFinal] = @pBeratFinal, [PaketKonten] = @pPaketKonten, [TotalBiayaKirim] = @pTotalBiayaKirim, " &
            "[KodeAgen] = @pKodeAgen, [NamaAgenPembuat] = @pNamaAgenPembuat, [KodeAgenPenerima] = @pKodeAgenPenerima, " &
            "[NamaAgenPenerima] = @pNamaAgenPenerima, [FlagKoli] = @pFlagKoli, [KoliAkhir] = @pKoliAkhir WHERE ; SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketHariIni] WHERE ;"
    ''' <summary>
    ''' Select then update, with {0} as the filter for both and {1} as the SET list. Because the
    ''' select runs first, Rows receives the values as they were before the update.
    ''' </summary>
    Private FViewPengirimanPaketHariIniUF As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], " &
            "[NamaCustomer], [NamaPenerima], [AlamatPenerima], [KodePickup], [PickupPoint], " &
            "[KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], " &
            "[Qty], [BeratFinal], [PaketKonten], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], " &
            "[KodeAgenPenerima], [NamaAgenPenerima], [FlagKoli], [KoliAkhir] FROM [ViewPengirimanPaketHariIni] WHERE {0}; " &
            "UPDATE [ViewPengirimanPaketHariIni] SET {1} WHERE {0};"
    Public ReadOnly Property Row() As ViewPengirimanPaketHariIniRow
        Get
            ' Rows must not be empty: with RowCount 0 the list indexer throws
            ' ArgumentOutOfRangeException. Check for an EMPTY result or RowCount first.
            Return Rows(0)
        End Get
    End Property
    Public ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property
    ''' <summary>
    ''' Builds a new typed DataTable on every read, so changes made to the returned table are not
    ''' written back to Rows.
    ''' </summary>
    Public ReadOnly Property ViewPengirimanPaketHariIniDataTable As DataTable
        Get
            Dim dt As New DataTable("ViewPengirimanPaketHariIni")
            dt.Columns.Add("NoPengiriman", GetType(String))
            ' TglPengiriman is DateTime, Qty and KoliAkhir are Integer, BeratFinal and
            ' TotalBiayaKirim are Decimal, and the rest are String. Each row value must convert to
            ' its column's type or Rows.Add throws.
            dt.Columns.Add("TglPengiriman", GetType(DateTime))
            dt.Columns.Add("TipeCustomer", GetType(String))
            dt.Columns.Add("NamaCustomer", GetType(String))
            dt.Columns.Add("NamaPenerima", GetType(String))
            dt.Columns.Add("AlamatPenerima", GetType(String))
            dt.Columns.Add("KodePickup", GetType(String))
            dt.Columns.Add("PickupPoint", GetType(String))
            dt.Columns.Add("KodeDestinasi", GetType(String))
            dt.Columns.Add("DestinationPoint", GetType(String))
            dt.Columns.Add("KodeProduk", GetType(String))
            dt.Columns.Add("NamaProduk", GetType(String))
            dt.Columns.Add("FlagProduk", GetType(String))
            dt.Columns.Add("Qty", GetType(Integer))
            dt.Columns.Add("BeratFinal", GetType(Decimal))
            dt.Columns.Add("PaketKonten", GetType(String))
            dt.Columns.Add("TotalBiayaKirim", GetType(Decimal))
            dt.Columns.Add("KodeAgen", GetType(String))
            dt.Columns.Add("NamaAgenPembuat", GetType(String))
            dt.Columns.Add("KodeAgenPenerima", GetType(String))
            dt.Columns.Add("NamaAgenPenerima", GetType(String))
            dt.Columns.Add("FlagKoli", GetType(String))
            dt.Columns.Add("KoliAkhir", GetType(Integer))
            ' Iterates Rows as the last read left it. An empty Rows gives a table with all 23
            ' columns and no rows.
            For Each r As ViewPengirimanPaketHariIniRow In Rows
                ' An upper bound of 22 gives 23 slots, one per column, filled in the order the
                ' columns were added, so slot i must match the i-th column.
                Dim nr(22) As Object
                nr(0) = r.NoPengiriman
                nr(1) = r.TglPengiriman
                nr(2) = r.TipeCustomer
                nr(3) = r.NamaCustomer
                nr(4) = r.NamaPenerima
                nr(5) = r.AlamatPenerima
                nr(6) = r.KodePickup
                nr(7) = r.PickupPoint
                nr(8) = r.KodeDestinasi
                nr(9) = r.DestinationPoint
                nr(10) = r.KodeProduk
                nr(11) = r.NamaProduk
                nr(12) = r.FlagProduk
                nr(13) = r.Qty
                nr(14) = r.BeratFinal
                nr(15) = r.PaketKonten
                nr(16) = r.TotalBiayaKirim
                nr(17) = r.KodeAgen
                nr(18) = r.NamaAgenPembuat
                nr(19) = r.KodeAgenPenerima
                nr(20) = r.NamaAgenPenerima
                nr(21) = r.FlagKoli
                nr(22) = r.KoliAkhir
                ' Rows.Add with an object array maps element i to column i.
                dt.Rows.Add(nr)
            Next
            ' Display names are swapped in only after the rows are added, so the field-name
            ' columns stay valid while the table is being filled.
            PrepareNewColName()
            ' Passes the filled table and the name pairs to Common.ReplaceColumnName, and whatever
            ' it returns is the value of this property.
            Return Common.ReplaceColumnName(dt, SubColNameList)
        End Get
    End Property
    ''' <summary>
    ''' Rebuilds SubColNameList as 23 pairs of column name and spaced header, in the DataTable's
    ''' column order.
    ''' </summary>
    Public Sub PrepareNewColName()
        ' The DataTable property calls this on every read, so clearing first keeps repeated calls
        ' from piling up duplicate pairs.
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("NoPengiriman", "No Pengiriman"))
        SubColNameList.Add(New SubsColName("TglPengiriman", "Tgl Pengiriman"))
        SubColNameList.Add(New SubsColName("TipeCustomer", "Tipe Customer"))
        SubColNameList.Add(New SubsColName("NamaCustomer", "Nama Customer"))
        SubColNameList.Add(New SubsColName("NamaPenerima", "Nama Penerima"))
        SubColNameList.Add(New SubsColName("AlamatPenerima", "Alamat Penerima"))
        SubColNameList.Add(New SubsColName("KodePickup", "Kode Pickup"))
        SubColNameList.Add(New SubsColName("PickupPoint", "Pickup Point"))
        SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
        SubColNameList.Add(New SubsColName("DestinationPoint", "Destination Point"))
        SubColNameList.Add(New SubsColName("KodeProduk", "Kode Produk"))
        SubColNameList.Add(New SubsColName("NamaProduk", "Nama Produk"))
        SubColNameList.Add(New SubsColName("FlagProduk", "Flag Produk"))
        SubColNameList.Add(New SubsColName("Qty", "Qty"))
        SubColNameList.Add(New SubsColName("BeratFinal", "Berat Final"))
        SubColNameList.Add(New SubsColName("PaketKonten", "Paket Konten"))
        SubColNameList.Add(New SubsColName("TotalBiayaKirim", "Total Biaya Kirim"))
        SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
        SubColNameList.Add(New SubsColName("NamaAgenPembuat", "Nama Agen Pembuat"))
        SubColNameList.Add(New SubsColName("KodeAgenPenerima", "Kode Agen Penerima"))
        SubColNameList.Add(New SubsColName("NamaAgenPenerima", "Nama Agen Penerima"))
        SubColNameList.Add(New SubsColName("FlagKoli", "Flag Koli"))
        SubColNameList.Add(New SubsColName("KoliAkhir", "Koli Akhir"))
    End Sub
    ''' <summary>
    ''' Standalone mode: SqlTransObj stays Nothing, so every call opens, uses and closes its own
    ''' connection built from this string.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub
    ''' <summary>
    ''' Transaction mode: the caller owns the SqlTrans and its connection, and this class never
    ''' opens, closes or disposes them. Every call reuses its SqlCmd and overwrites the text and
    ''' parameters, so calls must run one after another.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub
    ''' <summary>
    ''' Reads every row of the unfiltered select into Rows. Reports EMPTY for zero rows, SUCCESS
    ''' otherwise, and FAILED with the exception message on any error inside the Try.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim ret As New ExecutionResult
        ' cmd stays Nothing in transaction mode, and each later use of it is guarded by the same
        ' SqlTransObj test.
        Dim cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        ' Setup happens before the Try, so a failure to open the connection reaches the caller as
        ' an exception rather than a FAILED result.
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            ' Common.CommandTimeout is applied to every command in this class except the bulk
            ' copy, which keeps SqlBulkCopy's own timeout.
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FViewPengirimanPaketHariIniSA
            cmd.Connection.Open()
        Else
            ' Only type, timeout and text are set on the shared command; its connection and
            ' transaction are whatever the SqlTrans object gave it.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketHariIniSA
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clears parameters left over from an earlier parameterised call such as Insert or
                ' Update, since this select text takes none.
                SqlTransObj.SqlCmd.Parameters.Clear()
                ' No CommandBehavior is passed here, so closing the reader leaves the shared
                ' connection open for later calls in the same transaction.
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult replaces Rows and returns whether any row was read.
            ret.IsHasResult = AssignResult(Dr)
            ' The reader must be closed before the shared command is used again, because a
            ' connection allows only one open reader at a time by default.
            Dr.Close()
            Dr = Nothing
            ' EMPTY versus SUCCESS is decided from the Rows.Count that AssignResult just set. For
            ' example, two rows give SUCCESS with RowCount 2.
            If Rows.Count = 0 Then
                ret.Result = RESULTTYPE.EMPTY
            Else
                ret.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' Dr is Nothing when ExecuteReader itself failed, so this test avoids a second
            ' exception; a reader that failed partway through reading is closed here.
            If Dr IsNot Nothing Then Dr.Close()
            ret.MessageException = ex.Message
            ret.Result = RESULTTYPE.FAILED
        End Try
        ' In a single-line If, the statements after the colon belong to the Then. So Close and
        ' Dispose both run only in standalone mode, where cmd exists, and they also run after a
        ' failure because they sit outside the Try.
        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
        LastExecutionResult = ret
        Return ret
    End Function
    ''' <summary>
    ''' Same flow as GetData but with the key select text. IsKeyAvailable and the standalone path of
    ''' Update call it, and it replaces Rows and LastExecutionResult as a side effect.
    ''' </summary>
    Public Function GetDataByKey() As ExecutionResult
        Dim ret As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FViewPengirimanPaketHariIniSK
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketHariIniSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The key text takes no parameters, so the shared command's list is emptied before
                ' it runs.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' EMPTY here means no row came back. IsKeyAvailable looks at IsHasResult instead,
            ' which carries the same information.
            If Rows.Count = 0 Then
                ret.Result = RESULTTYPE.EMPTY
            Else
                ret.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ret.MessageException = ex.Message
            ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
        LastExecutionResult = ret
        Return ret
    End Function
    ''' <summary>
    ''' Filtered read: the Filter string becomes the WHERE predicate verbatim and is not
    ''' parameterised. It must be valid SQL for this table, and quoting any literal in it is up to
    ''' the caller.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim ret As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            ' For example, Filter "KodeAgen = 'AG01'" produces SELECT ... FROM
            ' [ViewPengirimanPaketHariIni] WHERE KodeAgen = 'AG01'. An empty Filter leaves no
            ' predicate after WHERE, so a non-empty condition is required.
            cmd.CommandText = String.Format(FViewPengirimanPaketHariIniSAF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            ' The same text is built on the shared command when in transaction mode.
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewPengirimanPaketHariIniSAF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ret.Result = RESULTTYPE.EMPTY
            Else
                ret.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ret.MessageException = ex.Message
            ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
        LastExecutionResult = ret
        Return ret
    End Function
    ''' <summary>
    ''' Like GetDataFilter, but caps the rows with TOP. NumberOfRows is formatted into the text as a
    ''' plain integer, so 10 gives SELECT TOP 10.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim ret As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            ' Filter fills {0}, the WHERE, and NumberOfRows fills {1}, the TOP, which is the
            ' reverse of their positions in the text. A count of 0 formats as TOP 0, returns no
            ' rows and ends as EMPTY.
            cmd.CommandText = String.Format(FViewPengirimanPaketHariIniSAFTOPN, Filter, NumberOfRows)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewPengirimanPaketHariIniSAFTOPN, Filter, NumberOfRows)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ret.Result = RESULTTYPE.EMPTY
            Else
                ret.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ret.MessageException = ex.Message
            ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
        LastExecutionResult = ret
        Return ret
    End Function
    ''' <summary>
    ''' Inserts one row from 23 loosely typed values, and any Nothing argument becomes a SQL NULL.
    ''' Rows from the batch's trailing select are loaded into Rows, and the result is SUCCESS
    ''' whenever no exception occurs, however many rows came back.
    ''' </summary>
    Public Function Insert(ByVal pNoPengiriman As Object, ByVal pTglPengiriman As Object, ByVal pTipeCustomer As Object, ByVal pNamaCustomer As Object, ByVal pNamaPenerima As Object, ByVal pAlamatPenerima As Object, ByVal pKodePickup As Object, ByVal pPickupPoint As Object, ByVal pKodeDestinasi As Object, ByVal pDestinationPoint As Object, ByVal pKodeProduk As Object, ByVal pNamaProduk As Object, ByVal pFlagProduk As Object, ByVal pQty As Object, ByVal pBeratFinal As Object, ByVal pPaketKonten As Object, ByVal pTotalBiayaKirim As Object, ByVal pKodeAgen As Object, ByVal pNamaAgenPembuat As Object, ByVal pKodeAgenPenerima As Object, ByVal pNamaAgenPenerima As Object, ByVal pFlagKoli As Object, ByVal pKoliAkhir As Object) As ExecutionResult
        Dim ret As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FViewPengirimanPaketHariIniI
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketHariIniI
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Each parameter is reached by position right after its Add, so the Add order must
                ' stay aligned with indexes 0 to 22. Inserting a new parameter in the middle would
                ' shift every later index.
                cmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                ' IIf evaluates both branches, which does no harm here because both are plain
                ' values. A value of the wrong kind, such as text for @pQty, fails when the
                ' command executes and comes back as FAILED.
                cmd.Parameters(0).Value = IIf(pNoPengiriman Is Nothing, DBNull.Value, pNoPengiriman)
                cmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
                cmd.Parameters(1).Value = IIf(pTglPengiriman Is Nothing, DBNull.Value, pTglPengiriman)
                cmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
                cmd.Parameters(2).Value = IIf(pTipeCustomer Is Nothing, DBNull.Value, pTipeCustomer)
                cmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
                cmd.Parameters(3).Value = IIf(pNamaCustomer Is Nothing, DBNull.Value, pNamaCustomer)
                cmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
                cmd.Parameters(4).Value = IIf(pNamaPenerima Is Nothing, DBNull.Value, pNamaPenerima)
                cmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
                cmd.Parameters(5).Value = IIf(pAlamatPenerima Is Nothing, DBNull.Value, pAlamatPenerima)
                cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                cmd.Parameters(6).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                cmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                cmd.Parameters(7).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
                cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                cmd.Parameters(8).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                cmd.Parameters(9).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
                cmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
                cmd.Parameters(10).Value = IIf(pKodeProduk Is Nothing, DBNull.Value, pKodeProduk)
                cmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
                cmd.Parameters(11).Value = IIf(pNamaProduk Is Nothing, DBNull.Value, pNamaProduk)
                cmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
                cmd.Parameters(12).Value = IIf(pFlagProduk Is Nothing, DBNull.Value, pFlagProduk)
                ' Qty and KoliAkhir are sent as Int, and BeratFinal and TotalBiayaKirim as
                ' Decimal, with no precision or scale set on the parameter.
                cmd.Parameters.Add("@pQty", SqlDbType.Int)
                cmd.Parameters(13).Value = IIf(pQty Is Nothing, DBNull.Value, pQty)
                cmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
                cmd.Parameters(14).Value = IIf(pBeratFinal Is Nothing, DBNull.Value, pBeratFinal)
                cmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
                cmd.Parameters(15).Value = IIf(pPaketKonten Is Nothing, DBNull.Value, pPaketKonten)
                cmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
                cmd.Parameters(16).Value = IIf(pTotalBiayaKirim Is Nothing, DBNull.Value, pTotalBiayaKirim)
                cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                cmd.Parameters(17).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                cmd.Parameters.Add("@pNamaAgenPembuat", SqlDbType.VarChar)
                cmd.Parameters(18).Value = IIf(pNamaAgenPembuat Is Nothing, DBNull.Value, pNamaAgenPembuat)
                cmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                cmd.Parameters(19).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
                cmd.Parameters.Add("@pNamaAgenPenerima", SqlDbType.VarChar)
                cmd.Parameters(20).Value = IIf(pNamaAgenPenerima Is Nothing, DBNull.Value, pNamaAgenPenerima)
                cmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
                cmd.Parameters(21).Value = IIf(pFlagKoli Is Nothing, DBNull.Value, pFlagKoli)
                cmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
                cmd.Parameters(22).Value = IIf(pKoliAkhir Is Nothing, DBNull.Value, pKoliAkhir)
                ' Executed as a reader because the batch ends in a select whose rows AssignResult
                ' reads.
                Dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command may still carry parameters from an earlier call, so it is
                ' cleared first to keep positional indexes 0 to 22 pointing at the parameters
                ' added here.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pNoPengiriman Is Nothing, DBNull.Value, pNoPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTglPengiriman Is Nothing, DBNull.Value, pTglPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pTipeCustomer Is Nothing, DBNull.Value, pTipeCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pNamaCustomer Is Nothing, DBNull.Value, pNamaCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pNamaPenerima Is Nothing, DBNull.Value, pNamaPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pAlamatPenerima Is Nothing, DBNull.Value, pAlamatPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pKodeProduk Is Nothing, DBNull.Value, pKodeProduk)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pNamaProduk Is Nothing, DBNull.Value, pNamaProduk)
                SqlTransObj.SqlCmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pFlagProduk Is Nothing, DBNull.Value, pFlagProduk)
                SqlTransObj.SqlCmd.Parameters.Add("@pQty", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pQty Is Nothing, DBNull.Value, pQty)
                SqlTransObj.SqlCmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pBeratFinal Is Nothing, DBNull.Value, pBeratFinal)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pPaketKonten Is Nothing, DBNull.Value, pPaketKonten)
                SqlTransObj.SqlCmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pTotalBiayaKirim Is Nothing, DBNull.Value, pTotalBiayaKirim)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgenPembuat", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pNamaAgenPembuat Is Nothing, DBNull.Value, pNamaAgenPembuat)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(20).Value = IIf(pNamaAgenPenerima Is Nothing, DBNull.Value, pNamaAgenPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(21).Value = IIf(pFlagKoli Is Nothing, DBNull.Value, pFlagKoli)
                SqlTransObj.SqlCmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(22).Value = IIf(pKoliAkhir Is Nothing, DBNull.Value, pKoliAkhir)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' Unlike the read methods there is no EMPTY outcome; IsHasResult tells whether the
            ' trailing select returned a row.
            ret.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ret.MessageException = ex.Message
            ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
        LastExecutionResult = ret
        Return ret
    End Function
    ''' <summary>
    ''' Runs the select-then-delete batch with no parameters. Rows receives whatever the leading
    ''' select returns, and the result is SUCCESS unless an exception occurs.
    ''' </summary>
    Public Function DeleteByKey() As ExecutionResult
        Dim ret As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FViewPengirimanPaketHariIniD
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketHariIniD
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Only the first result set is read here; the delete in the same batch completes when
            ' the reader is closed.
            ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ret.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ret.MessageException = ex.Message
            ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
        LastExecutionResult = ret
        Return ret
    End Function
    ''' <summary>
    ''' Deletes every row matching Filter after first returning them. {0} appears twice in the
    ''' template, so the same predicate text drives both statements.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim ret As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            ' For example, Filter "FlagKoli = 'Y'" expands to SELECT ... WHERE FlagKoli = 'Y';
            ' DELETE FROM [ViewPengirimanPaketHariIni] WHERE FlagKoli = 'Y';.
            cmd.CommandText = String.Format(FViewPengirimanPaketHariIniDF, Filter)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewPengirimanPaketHariIniDF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows then lists the deleted rows, and IsHasResult is False when nothing matched; the
            ' result stays SUCCESS either way.
            ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ret.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ret.MessageException = ex.Message
            ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
        LastExecutionResult = ret
        Return ret
    End Function
    ''' <summary>
    ''' Empties the whole table in one statement. When run on a transaction's command it belongs to
    ''' that transaction, so rolling the transaction back also undoes it.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim ret As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FViewPengirimanPaketHariIniT
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketHariIniT
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' ExecuteReader still works for a statement with no result set, in which case
                ' AssignResult only clears Rows and returns False.
                Dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ret.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ret.MessageException = ex.Message
            ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
        LastExecutionResult = ret
        Return ret
    End Function
    ''' <summary>
    ''' Loads the key row into the shared UpdateRow before Update. It clears Rows but adds nothing
    ''' to it, so RowCount is 0 afterwards, and IsHasResult is never assigned here.
    ''' </summary>
    Public Function BeginUpdate() As ExecutionResult
        Dim ret As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FViewPengirimanPaketHariIniSK
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketHariIniSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is emptied even though this method never refills it, so Row throws until
            ' another read runs.
            Rows.Clear()
            ' Each row read overwrites the same UpdateRow instance, so with several rows the last
            ' one wins. With none, UpdateRow keeps whatever it held before and the result is still
            ' SUCCESS.
            While Dr.Read
                With UpdateRow
                    ' Ordinal reads follow the select list order. Columns read without an IsDBNull
                    ' test (0, 7, 9, 11, 12, 15, 18, 20) are treated as required, because CType of
                    ' DBNull to String throws InvalidCastException and the method ends in FAILED.
                    .NoPengiriman = CType(Dr.Item(0), String)
                    ' IIf yields Nothing for a NULL cell, which converts to a DateTime? with no
                    ' value.
                    .TglPengiriman = CType(IIf(Dr.IsDBNull(1), Nothing, Dr.Item(1)), Global.System.DateTime?)
                    .TipeCustomer = CType(IIf(Dr.IsDBNull(2), Nothing, Dr.Item(2)), String)
                    .NamaCustomer = CType(IIf(Dr.IsDBNull(3), Nothing, Dr.Item(3)), String)
                    .NamaPenerima = CType(IIf(Dr.IsDBNull(4), Nothing, Dr.Item(4)), String)
                    .AlamatPenerima = CType(IIf(Dr.IsDBNull(5), Nothing, Dr.Item(5)), String)
                    .KodePickup = CType(IIf(Dr.IsDBNull(6), Nothing, Dr.Item(6)), String)
                    .PickupPoint = CType(Dr.Item(7), String)
                    .KodeDestinasi = CType(IIf(Dr.IsDBNull(8), Nothing, Dr.Item(8)), String)
                    .DestinationPoint = CType(Dr.Item(9), String)
                    .KodeProduk = CType(IIf(Dr.IsDBNull(10), Nothing, Dr.Item(10)), String)
                    .NamaProduk = CType(Dr.Item(11), String)
                    .FlagProduk = CType(Dr.Item(12), String)
                    ' A NULL Qty becomes 0, so Update later writes 0 back instead of NULL.
                    If Dr.IsDBNull(13) Then
                        .Qty = 0
                    Else
                        .Qty = CType(Dr.Item(13), Integer)
                    End If
                    If Dr.IsDBNull(14) Then
                        .BeratFinal = Nothing
                    Else
                        ' The value is converted through Double before Decimal, so the cell must
                        ' be convertible to Double and keeps only the precision a Double carries.
                        ' A NULL leaves BeratFinal as Nothing.
                        .BeratFinal = CType(CType(Dr.Item(14), Double), Decimal)
                    End If
                    .PaketKonten = CType(Dr.Item(15), String)
                    If Dr.IsDBNull(16) Then
                        .TotalBiayaKirim = Nothing
                    Else
                        .TotalBiayaKirim = CType(CType(Dr.Item(16), Double), Decimal)
                    End If
                    .KodeAgen = CType(IIf(Dr.IsDBNull(17), Nothing, Dr.Item(17)), String)
                    .NamaAgenPembuat = CType(Dr.Item(18), String)
                    .KodeAgenPenerima = CType(IIf(Dr.IsDBNull(19), Nothing, Dr.Item(19)), String)
                    .NamaAgenPenerima = CType(Dr.Item(20), String)
                    .FlagKoli = CType(IIf(Dr.IsDBNull(21), Nothing, Dr.Item(21)), String)
                    If Dr.IsDBNull(22) Then
                        .KoliAkhir = 0
                    Else
                        .KoliAkhir = CType(Dr.Item(22), Integer)
                    End If
                End With
            End While
            Dr.Close()
            Dr = Nothing
            ' SUCCESS is reported whether zero, one or several rows were read.
            ret.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ret.MessageException = ex.Message
            ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
        LastExecutionResult = ret
        Return ret
    End Function
    ''' <summary>
    ''' Reads every value from UpdateRow, so whatever BeginUpdate loaded plus any caller edits is
    ''' what gets written. The batch's trailing select is then loaded into Rows.
    ''' </summary>
    Public Function Update() As ExecutionResult
        Dim ret As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            cmd.CommandText = FViewPengirimanPaketHariIniU
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketHariIniU
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Standalone path only: runs the key read on its own separate connection before
                ' this command executes, replacing Rows and LastExecutionResult. On success both
                ' are replaced again below, and the transaction path skips this call.
                GetDataByKey()
                cmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                ' NoPengiriman, PickupPoint, DestinationPoint, NamaProduk, FlagProduk,
                ' PaketKonten, NamaAgenPembuat and NamaAgenPenerima are passed with no
                ' Nothing-to-DBNull mapping. These are the same columns the row loaders read
                ' without a null test.
                cmd.Parameters(0).Value = UpdateRow.NoPengiriman
                cmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
                cmd.Parameters(1).Value = IIf(UpdateRow.TglPengiriman Is Nothing, DBNull.Value, UpdateRow.TglPengiriman)
                cmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
                cmd.Parameters(2).Value = IIf(UpdateRow.TipeCustomer Is Nothing, DBNull.Value, UpdateRow.TipeCustomer)
                cmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
                cmd.Parameters(3).Value = IIf(UpdateRow.NamaCustomer Is Nothing, DBNull.Value, UpdateRow.NamaCustomer)
                cmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
                cmd.Parameters(4).Value = IIf(UpdateRow.NamaPenerima Is Nothing, DBNull.Value, UpdateRow.NamaPenerima)
                cmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
                cmd.Parameters(5).Value = IIf(UpdateRow.AlamatPenerima Is Nothing, DBNull.Value, UpdateRow.AlamatPenerima)
                cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                cmd.Parameters(6).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
                cmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                cmd.Parameters(7).Value = UpdateRow.PickupPoint
                cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                cmd.Parameters(8).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                cmd.Parameters(9).Value = UpdateRow.DestinationPoint
                cmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
                cmd.Parameters(10).Value = IIf(UpdateRow.KodeProduk Is Nothing, DBNull.Value, UpdateRow.KodeProduk)
                cmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
                cmd.Parameters(11).Value = UpdateRow.NamaProduk
                cmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
                cmd.Parameters(12).Value = UpdateRow.FlagProduk
                cmd.Parameters.Add("@pQty", SqlDbType.Int)
                ' Qty and KoliAkhir are passed as they are. The loaders turn NULL into 0, so a row
                ' read with NULL here is written back as 0.
                cmd.Parameters(13).Value = UpdateRow.Qty
                cmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
                cmd.Parameters(14).Value = UpdateRow.BeratFinal
                cmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
                cmd.Parameters(15).Value = UpdateRow.PaketKonten
                cmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
                cmd.Parameters(16).Value = IIf(UpdateRow.TotalBiayaKirim Is Nothing, DBNull.Value, UpdateRow.TotalBiayaKirim)
                cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                cmd.Parameters(17).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                cmd.Parameters.Add("@pNamaAgenPembuat", SqlDbType.VarChar)
                cmd.Parameters(18).Value = UpdateRow.NamaAgenPembuat
                cmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                cmd.Parameters(19).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerima)
                cmd.Parameters.Add("@pNamaAgenPenerima", SqlDbType.VarChar)
                cmd.Parameters(20).Value = UpdateRow.NamaAgenPenerima
                cmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
                cmd.Parameters(21).Value = IIf(UpdateRow.FlagKoli Is Nothing, DBNull.Value, UpdateRow.FlagKoli)
                cmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
                cmd.Parameters(22).Value = UpdateRow.KoliAkhir
                Dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Parameters are cleared and re-added in the same positional order as in the
                ' standalone branch.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = UpdateRow.NoPengiriman
                SqlTransObj.SqlCmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(UpdateRow.TglPengiriman Is Nothing, DBNull.Value, UpdateRow.TglPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.TipeCustomer Is Nothing, DBNull.Value, UpdateRow.TipeCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.NamaCustomer Is Nothing, DBNull.Value, UpdateRow.NamaCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.NamaPenerima Is Nothing, DBNull.Value, UpdateRow.NamaPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.AlamatPenerima Is Nothing, DBNull.Value, UpdateRow.AlamatPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = UpdateRow.PickupPoint
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = UpdateRow.DestinationPoint
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.KodeProduk Is Nothing, DBNull.Value, UpdateRow.KodeProduk)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = UpdateRow.NamaProduk
                SqlTransObj.SqlCmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = UpdateRow.FlagProduk
                SqlTransObj.SqlCmd.Parameters.Add("@pQty", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(13).Value = UpdateRow.Qty
                SqlTransObj.SqlCmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(14).Value = UpdateRow.BeratFinal
                SqlTransObj.SqlCmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = UpdateRow.PaketKonten
                SqlTransObj.SqlCmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.TotalBiayaKirim Is Nothing, DBNull.Value, UpdateRow.TotalBiayaKirim)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgenPembuat", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = UpdateRow.NamaAgenPembuat
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(20).Value = UpdateRow.NamaAgenPenerima
                SqlTransObj.SqlCmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(21).Value = IIf(UpdateRow.FlagKoli Is Nothing, DBNull.Value, UpdateRow.FlagKoli)
                SqlTransObj.SqlCmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(22).Value = UpdateRow.KoliAkhir
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows receives the rows from the select that follows the update in the batch.
            ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ret.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ret.MessageException = ex.Message
            ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
        LastExecutionResult = ret
        Return ret
    End Function
    ''' <summary>
    ''' Bulk update by predicate: Filter is the WHERE for both statements and SetValues is the raw
    ''' SET list, such as "Qty = 2, FlagKoli = 'Y'". Neither is parameterised.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim ret As New ExecutionResult
        Dim cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            cmd = New SqlCommand
            cmd.Connection = New SqlConnection(ConnectionString)
            cmd.CommandType = CommandType.Text
            cmd.CommandTimeout = Common.CommandTimeout
            ' Filter is argument {0} and SetValues is {1}, matching the template; swapping them
            ' would put the SET list into both WHERE clauses.
            cmd.CommandText = String.Format(FViewPengirimanPaketHariIniUF, Filter, SetValues)
            cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewPengirimanPaketHariIniUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows holds the matching rows as they were before the update, and IsHasResult tells
            ' whether anything matched.
            ret.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ret.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ret.MessageException = ex.Message
            ret.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then cmd.Connection.Close() : cmd.Dispose()
        LastExecutionResult = ret
        Return ret
    End Function
    ''' <summary>
    ''' Copies all queued InsertRow entries to the table in one SqlBulkCopy pass, then empties the
    ''' queue. Rows and UpdateRow are not touched.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim ret As New ExecutionResult
        Try
            ' These columns are untyped, so they default to String, and SqlBulkCopy converts the
            ' values to the destination types during the copy.
            Dim dt As New DataTable("ViewPengirimanPaketHariIni")
            dt.Columns.Add("NoPengiriman")
            dt.Columns.Add("TglPengiriman")
            dt.Columns.Add("TipeCustomer")
            dt.Columns.Add("NamaCustomer")
            dt.Columns.Add("NamaPenerima")
            dt.Columns.Add("AlamatPenerima")
            dt.Columns.Add("KodePickup")
            dt.Columns.Add("PickupPoint")
            dt.Columns.Add("KodeDestinasi")
            dt.Columns.Add("DestinationPoint")
            dt.Columns.Add("KodeProduk")
            dt.Columns.Add("NamaProduk")
            dt.Columns.Add("FlagProduk")
            dt.Columns.Add("Qty")
            dt.Columns.Add("BeratFinal")
            dt.Columns.Add("PaketKonten")
            dt.Columns.Add("TotalBiayaKirim")
            dt.Columns.Add("KodeAgen")
            dt.Columns.Add("NamaAgenPembuat")
            dt.Columns.Add("KodeAgenPenerima")
            dt.Columns.Add("NamaAgenPenerima")
            dt.Columns.Add("FlagKoli")
            dt.Columns.Add("KoliAkhir")
            For Each r As ViewPengirimanPaketHariIniRow In InsertRow
                ' RowArray supplies each row's values by position, so its element order must match
                ' the 23 columns above. With no ColumnMappings set, SqlBulkCopy also maps by
                ' position onto the destination columns.
                dt.Rows.Add(r.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                ' Standalone path: the Using blocks close the connection and release the bulk
                ' copier even when WriteToServer throws.
                Using SqlCon As New SqlConnection(ConnectionString)
                    SqlCon.Open()
                    Using SqlBulk As New SqlBulkCopy(SqlCon)
                        SqlBulk.DestinationTableName = "ViewPengirimanPaketHariIni"
                        SqlBulk.WriteToServer(dt)
                    End Using
                    dt.Dispose()
                    ret.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Transaction path: the copy runs on the caller's connection inside its
                ' transaction, so it commits or rolls back together with the other work there.
                Using SqlBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    SqlBulk.DestinationTableName = "ViewPengirimanPaketHariIni"
                    SqlBulk.WriteToServer(dt)
                End Using
                dt.Dispose()
                ret.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only after a successful write, so on failure InsertRow keeps its rows and a
            ' later BulkInsert sends them again.
            InsertRow.Clear()
        Catch ex As Exception
            ret.MessageException = ex.Message
            ret.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = ret
        Return ret
    End Function
    ''' <summary>
    ''' Returns whether the key read found at least one row. It has the side effects of
    ''' GetDataByKey, replacing Rows and LastExecutionResult.
    ''' </summary>
    Public Function IsKeyAvailable() As Boolean
        Try
            Dim ret As ExecutionResult = GetDataByKey()
            If ret.IsHasResult = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' GetDataByKey returns its caught errors as a FAILED result, so only exceptions it
            ' lets escape, such as a failed connection open, reach this rethrow. Throw with no
            ' argument keeps the original stack trace.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Shared row loader: clears Rows, then builds one row object per reader record by ordinal
    ''' position 0 to 22. Every select list feeding it must keep the column order of the templates
    ''' above, and since it is public, a caller may pass any open reader with that layout.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        ' Because Rows is cleared first, a failed read leaves it holding only the rows added
        ' before the exception, never rows from an earlier call.
        Rows.Clear()
        While Dr.Read
            Dim r As New ViewPengirimanPaketHariIniRow
            ' Column 0 has no null test, so a NULL NoPengiriman makes CType throw, and the calling
            ' method's Catch turns that into FAILED.
            r.NoPengiriman = CType(Dr.Item(0), String)
            r.TglPengiriman = CType(IIf(Dr.IsDBNull(1), Nothing, Dr.Item(1)), Global.System.DateTime?)
            r.TipeCustomer = CType(IIf(Dr.IsDBNull(2), Nothing, Dr.Item(2)), String)
            r.NamaCustomer = CType(IIf(Dr.IsDBNull(3), Nothing, Dr.Item(3)), String)
            r.NamaPenerima = CType(IIf(Dr.IsDBNull(4), Nothing, Dr.Item(4)), String)
            r.AlamatPenerima = CType(IIf(Dr.IsDBNull(5), Nothing, Dr.Item(5)), String)
            r.KodePickup = CType(IIf(Dr.IsDBNull(6), Nothing, Dr.Item(6)), String)
            ' PickupPoint is read without an IsDBNull test, as are DestinationPoint, NamaProduk,
            ' FlagProduk, PaketKonten, NamaAgenPembuat and NamaAgenPenerima below, so a NULL in
            ' any of them fails the whole read the same way.
            r.PickupPoint = CType(Dr.Item(7), String)
            r.KodeDestinasi = CType(IIf(Dr.IsDBNull(8), Nothing, Dr.Item(8)), String)
            r.DestinationPoint = CType(Dr.Item(9), String)
            r.KodeProduk = CType(IIf(Dr.IsDBNull(10), Nothing, Dr.Item(10)), String)
            r.NamaProduk = CType(Dr.Item(11), String)
            r.FlagProduk = CType(Dr.Item(12), String)
            ' The integer columns default to 0 on NULL, while the decimal columns below stay
            ' Nothing.
            If Dr.IsDBNull(13) Then
                r.Qty = 0
            Else
                r.Qty = CType(Dr.Item(13), Integer)
            End If
            If Dr.IsDBNull(14) Then
                r.BeratFinal = Nothing
            Else
                ' For example, a cell holding 12.5 becomes Double 12.5 and then Decimal 12.5;
                ' values needing more than a Double's precision come back rounded.
                r.BeratFinal = CType(CType(Dr.Item(14), Double), Decimal)
            End If
            r.PaketKonten = CType(Dr.Item(15), String)
            If Dr.IsDBNull(16) Then
                r.TotalBiayaKirim = Nothing
            Else
                r.TotalBiayaKirim = CType(CType(Dr.Item(16), Double), Decimal)
            End If
            r.KodeAgen = CType(IIf(Dr.IsDBNull(17), Nothing, Dr.Item(17)), String)
            r.NamaAgenPembuat = CType(Dr.Item(18), String)
            r.KodeAgenPenerima = CType(IIf(Dr.IsDBNull(19), Nothing, Dr.Item(19)), String)
            r.NamaAgenPenerima = CType(Dr.Item(20), String)
            r.FlagKoli = CType(IIf(Dr.IsDBNull(21), Nothing, Dr.Item(21)), String)
            If Dr.IsDBNull(22) Then
                r.KoliAkhir = 0
            Else
                r.KoliAkhir = CType(Dr.Item(22), Integer)
            End If
            ' Only fully converted rows are added, so one bad record stops the loop with the
            ' earlier rows already in Rows.
            Rows.Add(r)
        End While
        ' The return value is simply Rows.Count > 0, which callers store in IsHasResult.
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
