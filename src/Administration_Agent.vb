Imports System.Data.SqlClient

''' <summary>
''' Gives callers one method per SQL operation on the Administration_Agent table: keyed and filtered
''' reads, inserts, deletes, truncate, keyed and filtered updates, and a bulk copy of queued rows.
''' Each operation runs either on its own connection built from ConnectionString or on the objects
''' of the SqlTrans passed to the second constructor. The records each query returns go through
''' AssignResult into the public Rows list. A keyed update needs a fixed order of calls: BeginUpdate
''' loads one row into UpdateRow and remembers its key, the caller edits UpdateRow, then Update or
''' UpdateNoSelect writes it back under the remembered key.
''' </summary>
Public Class Administration_Agent

    ''' <summary>
    ''' Read only on the standalone path: each method that opens its own connection builds a new
    ''' SqlConnection from this value. It stays empty when the transaction constructor is used.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the standalone path. With the default CloseConnection,
    ''' closing the reader also closes the private connection. Readers opened on the SqlTransObj
    ''' command are executed without it, so its value has no effect there.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Replaced by most operations just before they return, including after a caught failure, so
    ''' callers can check the last outcome without keeping the returned value. The early returns in
    ''' Update and UpdateNoSelect leave it unchanged.
    ''' </summary>
    Public LastExecutionResult As RensaTix.ExecutionResult = New RensaTix.ExecutionResult
    ''' <summary>
    ''' Output of the reader-based methods. AssignResult clears and refills it on each of those
    ''' calls, so its content belongs to whichever of them ran last.
    ''' </summary>
    Public Rows As List(Of RensaTix.Administration_AgentRow) = New List(Of RensaTix.Administration_AgentRow)
    ''' <summary>
    ''' Edit buffer for keyed updates. BeginUpdate replaces it with the fetched row, and Update and
    ''' UpdateNoSelect read every column value they write from it.
    ''' </summary>
    Public UpdateRow As RensaTix.Administration_AgentRow = New RensaTix.Administration_AgentRow
    ''' <summary>
    ''' Queue of rows for BulkInsert. Callers add rows here, and only a successful BulkInsert
    ''' empties it.
    ''' </summary>
    Public InsertRow As List(Of RensaTix.Administration_AgentRow) = New List(Of RensaTix.Administration_AgentRow)
    ''' <summary>
    ''' Pairs of stored column name and display label. PrepareNewColName rebuilds it each time the
    ''' DataTable property is read.
    ''' </summary>
    Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
    ''' <summary>
    ''' Set only by the second constructor. When it is not Nothing, each database method uses its
    ''' command instead of creating and disposing one of its own; BulkInsert uses its connection and
    ''' transaction instead. This class never disposes these objects.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Key remembered by BeginUpdate and used as the WHERE target of Update and UpdateNoSelect. It
    ''' starts as Nothing, so calling Update before any BeginUpdate returns without touching the
    ''' database.
    ''' </summary>
    Private pkKodeAgen As String = Nothing
    ''' <summary>
    ''' Every SELECT in these statements lists the same 28 columns in this order. AssignResult and
    ''' BeginUpdate read the values by ordinal 0 to 27, so reordering or inserting a column here
    ''' without changing those readers shifts values into the wrong fields.
    ''' </summary>
    Private FAdministration_AgentSA As String = "SELECT [KodeAgen], [NamaAgen], [LokasiAgen], [PenanggungJawab], [NoTlp], [TglBerlakuSertifikat], [TglBerakhirSertifikat], [FotoSertifikat], [WarnaBangku], [KodePickup], [Komisi], [HandlingPassenger], [PrefixCode], [CB], [CO], [MB], [MO], [PengirimanPaket], [PenerimaanPaket], [PersenPengirimanPaket], [PersenPenerimaanPaket], [KodeDestinasi], [PenjualanTiket], [Divisi], [Wilayah], [OtherFee], [FoodFee], [AgentFee] FROM [Administration_Agent];"
    ''' <summary>
    ''' {0} is replaced by the raw WHERE predicate from GetDataFilter.
    ''' </summary>
    Private FAdministration_AgentSAF As String = "SELECT [KodeAgen], [NamaAgen], [LokasiAgen], [PenanggungJawab], [NoTlp], [TglBerlakuSertifikat], [TglBerakhirSertifikat], [FotoSertifikat], [WarnaBangku], [KodePickup], [Komisi], [HandlingPassenger], [PrefixCode], [CB], [CO], [MB], [MO], [PengirimanPaket], [PenerimaanPaket], [PersenPengirimanPaket], [PersenPenerimaanPaket], [KodeDestinasi], [PenjualanTiket], [Divisi], [Wilayah], [OtherFee], [FoodFee], [AgentFee] FROM [Administration_Agent] WHERE {0};"
    ''' <summary>
    ''' {0} is the raw predicate and {1} the row cap, both filled by GetDataFilterTopN.
    ''' </summary>
    Private FAdministration_AgentSAFTOPN As String = "SELECT TOP {1} [KodeAgen], [NamaAgen], [LokasiAgen], [PenanggungJawab], [NoTlp], [TglBerlakuSertifikat], [TglBerakhirSertifikat], [FotoSertifikat], [WarnaBangku], [KodePickup], [Komisi], [HandlingPassenger], [PrefixCode], [CB], [CO], [MB], [MO], [PengirimanPaket], [PenerimaanPaket], [PersenPengirimanPaket], [PersenPenerimaanPaket], [KodeDestinasi], [PenjualanTiket], [Divisi], [Wilayah], [OtherFee], [FoodFee], [AgentFee] FROM [Administration_Agent] WHERE {0};"
    Private FAdministration_AgentSK As String = "SELECT [KodeAgen], [NamaAgen], [LokasiAgen], [PenanggungJawab], [NoTlp], [TglBerlakuSertifikat], [TglBerakhirSertifikat], [FotoSertifikat], [WarnaBangku], [KodePickup], [Komisi], [HandlingPassenger], [PrefixCode], [CB], [CO], [MB], [MO], [PengirimanPaket], [PenerimaanPaket], [PersenPengirimanPaket], [PersenPenerimaanPaket], [KodeDestinasi], [PenjualanTiket], [Divisi], [Wilayah], [OtherFee], [FoodFee], [AgentFee] FROM [Administration_Agent] WHERE [KodeAgen] = @pKodeAgen;"
    ''' <summary>
    ''' Inserts the row and then selects it again by the same key in one batch. The reader's only
    ''' result set is therefore the row as the server stored it, after conversion to the column
    ''' types.
    ''' </summary>
    Private FAdministration_AgentI As String = "INSERT INTO [Administration_Agent] ([KodeAgen], [NamaAgen], [LokasiAgen], [PenanggungJawab], [NoTlp], [TglBerlakuSertifikat], [TglBerakhirSertifikat], [FotoSertifikat], [WarnaBangku], [KodePickup], [Komisi], [HandlingPassenger], [PrefixCode], [CB], [CO], [MB], [MO], [PengirimanPaket], [PenerimaanPaket], [PersenPengirimanPaket], [PersenPenerimaanPaket], [KodeDestinasi], [PenjualanTiket], [Divisi], [Wilayah], [OtherFee], [FoodFee], [AgentFee]) VALUES (@pKodeAgen, @pNamaAgen, @pLokasiAgen, @pPenanggungJawab, @pNoTlp, @pTglBerlakuSertifikat, @pTglBerakhirSertifikat, @pFotoSertifikat, @pWarnaBangku, @pKodePickup, @pKomisi, @pHandlingPassenger, @pPrefixCode, @pCB, @pCO, @pMB, @pMO, @pPengirimanPaket, @pPenerimaanPaket, @pPersenPengirimanPaket, @pPersenPenerimaanPaket, @pKodeDestinasi, @pPenjualanTiket, @pDivisi, @pWilayah, @pOtherFee, @pFoodFee, @pAgentFee); SELECT [KodeAgen], [NamaAgen], [LokasiAgen], [PenanggungJawab], [NoTlp], [TglBerlakuSertifikat], [TglBerakhirSertifikat], [FotoSertifikat], [WarnaBangku], [KodePickup], [Komisi], [HandlingPassenger], [PrefixCode], [CB], [CO], [MB], [MO], [PengirimanPaket], [PenerimaanPaket], [PersenPengirimanPaket], [PersenPenerimaanPaket], [KodeDestinasi], [PenjualanTiket], [Divisi], [Wilayah], [OtherFee], [FoodFee], [AgentFee] FROM [Administration_Agent] WHERE [KodeAgen] = @pKodeAgen;"
    ''' <summary>
    ''' Used by InsertNoSelect. The batch has no SELECT, so the reader gets no result set.
    ''' </summary>
    Private FAdministration_AgentI_NS As String = "INSERT INTO [Administration_Agent] ([KodeAgen], [NamaAgen], [LokasiAgen], [PenanggungJawab], [NoTlp], [TglBerlakuSertifikat], [TglBerakhirSertifikat], [FotoSertifikat], [WarnaBangku], [KodePickup], [Komisi], [HandlingPassenger], [PrefixCode], [CB], [CO], [MB], [MO], [PengirimanPaket], [PenerimaanPaket], [PersenPengirimanPaket], [PersenPenerimaanPaket], [KodeDestinasi], [PenjualanTiket], [Divisi], [Wilayah], [OtherFee], [FoodFee], [AgentFee]) VALUES (@pKodeAgen, @pNamaAgen, @pLokasiAgen, @pPenanggungJawab, @pNoTlp, @pTglBerlakuSertifikat, @pTglBerakhirSertifikat, @pFotoSertifikat, @pWarnaBangku, @pKodePickup, @pKomisi, @pHandlingPassenger, @pPrefixCode, @pCB, @pCO, @pMB, @pMO, @pPengirimanPaket, @pPenerimaanPaket, @pPersenPengirimanPaket, @pPersenPenerimaanPaket, @pKodeDestinasi, @pPenjualanTiket, @pDivisi, @pWilayah, @pOtherFee, @pFoodFee, @pAgentFee);"
    ''' <summary>
    ''' The SELECT comes before the DELETE, so the rows can still be read before they are removed.
    ''' AssignResult reads only this first result set.
    ''' </summary>
    Private FAdministration_AgentD As String = "SELECT [KodeAgen], [NamaAgen], [LokasiAgen], [PenanggungJawab], [NoTlp], [TglBerlakuSertifikat], [TglBerakhirSertifikat], [FotoSertifikat], [WarnaBangku], [KodePickup], [Komisi], [HandlingPassenger], [PrefixCode], [CB], [CO], [MB], [MO], [PengirimanPaket], [PenerimaanPaket], [PersenPengirimanPaket], [PersenPenerimaanPaket], [KodeDestinasi], [PenjualanTiket], [Divisi], [Wilayah], [OtherFee], [FoodFee], [AgentFee] FROM [Administration_Agent] WHERE [KodeAgen] = @pKodeAgen; DELETE FROM [Administration_Agent] WHERE [KodeAgen] = @pKodeAgen;"
    ''' <summary>
    ''' {0} appears in both statements, so the rows returned are the ones the DELETE targets.
    ''' </summary>
    Private FAdministration_AgentDF As String = "SELECT [KodeAgen], [NamaAgen], [LokasiAgen], [PenanggungJawab], [NoTlp], [TglBerlakuSertifikat], [TglBerakhirSertifikat], [FotoSertifikat], [WarnaBangku], [KodePickup], [Komisi], [HandlingPassenger], [PrefixCode], [CB], [CO], [MB], [MO], [PengirimanPaket], [PenerimaanPaket], [PersenPengirimanPaket], [PersenPenerimaanPaket], [KodeDestinasi], [PenjualanTiket], [Divisi], [Wilayah], [OtherFee], [FoodFee], [AgentFee] FROM [Administration_Agent] WHERE {0}; DELETE FROM [Administration_Agent] WHERE {0};"
    ''' <summary>
    ''' Used by Truncate. It removes every row without a WHERE clause and returns no result set.
    ''' </summary>
    Private FAdministration_AgentT As String = "TRUNCATE TABLE [Administration_Agent];"
    Private FAdministration_AgentU As String = "UPDATE [Administration_Agent] SET [KodeAgen] = @ppkKodeAgen, [NamaAgen] = @pNamaAgen, [LokasiAgen] = @pLokasiAgen, [PenanggungJawab] = @pPenanggungJawab, [NoTlp] = @pNoTlp, [TglBerlakuSertifikat] = @pTglBerlakuSertifikat, [TglBerakhirSertifikat] = @pTglBerakhirSertifikat, [FotoSertifikat] = @pFotoSertifikat, [WarnaBangku] = @pWarnaBangku, [KodePickup] = @pKodePickup, [Komisi] = @pKomisi, [HandlingPassenger] = @pHandlingPassenger, [PrefixCode] = @pPrefixCode, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [PengirimanPaket] = @pPengirimanPaket, [PenerimaanPaket] = @pPenerimaanPaket, [PersenPengirimanPaket] = @pPersenPengirimanPaket, [PersenPenerimaanPaket] = @pPersenPenerimaanPaket, [KodeDestinasi] = @pKodeDestinasi, [PenjualanTiket] = @pPenjualanTiket, [Divisi] = @pDivisi, [Wilayah] = @pWilayah, [OtherFee] = @pOtherFee, [FoodFee] = @pFoodFee, [AgentFee] = @pAgentFee WHERE [KodeAgen] = @pkKodeAgen; SELECT [KodeAgen], [NamaAgen], [LokasiAgen], [PenanggungJawab], [NoTlp], [TglBerlakuSertifikat], [TglBerakhirSertifikat], [FotoSertifikat], [WarnaBangku], [KodePickup], [Komisi], [HandlingPassenger], [PrefixCode], [CB], [CO], [MB], [MO], [PengirimanPaket], [PenerimaanPaket], [PersenPengirimanPaket], [PersenPenerimaanPaket], [KodeDestinasi], [PenjualanTiket], [Divisi], [Wilayah], [OtherFee], [FoodFee], [AgentFee] FROM [Administration_Agent] WHERE [KodeAgen] = @ppkKodeAgen;"
    ''' <summary>
    ''' Same UPDATE without the trailing SELECT, used by UpdateNoSelect.
    ''' </summary>
    Private FAdministration_AgentU_NS As String = "UPDATE [Administration_Agent] SET [KodeAgen] = @ppkKodeAgen, [NamaAgen] = @pNamaAgen, [LokasiAgen] = @pLokasiAgen, [PenanggungJawab] = @pPenanggungJawab, [NoTlp] = @pNoTlp, [TglBerlakuSertifikat] = @pTglBerlakuSertifikat, [TglBerakhirSertifikat] = @pTglBerakhirSertifikat, [FotoSertifikat] = @pFotoSertifikat, [WarnaBangku] = @pWarnaBangku, [KodePickup] = @pKodePickup, [Komisi] = @pKomisi, [HandlingPassenger] = @pHandlingPassenger, [PrefixCode] = @pPrefixCode, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [PengirimanPaket] = @pPengirimanPaket, [PenerimaanPaket] = @pPenerimaanPaket, [PersenPengirimanPaket] = @pPersenPengirimanPaket, [PersenPenerimaanPaket] = @pPersenPenerimaanPaket, [KodeDestinasi] = @pKodeDestinasi, [PenjualanTiket] = @pPenjualanTiket, [Divisi] = @pDivisi, [Wilayah] = @pWilayah, [OtherFee] = @pOtherFee, [FoodFee] = @pFoodFee, [AgentFee] = @pAgentFee WHERE [KodeAgen] = @pkKodeAgen;"
    ''' <summary>
    ''' {0} is the predicate used by both statements and {1} a raw SET list. Because the SELECT runs
    ''' first, Rows receives the matching rows with their values from before the update.
    ''' </summary>
    Private FAdministration_AgentUF As String = "SELECT [KodeAgen], [NamaAgen], [LokasiAgen], [PenanggungJawab], [NoTlp], [TglBerlakuSertifikat], [TglBerakhirSertifikat], [FotoSertifikat], [WarnaBangku], [KodePickup], [Komisi], [HandlingPassenger], [PrefixCode], [CB], [CO], [MB], [MO], [PengirimanPaket], [PenerimaanPaket], [PersenPengirimanPaket], [PersenPenerimaanPaket], [KodeDestinasi], [PenjualanTiket], [Divisi], [Wilayah], [OtherFee], [FoodFee], [AgentFee] FROM [Administration_Agent] WHERE {0}; UPDATE [Administration_Agent] SET {1} WHERE {0};"

    ''' <summary>
    ''' Shortcut to the first fetched row. On an empty Rows the List indexer throws
    ''' ArgumentOutOfRangeException, so check RowCount or the RESULTTYPE first.
    ''' </summary>
    ReadOnly Property Row() As RensaTix.Administration_AgentRow
        Get
            Return Rows(0)
        End Get
    End Property

    ''' <summary>
    ''' Number of rows held from the last reader-based call. It is 0 after BeginUpdate and after a
    ''' successful InsertNoSelect, Truncate or UpdateNoSelect, because those leave Rows empty.
    ''' </summary>
    ReadOnly Property RowCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new typed DataTable from the current Rows on every read, so it shows whichever
    ''' operation last filled Rows. Values are copied into the table cells, so edits to the returned
    ''' table do not change the row objects in Rows.
    ''' </summary>
    ReadOnly Property Administration_AgentDataTable As DataTable
        Get
            'Prepare the table structure
            Dim ResultTable As DataTable = New DataTable("Administration_Agent")
            ' Column types follow the values the rows carry: text as String, the two certificate
            ' dates and CO and MO as DateTime, Komisi, the two Persen columns, OtherFee and
            ' AgentFee as Decimal, and HandlingPassenger as Integer.
            ResultTable.Columns.Add("KodeAgen", GetType(String))
            ResultTable.Columns.Add("NamaAgen", GetType(String))
            ResultTable.Columns.Add("LokasiAgen", GetType(String))
            ResultTable.Columns.Add("PenanggungJawab", GetType(String))
            ResultTable.Columns.Add("NoTlp", GetType(String))
            ResultTable.Columns.Add("TglBerlakuSertifikat", GetType(DateTime))
            ResultTable.Columns.Add("TglBerakhirSertifikat", GetType(DateTime))
            ResultTable.Columns.Add("FotoSertifikat", GetType(String))
            ResultTable.Columns.Add("WarnaBangku", GetType(String))
            ResultTable.Columns.Add("KodePickup", GetType(String))
            ResultTable.Columns.Add("Komisi", GetType(Decimal))
            ResultTable.Columns.Add("HandlingPassenger", GetType(Integer))
            ResultTable.Columns.Add("PrefixCode", GetType(String))
            ResultTable.Columns.Add("CB", GetType(String))
            ResultTable.Columns.Add("CO", GetType(DateTime))
            ResultTable.Columns.Add("MB", GetType(String))
            ResultTable.Columns.Add("MO", GetType(DateTime))
            ResultTable.Columns.Add("PengirimanPaket", GetType(String))
            ResultTable.Columns.Add("PenerimaanPaket", GetType(String))
            ResultTable.Columns.Add("PersenPengirimanPaket", GetType(Decimal))
            ResultTable.Columns.Add("PersenPenerimaanPaket", GetType(Decimal))
            ResultTable.Columns.Add("KodeDestinasi", GetType(String))
            ResultTable.Columns.Add("PenjualanTiket", GetType(String))
            ResultTable.Columns.Add("Divisi", GetType(String))
            ResultTable.Columns.Add("Wilayah", GetType(String))
            ResultTable.Columns.Add("OtherFee", GetType(Decimal))
            ResultTable.Columns.Add("FoodFee", GetType(String))
            ResultTable.Columns.Add("AgentFee", GetType(Decimal))
            'fill the row
            For Each Dr As Administration_AgentRow In Rows
                ' Values are listed in the same order as the Columns.Add calls above. The array is
                ' matched to columns by position, so a reordered column list would put values
                ' under the wrong headings or fail on type conversion.
                Dim NewRow() As Object = {Dr.KodeAgen, Dr.NamaAgen, Dr.LokasiAgen, Dr.PenanggungJawab, Dr.NoTlp, Dr.TglBerlakuSertifikat, Dr.TglBerakhirSertifikat, Dr.FotoSertifikat, Dr.WarnaBangku, Dr.KodePickup, Dr.Komisi, Dr.HandlingPassenger, Dr.PrefixCode, Dr.CB, Dr.CO, Dr.MB, Dr.MO, Dr.PengirimanPaket, Dr.PenerimaanPaket, Dr.PersenPengirimanPaket, Dr.PersenPenerimaanPaket, Dr.KodeDestinasi, Dr.PenjualanTiket, Dr.Divisi, Dr.Wilayah, Dr.OtherFee, Dr.FoodFee, Dr.AgentFee}
                ResultTable.Rows.Add(NewRow)
            Next
            'return table
            PrepareNewColName()
            ' The name pairs are rebuilt just before the table is passed on. Callers get whatever
            ' Common.ReplaceColumnName returns for this table and list, not the table built above.
            Return Common.ReplaceColumnName(ResultTable, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Clears and refills SubColNameList with 28 pairs, one per column in table order, each holding
    ''' the stored name and the label with spaces between words. Clearing first keeps repeated reads
    ''' of the DataTable property from piling up duplicate pairs.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
        SubColNameList.Add(New SubsColName("NamaAgen", "Nama Agen"))
        SubColNameList.Add(New SubsColName("LokasiAgen", "Lokasi Agen"))
        SubColNameList.Add(New SubsColName("PenanggungJawab", "Penanggung Jawab"))
        SubColNameList.Add(New SubsColName("NoTlp", "No Tlp"))
        SubColNameList.Add(New SubsColName("TglBerlakuSertifikat", "Tgl Berlaku Sertifikat"))
        SubColNameList.Add(New SubsColName("TglBerakhirSertifikat", "Tgl Berakhir Sertifikat"))
        SubColNameList.Add(New SubsColName("FotoSertifikat", "Foto Sertifikat"))
        SubColNameList.Add(New SubsColName("WarnaBangku", "Warna Bangku"))
        SubColNameList.Add(New SubsColName("KodePickup", "Kode Pickup"))
        SubColNameList.Add(New SubsColName("Komisi", "Komisi"))
        SubColNameList.Add(New SubsColName("HandlingPassenger", "Handling Passenger"))
        SubColNameList.Add(New SubsColName("PrefixCode", "Prefix Code"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
        SubColNameList.Add(New SubsColName("PengirimanPaket", "Pengiriman Paket"))
        SubColNameList.Add(New SubsColName("PenerimaanPaket", "Penerimaan Paket"))
        SubColNameList.Add(New SubsColName("PersenPengirimanPaket", "Persen Pengiriman Paket"))
        SubColNameList.Add(New SubsColName("PersenPenerimaanPaket", "Persen Penerimaan Paket"))
        SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
        SubColNameList.Add(New SubsColName("PenjualanTiket", "Penjualan Tiket"))
        SubColNameList.Add(New SubsColName("Divisi", "Divisi"))
        SubColNameList.Add(New SubsColName("Wilayah", "Wilayah"))
        SubColNameList.Add(New SubsColName("OtherFee", "Other Fee"))
        SubColNameList.Add(New SubsColName("FoodFee", "Food Fee"))
        SubColNameList.Add(New SubsColName("AgentFee", "Agent Fee"))
    End Sub

    ''' <summary>
    ''' Standalone mode: SqlTransObj stays Nothing, so each operation opens and later disposes its
    ''' own SqlConnection built from this string.
    ''' </summary>
    Public Sub New(pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode: ConnectionString stays empty, and the database methods use the objects
    ''' held by the SqlTrans instead. Only the reference is stored; ByRef changes nothing here
    ''' because the argument is never reassigned.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    ''' <summary>
    ''' Reads the whole table into Rows. Most data methods below repeat this skeleton: pick the
    ''' command, execute a reader, hand it to AssignResult, close it, set the RESULTTYPE, dispose
    ''' the standalone command, and store LastExecutionResult.
    ''' </summary>
    Public Function GetData() As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        ' The standalone path builds and opens a private command and connection. The transaction
        ' path only overwrites the type, timeout and text of SqlTransObj's command.
        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            ' Both paths take the timeout from Common.CommandTimeout, so every statement in this
            ' class shares one limit.
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FAdministration_AgentSA
            ' The connection is opened before the Try. A bad connection string or an unreachable
            ' server therefore throws straight to the caller instead of coming back as a FAILED
            ' result.
            Cmd.Connection.Open()

        Else

            ' The command belongs to SqlTransObj and keeps its connection and transaction. Its
            ' text and settings from any earlier call are overwritten here.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentSA

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                ' CommandBehaviour defaults to CloseConnection, so closing the reader also closes
                ' this private connection.
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' Removes parameters left on the SqlTransObj command by an earlier keyed or insert
                ' call. This query takes none, and leftover parameters would otherwise be sent
                ' along with it.
                SqlTransObj.SqlCmd.Parameters.Clear()
                ' No CommandBehavior is passed here, so closing the reader leaves the
                ' transaction's connection open for later commands.
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            ' Without MARS, the reader must be closed before the connection can run another
            ' command. Setting it to Nothing means the Catch will not close it a second time.
            Reader.Close()
            Reader = Nothing

            ' EMPTY versus SUCCESS is decided from Rows, which AssignResult has just refilled. A
            ' table with no rows gives EMPTY, not FAILED.
            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            ' Any exception from executing or reading lands here, and only its Message is kept.
            ' Rows may still hold a previous call's rows if execution failed, or a partial list if
            ' reading failed midway.
            If (Reader IsNot Nothing) Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' On the standalone path the private command and connection are disposed after both
        ' success and failure. SqlTransObj's objects are left open for its owner.
        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Dispose()
            Cmd.Dispose()
        End If

        ' Stored after the Try, so failures are recorded too. A later call on the same instance
        ' replaces it.
        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Looks up rows whose KodeAgen equals the key, passed as a parameter rather than spliced into
    ''' the text. IsKeyAvailable calls it, and so do the standalone paths of Update and
    ''' UpdateNoSelect, so in those cases it also replaces Rows and LastExecutionResult.
    ''' </summary>
    Public Function GetDataByKey(pKodeAgen As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FAdministration_AgentSK
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentSK

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                ' The key is assigned as is, with no DBNull mapping. SqlClient treats a parameter
                ' whose Value is Nothing as not supplied, so a Nothing key makes the server reject
                ' the query and the call returns FAILED.
                Cmd.Parameters(0).Value = pKodeAgen
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' Clearing first makes the new parameter index 0. Otherwise the assignment below
                ' could land on a parameter left over from an earlier call.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeAgen
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If (Reader IsNot Nothing) Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Dispose()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Reads rows matching a T-SQL predicate written by the caller. Filter is spliced verbatim into
    ''' the WHERE clause, so it must be a complete predicate with literals already quoted. For
    ''' example, Filter "[Divisi] = 'A'" yields ... FROM [Administration_Agent] WHERE [Divisi] =
    ''' 'A';
    ''' </summary>
    Public Function GetDataFilter(Filter As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' An empty Filter produces "WHERE ;", which the server rejects, so the result is
            ' FAILED rather than all rows. GetData is the call for the full table.
            Cmd.CommandText = String.Format(FAdministration_AgentSAF, Filter)
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_AgentSAF, Filter)

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                ' This query takes no parameters, so clearing leaves the command with none.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If (Reader IsNot Nothing) Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Dispose()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Works like GetDataFilter but caps the result with TOP. For example, Filter "[Wilayah] = 'B'"
    ''' with 10 gives SELECT TOP 10 ... WHERE [Wilayah] = 'B';. There is no ORDER BY, so when more
    ''' rows match, the server decides which ones are kept.
    ''' </summary>
    Public Function GetDataFilterTopN(Filter As String, NumberOfRows As Integer) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' A NumberOfRows of 0 returns no rows and ends as EMPTY. A negative number makes the
            ' TOP clause invalid, so the call ends as FAILED.
            Cmd.CommandText = String.Format(FAdministration_AgentSAFTOPN, Filter, NumberOfRows)
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_AgentSAFTOPN, Filter, NumberOfRows)

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            ' EMPTY covers both a filter that matches nothing and a cap of 0.
            If (Rows.Count = 0) Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If

        Catch ex As Exception
            If (Reader IsNot Nothing) Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Dispose()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Inserts one row from 28 loosely typed arguments and reads it back. Each argument maps to the
    ''' column of the same name, and Nothing becomes SQL NULL. On success Rows holds the stored row
    ''' and IsHasResult reports whether the reselect found it.
    ''' </summary>
    Public Function Insert(pKodeAgen As Object, pNamaAgen As Object, pLokasiAgen As Object, pPenanggungJawab As Object, pNoTlp As Object, pTglBerlakuSertifikat As Object, pTglBerakhirSertifikat As Object, pFotoSertifikat As Object, pWarnaBangku As Object, pKodePickup As Object, pKomisi As Object, pHandlingPassenger As Object, pPrefixCode As Object, pCB As Object, pCO As Object, pMB As Object, pMO As Object, pPengirimanPaket As Object, pPenerimaanPaket As Object, pPersenPengirimanPaket As Object, pPersenPenerimaanPaket As Object, pKodeDestinasi As Object, pPenjualanTiket As Object, pDivisi As Object, pWilayah As Object, pOtherFee As Object, pFoodFee As Object, pAgentFee As Object) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' The batch holds the INSERT and the reselect, so one round trip both writes the row
            ' and returns it.
            Cmd.CommandText = FAdministration_AgentI
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentI

        End If

        Try

            If (SqlTransObj Is Nothing) Then

                ' Parameters are added and then addressed by index 0 to 27, so each Add must stay
                ' paired with the index line after it. Inserting a new parameter in the middle
                ' would shift every later index onto the wrong parameter.
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                ' Nothing is mapped to DBNull.Value because SqlClient would otherwise treat a
                ' Nothing Value as a missing parameter. A boxed Nullable with no value also
                ' arrives here as Nothing and becomes NULL.
                Cmd.Parameters(0).Value = If((pKodeAgen Is Nothing), DBNull.Value, pKodeAgen)
                Cmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = If((pNamaAgen Is Nothing), DBNull.Value, pNamaAgen)
                Cmd.Parameters.Add("@pLokasiAgen", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = If((pLokasiAgen Is Nothing), DBNull.Value, pLokasiAgen)
                Cmd.Parameters.Add("@pPenanggungJawab", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = If((pPenanggungJawab Is Nothing), DBNull.Value, pPenanggungJawab)
                Cmd.Parameters.Add("@pNoTlp", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = If((pNoTlp Is Nothing), DBNull.Value, pNoTlp)
                ' The date parameters are typed DateTime while the arguments are Object. A value
                ' SqlClient cannot convert fails only when the command executes, and that failure
                ' ends in the Catch as FAILED.
                Cmd.Parameters.Add("@pTglBerlakuSertifikat", SqlDbType.DateTime)
                Cmd.Parameters(5).Value = If((pTglBerlakuSertifikat Is Nothing), DBNull.Value, pTglBerlakuSertifikat)
                Cmd.Parameters.Add("@pTglBerakhirSertifikat", SqlDbType.DateTime)
                Cmd.Parameters(6).Value = If((pTglBerakhirSertifikat Is Nothing), DBNull.Value, pTglBerakhirSertifikat)
                Cmd.Parameters.Add("@pFotoSertifikat", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = If((pFotoSertifikat Is Nothing), DBNull.Value, pFotoSertifikat)
                Cmd.Parameters.Add("@pWarnaBangku", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = If((pWarnaBangku Is Nothing), DBNull.Value, pWarnaBangku)
                Cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = If((pKodePickup Is Nothing), DBNull.Value, pKodePickup)
                ' Declared Decimal without precision or scale, so SqlClient derives them from the
                ' value supplied.
                Cmd.Parameters.Add("@pKomisi", SqlDbType.Decimal)
                Cmd.Parameters(10).Value = If((pKomisi Is Nothing), DBNull.Value, pKomisi)
                ' HandlingPassenger is the only column bound as Int. The arguments are loosely
                ' typed Objects, so a value SqlClient cannot convert to Int fails when the command
                ' executes.
                Cmd.Parameters.Add("@pHandlingPassenger", SqlDbType.Int)
                Cmd.Parameters(11).Value = If((pHandlingPassenger Is Nothing), DBNull.Value, pHandlingPassenger)
                Cmd.Parameters.Add("@pPrefixCode", SqlDbType.VarChar)
                Cmd.Parameters(12).Value = If((pPrefixCode Is Nothing), DBNull.Value, pPrefixCode)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = If((pCB Is Nothing), DBNull.Value, pCB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(14).Value = If((pCO Is Nothing), DBNull.Value, pCO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(15).Value = If((pMB Is Nothing), DBNull.Value, pMB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(16).Value = If((pMO Is Nothing), DBNull.Value, pMO)
                Cmd.Parameters.Add("@pPengirimanPaket", SqlDbType.VarChar)
                Cmd.Parameters(17).Value = If((pPengirimanPaket Is Nothing), DBNull.Value, pPengirimanPaket)
                Cmd.Parameters.Add("@pPenerimaanPaket", SqlDbType.VarChar)
                Cmd.Parameters(18).Value = If((pPenerimaanPaket Is Nothing), DBNull.Value, pPenerimaanPaket)
                Cmd.Parameters.Add("@pPersenPengirimanPaket", SqlDbType.Decimal)
                Cmd.Parameters(19).Value = If((pPersenPengirimanPaket Is Nothing), DBNull.Value, pPersenPengirimanPaket)
                Cmd.Parameters.Add("@pPersenPenerimaanPaket", SqlDbType.Decimal)
                Cmd.Parameters(20).Value = If((pPersenPenerimaanPaket Is Nothing), DBNull.Value, pPersenPenerimaanPaket)
                Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                Cmd.Parameters(21).Value = If((pKodeDestinasi Is Nothing), DBNull.Value, pKodeDestinasi)
                Cmd.Parameters.Add("@pPenjualanTiket", SqlDbType.VarChar)
                Cmd.Parameters(22).Value = If((pPenjualanTiket Is Nothing), DBNull.Value, pPenjualanTiket)
                Cmd.Parameters.Add("@pDivisi", SqlDbType.VarChar)
                Cmd.Parameters(23).Value = If((pDivisi Is Nothing), DBNull.Value, pDivisi)
                Cmd.Parameters.Add("@pWilayah", SqlDbType.VarChar)
                Cmd.Parameters(24).Value = If((pWilayah Is Nothing), DBNull.Value, pWilayah)
                Cmd.Parameters.Add("@pOtherFee", SqlDbType.Decimal)
                Cmd.Parameters(25).Value = If((pOtherFee Is Nothing), DBNull.Value, pOtherFee)
                Cmd.Parameters.Add("@pFoodFee", SqlDbType.VarChar)
                Cmd.Parameters(26).Value = If((pFoodFee Is Nothing), DBNull.Value, pFoodFee)
                Cmd.Parameters.Add("@pAgentFee", SqlDbType.Decimal)
                Cmd.Parameters(27).Value = If((pAgentFee Is Nothing), DBNull.Value, pAgentFee)
                ' Runs the INSERT and the reselect together. The reader's only result set is the
                ' reselect.
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)

            Else
                ' The transaction path clears earlier parameters first, so the indices below start
                ' again at 0 and match the Add order.
                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = If((pKodeAgen Is Nothing), DBNull.Value, pKodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = If((pNamaAgen Is Nothing), DBNull.Value, pNamaAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pLokasiAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = If((pLokasiAgen Is Nothing), DBNull.Value, pLokasiAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pPenanggungJawab", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = If((pPenanggungJawab Is Nothing), DBNull.Value, pPenanggungJawab)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoTlp", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = If((pNoTlp Is Nothing), DBNull.Value, pNoTlp)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglBerlakuSertifikat", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(5).Value = If((pTglBerlakuSertifikat Is Nothing), DBNull.Value, pTglBerlakuSertifikat)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglBerakhirSertifikat", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(6).Value = If((pTglBerakhirSertifikat Is Nothing), DBNull.Value, pTglBerakhirSertifikat)
                SqlTransObj.SqlCmd.Parameters.Add("@pFotoSertifikat", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = If((pFotoSertifikat Is Nothing), DBNull.Value, pFotoSertifikat)
                SqlTransObj.SqlCmd.Parameters.Add("@pWarnaBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = If((pWarnaBangku Is Nothing), DBNull.Value, pWarnaBangku)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = If((pKodePickup Is Nothing), DBNull.Value, pKodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pKomisi", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(10).Value = If((pKomisi Is Nothing), DBNull.Value, pKomisi)
                SqlTransObj.SqlCmd.Parameters.Add("@pHandlingPassenger", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(11).Value = If((pHandlingPassenger Is Nothing), DBNull.Value, pHandlingPassenger)
                SqlTransObj.SqlCmd.Parameters.Add("@pPrefixCode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = If((pPrefixCode Is Nothing), DBNull.Value, pPrefixCode)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = If((pCB Is Nothing), DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(14).Value = If((pCO Is Nothing), DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = If((pMB Is Nothing), DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(16).Value = If((pMO Is Nothing), DBNull.Value, pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pPengirimanPaket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = If((pPengirimanPaket Is Nothing), DBNull.Value, pPengirimanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pPenerimaanPaket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = If((pPenerimaanPaket Is Nothing), DBNull.Value, pPenerimaanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenPengirimanPaket", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(19).Value = If((pPersenPengirimanPaket Is Nothing), DBNull.Value, pPersenPengirimanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenPenerimaanPaket", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(20).Value = If((pPersenPenerimaanPaket Is Nothing), DBNull.Value, pPersenPenerimaanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(21).Value = If((pKodeDestinasi Is Nothing), DBNull.Value, pKodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pPenjualanTiket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(22).Value = If((pPenjualanTiket Is Nothing), DBNull.Value, pPenjualanTiket)
                SqlTransObj.SqlCmd.Parameters.Add("@pDivisi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(23).Value = If((pDivisi Is Nothing), DBNull.Value, pDivisi)
                SqlTransObj.SqlCmd.Parameters.Add("@pWilayah", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(24).Value = If((pWilayah Is Nothing), DBNull.Value, pWilayah)
                SqlTransObj.SqlCmd.Parameters.Add("@pOtherFee", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(25).Value = If((pOtherFee Is Nothing), DBNull.Value, pOtherFee)
                SqlTransObj.SqlCmd.Parameters.Add("@pFoodFee", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(26).Value = If((pFoodFee Is Nothing), DBNull.Value, pFoodFee)
                SqlTransObj.SqlCmd.Parameters.Add("@pAgentFee", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(27).Value = If((pAgentFee Is Nothing), DBNull.Value, pAgentFee)
                Reader = SqlTransObj.SqlCmd.ExecuteReader()


            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            ' SUCCESS is set even if the reselect returned nothing. Check IsHasResult or RowCount
            ' to confirm the row was read back.
            Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            ' Server errors from the INSERT land here as FAILED with only the message kept. Rows
            ' is not cleared on this path, so it may still hold the previous call's rows.
            If (Reader IsNot Nothing) Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Dispose()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Same 28-argument insert as Insert, but uses the statement without the reselect, so the
    ''' stored row is not read back.
    ''' </summary>
    Public Function InsertNoSelect(pKodeAgen As Object, pNamaAgen As Object, pLokasiAgen As Object, pPenanggungJawab As Object, pNoTlp As Object, pTglBerlakuSertifikat As Object, pTglBerakhirSertifikat As Object, pFotoSertifikat As Object, pWarnaBangku As Object, pKodePickup As Object, pKomisi As Object, pHandlingPassenger As Object, pPrefixCode As Object, pCB As Object, pCO As Object, pMB As Object, pMO As Object, pPengirimanPaket As Object, pPenerimaanPaket As Object, pPersenPengirimanPaket As Object, pPersenPenerimaanPaket As Object, pKodeDestinasi As Object, pPenjualanTiket As Object, pDivisi As Object, pWilayah As Object, pOtherFee As Object, pFoodFee As Object, pAgentFee As Object) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' The statement returns no result set.
            Cmd.CommandText = FAdministration_AgentI_NS
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentI_NS

        End If

        Try

            If (SqlTransObj Is Nothing) Then

                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = If((pKodeAgen Is Nothing), DBNull.Value, pKodeAgen)
                Cmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = If((pNamaAgen Is Nothing), DBNull.Value, pNamaAgen)
                Cmd.Parameters.Add("@pLokasiAgen", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = If((pLokasiAgen Is Nothing), DBNull.Value, pLokasiAgen)
                Cmd.Parameters.Add("@pPenanggungJawab", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = If((pPenanggungJawab Is Nothing), DBNull.Value, pPenanggungJawab)
                Cmd.Parameters.Add("@pNoTlp", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = If((pNoTlp Is Nothing), DBNull.Value, pNoTlp)
                Cmd.Parameters.Add("@pTglBerlakuSertifikat", SqlDbType.DateTime)
                Cmd.Parameters(5).Value = If((pTglBerlakuSertifikat Is Nothing), DBNull.Value, pTglBerlakuSertifikat)
                Cmd.Parameters.Add("@pTglBerakhirSertifikat", SqlDbType.DateTime)
                Cmd.Parameters(6).Value = If((pTglBerakhirSertifikat Is Nothing), DBNull.Value, pTglBerakhirSertifikat)
                Cmd.Parameters.Add("@pFotoSertifikat", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = If((pFotoSertifikat Is Nothing), DBNull.Value, pFotoSertifikat)
                Cmd.Parameters.Add("@pWarnaBangku", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = If((pWarnaBangku Is Nothing), DBNull.Value, pWarnaBangku)
                Cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = If((pKodePickup Is Nothing), DBNull.Value, pKodePickup)
                Cmd.Parameters.Add("@pKomisi", SqlDbType.Decimal)
                Cmd.Parameters(10).Value = If((pKomisi Is Nothing), DBNull.Value, pKomisi)
                Cmd.Parameters.Add("@pHandlingPassenger", SqlDbType.Int)
                Cmd.Parameters(11).Value = If((pHandlingPassenger Is Nothing), DBNull.Value, pHandlingPassenger)
                Cmd.Parameters.Add("@pPrefixCode", SqlDbType.VarChar)
                Cmd.Parameters(12).Value = If((pPrefixCode Is Nothing), DBNull.Value, pPrefixCode)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = If((pCB Is Nothing), DBNull.Value, pCB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(14).Value = If((pCO Is Nothing), DBNull.Value, pCO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(15).Value = If((pMB Is Nothing), DBNull.Value, pMB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(16).Value = If((pMO Is Nothing), DBNull.Value, pMO)
                Cmd.Parameters.Add("@pPengirimanPaket", SqlDbType.VarChar)
                Cmd.Parameters(17).Value = If((pPengirimanPaket Is Nothing), DBNull.Value, pPengirimanPaket)
                Cmd.Parameters.Add("@pPenerimaanPaket", SqlDbType.VarChar)
                Cmd.Parameters(18).Value = If((pPenerimaanPaket Is Nothing), DBNull.Value, pPenerimaanPaket)
                Cmd.Parameters.Add("@pPersenPengirimanPaket", SqlDbType.Decimal)
                Cmd.Parameters(19).Value = If((pPersenPengirimanPaket Is Nothing), DBNull.Value, pPersenPengirimanPaket)
                Cmd.Parameters.Add("@pPersenPenerimaanPaket", SqlDbType.Decimal)
                Cmd.Parameters(20).Value = If((pPersenPenerimaanPaket Is Nothing), DBNull.Value, pPersenPenerimaanPaket)
                Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                Cmd.Parameters(21).Value = If((pKodeDestinasi Is Nothing), DBNull.Value, pKodeDestinasi)
                Cmd.Parameters.Add("@pPenjualanTiket", SqlDbType.VarChar)
                Cmd.Parameters(22).Value = If((pPenjualanTiket Is Nothing), DBNull.Value, pPenjualanTiket)
                Cmd.Parameters.Add("@pDivisi", SqlDbType.VarChar)
                Cmd.Parameters(23).Value = If((pDivisi Is Nothing), DBNull.Value, pDivisi)
                Cmd.Parameters.Add("@pWilayah", SqlDbType.VarChar)
                Cmd.Parameters(24).Value = If((pWilayah Is Nothing), DBNull.Value, pWilayah)
                Cmd.Parameters.Add("@pOtherFee", SqlDbType.Decimal)
                Cmd.Parameters(25).Value = If((pOtherFee Is Nothing), DBNull.Value, pOtherFee)
                Cmd.Parameters.Add("@pFoodFee", SqlDbType.VarChar)
                Cmd.Parameters(26).Value = If((pFoodFee Is Nothing), DBNull.Value, pFoodFee)
                Cmd.Parameters.Add("@pAgentFee", SqlDbType.Decimal)
                Cmd.Parameters(27).Value = If((pAgentFee Is Nothing), DBNull.Value, pAgentFee)
                ' The reader is still needed even with no result set: it runs the INSERT and feeds
                ' the shared AssignResult step below.
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)

            Else
                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = If((pKodeAgen Is Nothing), DBNull.Value, pKodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = If((pNamaAgen Is Nothing), DBNull.Value, pNamaAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pLokasiAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = If((pLokasiAgen Is Nothing), DBNull.Value, pLokasiAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pPenanggungJawab", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = If((pPenanggungJawab Is Nothing), DBNull.Value, pPenanggungJawab)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoTlp", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = If((pNoTlp Is Nothing), DBNull.Value, pNoTlp)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglBerlakuSertifikat", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(5).Value = If((pTglBerlakuSertifikat Is Nothing), DBNull.Value, pTglBerlakuSertifikat)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglBerakhirSertifikat", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(6).Value = If((pTglBerakhirSertifikat Is Nothing), DBNull.Value, pTglBerakhirSertifikat)
                SqlTransObj.SqlCmd.Parameters.Add("@pFotoSertifikat", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = If((pFotoSertifikat Is Nothing), DBNull.Value, pFotoSertifikat)
                SqlTransObj.SqlCmd.Parameters.Add("@pWarnaBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = If((pWarnaBangku Is Nothing), DBNull.Value, pWarnaBangku)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = If((pKodePickup Is Nothing), DBNull.Value, pKodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pKomisi", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(10).Value = If((pKomisi Is Nothing), DBNull.Value, pKomisi)
                SqlTransObj.SqlCmd.Parameters.Add("@pHandlingPassenger", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(11).Value = If((pHandlingPassenger Is Nothing), DBNull.Value, pHandlingPassenger)
                SqlTransObj.SqlCmd.Parameters.Add("@pPrefixCode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = If((pPrefixCode Is Nothing), DBNull.Value, pPrefixCode)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = If((pCB Is Nothing), DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(14).Value = If((pCO Is Nothing), DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = If((pMB Is Nothing), DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(16).Value = If((pMO Is Nothing), DBNull.Value, pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pPengirimanPaket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = If((pPengirimanPaket Is Nothing), DBNull.Value, pPengirimanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pPenerimaanPaket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = If((pPenerimaanPaket Is Nothing), DBNull.Value, pPenerimaanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenPengirimanPaket", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(19).Value = If((pPersenPengirimanPaket Is Nothing), DBNull.Value, pPersenPengirimanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenPenerimaanPaket", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(20).Value = If((pPersenPenerimaanPaket Is Nothing), DBNull.Value, pPersenPenerimaanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(21).Value = If((pKodeDestinasi Is Nothing), DBNull.Value, pKodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pPenjualanTiket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(22).Value = If((pPenjualanTiket Is Nothing), DBNull.Value, pPenjualanTiket)
                SqlTransObj.SqlCmd.Parameters.Add("@pDivisi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(23).Value = If((pDivisi Is Nothing), DBNull.Value, pDivisi)
                SqlTransObj.SqlCmd.Parameters.Add("@pWilayah", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(24).Value = If((pWilayah Is Nothing), DBNull.Value, pWilayah)
                SqlTransObj.SqlCmd.Parameters.Add("@pOtherFee", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(25).Value = If((pOtherFee Is Nothing), DBNull.Value, pOtherFee)
                SqlTransObj.SqlCmd.Parameters.Add("@pFoodFee", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(26).Value = If((pFoodFee Is Nothing), DBNull.Value, pFoodFee)
                SqlTransObj.SqlCmd.Parameters.Add("@pAgentFee", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(27).Value = If((pAgentFee Is Nothing), DBNull.Value, pAgentFee)
                Reader = SqlTransObj.SqlCmd.ExecuteReader()


            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            ' With no result set, AssignResult has just cleared Rows and returned False. After a
            ' successful call Rows is therefore empty and IsHasResult is False, even though the
            ' row was inserted.
            Reader.Close()
            Reader = Nothing

            ' SUCCESS here only means no exception occurred during the insert.
            Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If (Reader IsNot Nothing) Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Dispose()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Deletes the rows with the given KodeAgen and returns them. The batch selects them first, so
    ''' Rows holds their last values before removal. A key that matches nothing still ends as
    ''' SUCCESS, with IsHasResult False.
    ''' </summary>
    Public Function DeleteByKey(pKodeAgen As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' AssignResult reads only the first result set, the SELECT; the DELETE is the second
            ' statement of the same batch.
            Cmd.CommandText = FAdministration_AgentD
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentD

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                ' Like GetDataByKey, a Nothing key leaves the parameter unsupplied, so nothing is
                ' deleted and the call ends as FAILED.
                Cmd.Parameters(0).Value = pKodeAgen
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeAgen
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            ' Closing the reader lets the rest of the batch, including the DELETE, finish before
            ' the connection is closed or reused.
            Reader.Close()
            Reader = Nothing

            ' No row count is reported. The number of deleted rows can be read from RowCount,
            ' because the SELECT ran on the same predicate just before.
            Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If (Reader IsNot Nothing) Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Dispose()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Deletes and returns all rows matching a raw T-SQL predicate. Filter is substituted into both
    ''' the SELECT and the DELETE, so Filter "[Divisi] = 'A'" puts WHERE [Divisi] = 'A' in each
    ''' statement.
    ''' </summary>
    Public Function DeleteFilter(Filter As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' An empty Filter makes both WHERE clauses invalid, so nothing is deleted and the call
            ' is FAILED. Truncate is the call that empties the table.
            Cmd.CommandText = String.Format(FAdministration_AgentDF, Filter)
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_AgentDF, Filter)

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            ' SUCCESS is reported even when the predicate matched no rows; RowCount is then 0.
            Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If (Reader IsNot Nothing) Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Dispose()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Empties the whole table with TRUNCATE TABLE. No result set comes back, so on success Rows
    ''' ends up empty and IsHasResult is False. Through SqlTransObj it runs on that transaction's
    ''' command like the other statements.
    ''' </summary>
    Public Function Truncate() As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' The statement has no WHERE clause and takes no parameters.
            Cmd.CommandText = FAdministration_AgentT
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentT

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            ' SUCCESS only says the statement ran. No count of removed rows is available.
            Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If (Reader IsNot Nothing) Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Dispose()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' First step of a keyed update. It loads the row with this KodeAgen into UpdateRow, not Rows,
    ''' and remembers the key in pkKodeAgen. The caller then changes UpdateRow's fields and calls
    ''' Update or UpdateNoSelect, which writes every column from UpdateRow back to the row under the
    ''' remembered key.
    ''' </summary>
    Public Function BeginUpdate(pKodeAgen As String) As ExecutionResult

        ' The key is stored before any database work. It stays set even if the lookup fails or
        ' finds no row, and a following Update will still run against it.
        pkKodeAgen = pKodeAgen
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' Reuses the keyed SELECT of GetDataByKey, but the rows go into UpdateRow instead of
            ' through AssignResult.
            Cmd.CommandText = FAdministration_AgentSK
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentSK

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeAgen
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeAgen
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' Rows is cleared and not refilled. This method reports its row only through
            ' UpdateRow, so RowCount is 0 afterwards.
            Rows.Clear()
            ' A new object replaces UpdateRow. A reference the caller kept to the old UpdateRow no
            ' longer affects later updates.
            UpdateRow = New RensaTix.Administration_AgentRow
            ' Starts as EMPTY and becomes SUCCESS only when a row is read. A missing key therefore
            ' ends as EMPTY, with UpdateRow left as a freshly constructed row.
            Result.Result = RESULTTYPE.EMPTY

            ' If several rows shared the key, each would overwrite the fields in turn and the last
            ' row read would remain.
            While (Reader.Read)

                ' KodeAgen is assigned without the IsDBNull guard that the optional columns get.
                UpdateRow.KodeAgen = Reader(0)
                UpdateRow.NamaAgen = If((Reader.IsDBNull(1)), Nothing, Reader(1))
                UpdateRow.LokasiAgen = If((Reader.IsDBNull(2)), Nothing, Reader(2))
                UpdateRow.PenanggungJawab = If((Reader.IsDBNull(3)), Nothing, Reader(3))
                UpdateRow.NoTlp = If((Reader.IsDBNull(4)), Nothing, Reader(4))
                UpdateRow.TglBerlakuSertifikat = If((Reader.IsDBNull(5)), Nothing, Reader(5))
                UpdateRow.TglBerakhirSertifikat = If((Reader.IsDBNull(6)), Nothing, Reader(6))
                UpdateRow.FotoSertifikat = If((Reader.IsDBNull(7)), Nothing, Reader(7))
                UpdateRow.WarnaBangku = If((Reader.IsDBNull(8)), Nothing, Reader(8))
                UpdateRow.KodePickup = If((Reader.IsDBNull(9)), Nothing, Reader(9))
                ' Decimal columns pass through Double before becoming Decimal?, and the
                ' Double-to-Decimal conversion keeps 15 significant digits. For example, a stored
                ' 1234567890.123456 comes back as 1234567890.12346.
                UpdateRow.Komisi = If((Reader.IsDBNull(10)), Nothing, New Decimal?(CDec(CDbl(Reader(10)))))
                ' This If mixes Nothing with an Integer, so its type is Integer and a NULL becomes
                ' 0, not Nothing. The decimal lines differ because their second branch is a
                ' Decimal?.
                UpdateRow.HandlingPassenger = If((Reader.IsDBNull(11)), Nothing, CInt(Reader(11)))
                UpdateRow.PrefixCode = If((Reader.IsDBNull(12)), Nothing, Reader(12))
                ' Ordinals 13 and 14 are copied without an IsDBNull check, so a NULL reaches the
                ' property as DBNull.Value rather than Nothing.
                UpdateRow.CB = Reader(13)
                UpdateRow.CO = Reader(14)
                UpdateRow.MB = If((Reader.IsDBNull(15)), Nothing, Reader(15))
                UpdateRow.MO = If((Reader.IsDBNull(16)), Nothing, Reader(16))
                UpdateRow.PengirimanPaket = If((Reader.IsDBNull(17)), Nothing, Reader(17))
                UpdateRow.PenerimaanPaket = If((Reader.IsDBNull(18)), Nothing, Reader(18))
                UpdateRow.PersenPengirimanPaket = If((Reader.IsDBNull(19)), Nothing, New Decimal?(CDec(CDbl(Reader(19)))))
                UpdateRow.PersenPenerimaanPaket = If((Reader.IsDBNull(20)), Nothing, New Decimal?(CDec(CDbl(Reader(20)))))
                UpdateRow.KodeDestinasi = If((Reader.IsDBNull(21)), Nothing, Reader(21))
                UpdateRow.PenjualanTiket = If((Reader.IsDBNull(22)), Nothing, Reader(22))
                UpdateRow.Divisi = If((Reader.IsDBNull(23)), Nothing, Reader(23))
                UpdateRow.Wilayah = If((Reader.IsDBNull(24)), Nothing, Reader(24))
                UpdateRow.OtherFee = If((Reader.IsDBNull(25)), Nothing, New Decimal?(CDec(CDbl(Reader(25)))))
                UpdateRow.FoodFee = If((Reader.IsDBNull(26)), Nothing, Reader(26))
                UpdateRow.AgentFee = If((Reader.IsDBNull(27)), Nothing, New Decimal?(CDec(CDbl(Reader(27)))))
                Result.Result = RESULTTYPE.SUCCESS

            End While

            ' On the standalone path, closing the reader also closes the connection through
            ' CommandBehaviour.
            Reader.Close()
            Reader = Nothing

        Catch ex As Exception
            If (Reader IsNot Nothing) Then Reader.Close()
            Result.MessageException = ex.Message
            ' On failure pkKodeAgen stays set from above. UpdateRow may be the fresh row or partly
            ' filled, depending on where the exception occurred.
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Dispose()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Second step of a keyed update. Writes all 28 fields of UpdateRow to the row whose KodeAgen
    ''' equals pkKodeAgen, then selects it again under UpdateRow.KodeAgen. Example: after
    ''' BeginUpdate("A01") and UpdateRow.KodeAgen = "A02", Update() runs SET [KodeAgen] = 'A02' ...
    ''' WHERE [KodeAgen] = 'A01' and reads the row back under 'A02'.
    ''' </summary>
    Public Function Update() As ExecutionResult

        ' VB string equality treats Nothing and "" alike. An unset key and an empty key both
        ' return a new ExecutionResult at once, without touching the database or
        ' LastExecutionResult.
        If (pkKodeAgen = Nothing) Then
            Return New ExecutionResult
        End If

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' The batch updates and then reselects, so Rows ends up holding the row as stored
            ' after the write.
            Cmd.CommandText = FAdministration_AgentU
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentU

        End If

        Try

            If (SqlTransObj Is Nothing) Then

                ' Standalone path only. It refreshes Rows and LastExecutionResult with the stored
                ' row over a separate connection, but the values bound below still come from
                ' UpdateRow, not from this fetch.
                GetDataByKey(pkKodeAgen)

                ' @pkKodeAgen carries the remembered key for the WHERE clause. @ppkKodeAgen, added
                ' next, carries the new key written into the row and used by the reselect; only
                ' the extra letter tells the two apart.
                Cmd.Parameters.Add("@pkKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pkKodeAgen
                ' Not mapped to DBNull. UpdateRow.KodeAgen must hold a value, or SqlClient treats
                ' the parameter as missing and the call ends as FAILED.
                Cmd.Parameters.Add("@ppkKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = UpdateRow.KodeAgen
                Cmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = If((UpdateRow.NamaAgen Is Nothing), DBNull.Value, UpdateRow.NamaAgen)
                Cmd.Parameters.Add("@pLokasiAgen", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = If((UpdateRow.LokasiAgen Is Nothing), DBNull.Value, UpdateRow.LokasiAgen)
                Cmd.Parameters.Add("@pPenanggungJawab", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = If((UpdateRow.PenanggungJawab Is Nothing), DBNull.Value, UpdateRow.PenanggungJawab)
                Cmd.Parameters.Add("@pNoTlp", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = If((UpdateRow.NoTlp Is Nothing), DBNull.Value, UpdateRow.NoTlp)
                Cmd.Parameters.Add("@pTglBerlakuSertifikat", SqlDbType.DateTime)
                Cmd.Parameters(6).Value = If((UpdateRow.TglBerlakuSertifikat Is Nothing), DBNull.Value, UpdateRow.TglBerlakuSertifikat)
                Cmd.Parameters.Add("@pTglBerakhirSertifikat", SqlDbType.DateTime)
                Cmd.Parameters(7).Value = If((UpdateRow.TglBerakhirSertifikat Is Nothing), DBNull.Value, UpdateRow.TglBerakhirSertifikat)
                Cmd.Parameters.Add("@pFotoSertifikat", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = If((UpdateRow.FotoSertifikat Is Nothing), DBNull.Value, UpdateRow.FotoSertifikat)
                Cmd.Parameters.Add("@pWarnaBangku", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = If((UpdateRow.WarnaBangku Is Nothing), DBNull.Value, UpdateRow.WarnaBangku)
                Cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = If((UpdateRow.KodePickup Is Nothing), DBNull.Value, UpdateRow.KodePickup)
                Cmd.Parameters.Add("@pKomisi", SqlDbType.Decimal)
                Cmd.Parameters(11).Value = If((UpdateRow.Komisi Is Nothing), DBNull.Value, UpdateRow.Komisi)
                Cmd.Parameters.Add("@pHandlingPassenger", SqlDbType.Int)
                ' CObj boxes the property so that Is Nothing can be applied. A Nullable with no
                ' value boxes to Nothing and is sent as DBNull; any other value is sent as is.
                Cmd.Parameters(12).Value = If((CObj(UpdateRow.HandlingPassenger) Is Nothing), DBNull.Value, UpdateRow.HandlingPassenger)
                Cmd.Parameters.Add("@pPrefixCode", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = If((UpdateRow.PrefixCode Is Nothing), DBNull.Value, UpdateRow.PrefixCode)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                ' CB and CO are bound without the Nothing-to-DBNull mapping used for the other
                ' columns. If either holds Nothing, the parameter counts as not supplied and the
                ' call ends as FAILED.
                Cmd.Parameters(14).Value = UpdateRow.CB
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(15).Value = UpdateRow.CO
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(16).Value = If((UpdateRow.MB Is Nothing), DBNull.Value, UpdateRow.MB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(17).Value = If((UpdateRow.MO Is Nothing), DBNull.Value, UpdateRow.MO)
                Cmd.Parameters.Add("@pPengirimanPaket", SqlDbType.VarChar)
                Cmd.Parameters(18).Value = If((UpdateRow.PengirimanPaket Is Nothing), DBNull.Value, UpdateRow.PengirimanPaket)
                Cmd.Parameters.Add("@pPenerimaanPaket", SqlDbType.VarChar)
                Cmd.Parameters(19).Value = If((UpdateRow.PenerimaanPaket Is Nothing), DBNull.Value, UpdateRow.PenerimaanPaket)
                Cmd.Parameters.Add("@pPersenPengirimanPaket", SqlDbType.Decimal)
                Cmd.Parameters(20).Value = If((UpdateRow.PersenPengirimanPaket Is Nothing), DBNull.Value, UpdateRow.PersenPengirimanPaket)
                Cmd.Parameters.Add("@pPersenPenerimaanPaket", SqlDbType.Decimal)
                Cmd.Parameters(21).Value = If((UpdateRow.PersenPenerimaanPaket Is Nothing), DBNull.Value, UpdateRow.PersenPenerimaanPaket)
                Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                Cmd.Parameters(22).Value = If((UpdateRow.KodeDestinasi Is Nothing), DBNull.Value, UpdateRow.KodeDestinasi)
                Cmd.Parameters.Add("@pPenjualanTiket", SqlDbType.VarChar)
                Cmd.Parameters(23).Value = If((UpdateRow.PenjualanTiket Is Nothing), DBNull.Value, UpdateRow.PenjualanTiket)
                Cmd.Parameters.Add("@pDivisi", SqlDbType.VarChar)
                Cmd.Parameters(24).Value = If((UpdateRow.Divisi Is Nothing), DBNull.Value, UpdateRow.Divisi)
                Cmd.Parameters.Add("@pWilayah", SqlDbType.VarChar)
                Cmd.Parameters(25).Value = If((UpdateRow.Wilayah Is Nothing), DBNull.Value, UpdateRow.Wilayah)
                Cmd.Parameters.Add("@pOtherFee", SqlDbType.Decimal)
                Cmd.Parameters(26).Value = If((UpdateRow.OtherFee Is Nothing), DBNull.Value, UpdateRow.OtherFee)
                Cmd.Parameters.Add("@pFoodFee", SqlDbType.VarChar)
                Cmd.Parameters(27).Value = If((UpdateRow.FoodFee Is Nothing), DBNull.Value, UpdateRow.FoodFee)
                Cmd.Parameters.Add("@pAgentFee", SqlDbType.Decimal)
                Cmd.Parameters(28).Value = If((UpdateRow.AgentFee Is Nothing), DBNull.Value, UpdateRow.AgentFee)
                ' Runs the UPDATE and the reselect together. The reader's only result set is the
                ' reselect.
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)

            Else

                ' The transaction path skips the GetDataByKey refresh. After clearing, it binds
                ' the same 29 parameters at indices 0 to 28 on SqlTransObj's command.
                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeAgen
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeAgen
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = If((UpdateRow.NamaAgen Is Nothing), DBNull.Value, UpdateRow.NamaAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pLokasiAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = If((UpdateRow.LokasiAgen Is Nothing), DBNull.Value, UpdateRow.LokasiAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pPenanggungJawab", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = If((UpdateRow.PenanggungJawab Is Nothing), DBNull.Value, UpdateRow.PenanggungJawab)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoTlp", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = If((UpdateRow.NoTlp Is Nothing), DBNull.Value, UpdateRow.NoTlp)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglBerlakuSertifikat", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(6).Value = If((UpdateRow.TglBerlakuSertifikat Is Nothing), DBNull.Value, UpdateRow.TglBerlakuSertifikat)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglBerakhirSertifikat", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = If((UpdateRow.TglBerakhirSertifikat Is Nothing), DBNull.Value, UpdateRow.TglBerakhirSertifikat)
                SqlTransObj.SqlCmd.Parameters.Add("@pFotoSertifikat", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = If((UpdateRow.FotoSertifikat Is Nothing), DBNull.Value, UpdateRow.FotoSertifikat)
                SqlTransObj.SqlCmd.Parameters.Add("@pWarnaBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = If((UpdateRow.WarnaBangku Is Nothing), DBNull.Value, UpdateRow.WarnaBangku)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = If((UpdateRow.KodePickup Is Nothing), DBNull.Value, UpdateRow.KodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pKomisi", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(11).Value = If((UpdateRow.Komisi Is Nothing), DBNull.Value, UpdateRow.Komisi)
                SqlTransObj.SqlCmd.Parameters.Add("@pHandlingPassenger", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(12).Value = If((CObj(UpdateRow.HandlingPassenger) Is Nothing), DBNull.Value, UpdateRow.HandlingPassenger)
                SqlTransObj.SqlCmd.Parameters.Add("@pPrefixCode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = If((UpdateRow.PrefixCode Is Nothing), DBNull.Value, UpdateRow.PrefixCode)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(15).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = If((UpdateRow.MB Is Nothing), DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(17).Value = If((UpdateRow.MO Is Nothing), DBNull.Value, UpdateRow.MO)
                SqlTransObj.SqlCmd.Parameters.Add("@pPengirimanPaket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = If((UpdateRow.PengirimanPaket Is Nothing), DBNull.Value, UpdateRow.PengirimanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pPenerimaanPaket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = If((UpdateRow.PenerimaanPaket Is Nothing), DBNull.Value, UpdateRow.PenerimaanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenPengirimanPaket", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(20).Value = If((UpdateRow.PersenPengirimanPaket Is Nothing), DBNull.Value, UpdateRow.PersenPengirimanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenPenerimaanPaket", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(21).Value = If((UpdateRow.PersenPenerimaanPaket Is Nothing), DBNull.Value, UpdateRow.PersenPenerimaanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(22).Value = If((UpdateRow.KodeDestinasi Is Nothing), DBNull.Value, UpdateRow.KodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pPenjualanTiket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(23).Value = If((UpdateRow.PenjualanTiket Is Nothing), DBNull.Value, UpdateRow.PenjualanTiket)
                SqlTransObj.SqlCmd.Parameters.Add("@pDivisi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(24).Value = If((UpdateRow.Divisi Is Nothing), DBNull.Value, UpdateRow.Divisi)
                SqlTransObj.SqlCmd.Parameters.Add("@pWilayah", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(25).Value = If((UpdateRow.Wilayah Is Nothing), DBNull.Value, UpdateRow.Wilayah)
                SqlTransObj.SqlCmd.Parameters.Add("@pOtherFee", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(26).Value = If((UpdateRow.OtherFee Is Nothing), DBNull.Value, UpdateRow.OtherFee)
                SqlTransObj.SqlCmd.Parameters.Add("@pFoodFee", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(27).Value = If((UpdateRow.FoodFee Is Nothing), DBNull.Value, UpdateRow.FoodFee)
                SqlTransObj.SqlCmd.Parameters.Add("@pAgentFee", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(28).Value = If((UpdateRow.AgentFee Is Nothing), DBNull.Value, UpdateRow.AgentFee)
                ' No CommandBehavior is passed, so the transaction's connection stays open after
                ' the reader closes.
                Reader = SqlTransObj.SqlCmd.ExecuteReader()

            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing
            ' pkKodeAgen follows a key change: after the example above it becomes "A02", so
            ' another Update without a new BeginUpdate targets the renamed row. This line runs
            ' whenever no exception occurred, even if the UPDATE matched no row.
            pkKodeAgen = UpdateRow.KodeAgen

            ' SUCCESS does not mean a row changed. IsHasResult False after this call means the
            ' reselect found nothing under the new key.
            Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            ' On failure pkKodeAgen keeps the old key, so a retry after correcting UpdateRow still
            ' targets the original row.
            If (Reader IsNot Nothing) Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Dispose()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Same write as Update without the reselect. It needs the same BeginUpdate-then-edit order and
    ''' moves pkKodeAgen to UpdateRow.KodeAgen after a call with no exception.
    ''' </summary>
    Public Function UpdateNoSelect() As ExecutionResult

        ' Same guard as in Update: an unset or empty key returns at once.
        If (pkKodeAgen = Nothing) Then
            Return New ExecutionResult
        End If

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' Only the UPDATE runs, so the reader gets no result set.
            Cmd.CommandText = FAdministration_AgentU_NS
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_AgentU_NS

        End If

        Try

            If (SqlTransObj Is Nothing) Then

                ' The rows fetched here do not survive the call: AssignResult below gets no result
                ' set and clears Rows.
                GetDataByKey(pkKodeAgen)

                Cmd.Parameters.Add("@pkKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pkKodeAgen
                Cmd.Parameters.Add("@ppkKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = UpdateRow.KodeAgen
                Cmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = If((UpdateRow.NamaAgen Is Nothing), DBNull.Value, UpdateRow.NamaAgen)
                Cmd.Parameters.Add("@pLokasiAgen", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = If((UpdateRow.LokasiAgen Is Nothing), DBNull.Value, UpdateRow.LokasiAgen)
                Cmd.Parameters.Add("@pPenanggungJawab", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = If((UpdateRow.PenanggungJawab Is Nothing), DBNull.Value, UpdateRow.PenanggungJawab)
                Cmd.Parameters.Add("@pNoTlp", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = If((UpdateRow.NoTlp Is Nothing), DBNull.Value, UpdateRow.NoTlp)
                Cmd.Parameters.Add("@pTglBerlakuSertifikat", SqlDbType.DateTime)
                Cmd.Parameters(6).Value = If((UpdateRow.TglBerlakuSertifikat Is Nothing), DBNull.Value, UpdateRow.TglBerlakuSertifikat)
                Cmd.Parameters.Add("@pTglBerakhirSertifikat", SqlDbType.DateTime)
                Cmd.Parameters(7).Value = If((UpdateRow.TglBerakhirSertifikat Is Nothing), DBNull.Value, UpdateRow.TglBerakhirSertifikat)
                Cmd.Parameters.Add("@pFotoSertifikat", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = If((UpdateRow.FotoSertifikat Is Nothing), DBNull.Value, UpdateRow.FotoSertifikat)
                Cmd.Parameters.Add("@pWarnaBangku", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = If((UpdateRow.WarnaBangku Is Nothing), DBNull.Value, UpdateRow.WarnaBangku)
                Cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = If((UpdateRow.KodePickup Is Nothing), DBNull.Value, UpdateRow.KodePickup)
                Cmd.Parameters.Add("@pKomisi", SqlDbType.Decimal)
                Cmd.Parameters(11).Value = If((UpdateRow.Komisi Is Nothing), DBNull.Value, UpdateRow.Komisi)
                Cmd.Parameters.Add("@pHandlingPassenger", SqlDbType.Int)
                Cmd.Parameters(12).Value = If((CObj(UpdateRow.HandlingPassenger) Is Nothing), DBNull.Value, UpdateRow.HandlingPassenger)
                Cmd.Parameters.Add("@pPrefixCode", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = If((UpdateRow.PrefixCode Is Nothing), DBNull.Value, UpdateRow.PrefixCode)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(14).Value = UpdateRow.CB
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(15).Value = UpdateRow.CO
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(16).Value = If((UpdateRow.MB Is Nothing), DBNull.Value, UpdateRow.MB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(17).Value = If((UpdateRow.MO Is Nothing), DBNull.Value, UpdateRow.MO)
                Cmd.Parameters.Add("@pPengirimanPaket", SqlDbType.VarChar)
                Cmd.Parameters(18).Value = If((UpdateRow.PengirimanPaket Is Nothing), DBNull.Value, UpdateRow.PengirimanPaket)
                Cmd.Parameters.Add("@pPenerimaanPaket", SqlDbType.VarChar)
                Cmd.Parameters(19).Value = If((UpdateRow.PenerimaanPaket Is Nothing), DBNull.Value, UpdateRow.PenerimaanPaket)
                Cmd.Parameters.Add("@pPersenPengirimanPaket", SqlDbType.Decimal)
                Cmd.Parameters(20).Value = If((UpdateRow.PersenPengirimanPaket Is Nothing), DBNull.Value, UpdateRow.PersenPengirimanPaket)
                Cmd.Parameters.Add("@pPersenPenerimaanPaket", SqlDbType.Decimal)
                Cmd.Parameters(21).Value = If((UpdateRow.PersenPenerimaanPaket Is Nothing), DBNull.Value, UpdateRow.PersenPenerimaanPaket)
                Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                Cmd.Parameters(22).Value = If((UpdateRow.KodeDestinasi Is Nothing), DBNull.Value, UpdateRow.KodeDestinasi)
                Cmd.Parameters.Add("@pPenjualanTiket", SqlDbType.VarChar)
                Cmd.Parameters(23).Value = If((UpdateRow.PenjualanTiket Is Nothing), DBNull.Value, UpdateRow.PenjualanTiket)
                Cmd.Parameters.Add("@pDivisi", SqlDbType.VarChar)
                Cmd.Parameters(24).Value = If((UpdateRow.Divisi Is Nothing), DBNull.Value, UpdateRow.Divisi)
                Cmd.Parameters.Add("@pWilayah", SqlDbType.VarChar)
                Cmd.Parameters(25).Value = If((UpdateRow.Wilayah Is Nothing), DBNull.Value, UpdateRow.Wilayah)
                Cmd.Parameters.Add("@pOtherFee", SqlDbType.Decimal)
                Cmd.Parameters(26).Value = If((UpdateRow.OtherFee Is Nothing), DBNull.Value, UpdateRow.OtherFee)
                Cmd.Parameters.Add("@pFoodFee", SqlDbType.VarChar)
                Cmd.Parameters(27).Value = If((UpdateRow.FoodFee Is Nothing), DBNull.Value, UpdateRow.FoodFee)
                Cmd.Parameters.Add("@pAgentFee", SqlDbType.Decimal)
                Cmd.Parameters(28).Value = If((UpdateRow.AgentFee Is Nothing), DBNull.Value, UpdateRow.AgentFee)
                ' Executed mainly for its side effect. The reader only serves to run the UPDATE
                ' and to feed AssignResult.
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)

            Else

                ' Clearing first lets the indices 0 to 28 below match the Add order.
                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeAgen
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeAgen
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = If((UpdateRow.NamaAgen Is Nothing), DBNull.Value, UpdateRow.NamaAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pLokasiAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = If((UpdateRow.LokasiAgen Is Nothing), DBNull.Value, UpdateRow.LokasiAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pPenanggungJawab", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = If((UpdateRow.PenanggungJawab Is Nothing), DBNull.Value, UpdateRow.PenanggungJawab)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoTlp", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = If((UpdateRow.NoTlp Is Nothing), DBNull.Value, UpdateRow.NoTlp)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglBerlakuSertifikat", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(6).Value = If((UpdateRow.TglBerlakuSertifikat Is Nothing), DBNull.Value, UpdateRow.TglBerlakuSertifikat)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglBerakhirSertifikat", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(7).Value = If((UpdateRow.TglBerakhirSertifikat Is Nothing), DBNull.Value, UpdateRow.TglBerakhirSertifikat)
                SqlTransObj.SqlCmd.Parameters.Add("@pFotoSertifikat", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = If((UpdateRow.FotoSertifikat Is Nothing), DBNull.Value, UpdateRow.FotoSertifikat)
                SqlTransObj.SqlCmd.Parameters.Add("@pWarnaBangku", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = If((UpdateRow.WarnaBangku Is Nothing), DBNull.Value, UpdateRow.WarnaBangku)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = If((UpdateRow.KodePickup Is Nothing), DBNull.Value, UpdateRow.KodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pKomisi", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(11).Value = If((UpdateRow.Komisi Is Nothing), DBNull.Value, UpdateRow.Komisi)
                SqlTransObj.SqlCmd.Parameters.Add("@pHandlingPassenger", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(12).Value = If((CObj(UpdateRow.HandlingPassenger) Is Nothing), DBNull.Value, UpdateRow.HandlingPassenger)
                SqlTransObj.SqlCmd.Parameters.Add("@pPrefixCode", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = If((UpdateRow.PrefixCode Is Nothing), DBNull.Value, UpdateRow.PrefixCode)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(15).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = If((UpdateRow.MB Is Nothing), DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(17).Value = If((UpdateRow.MO Is Nothing), DBNull.Value, UpdateRow.MO)
                SqlTransObj.SqlCmd.Parameters.Add("@pPengirimanPaket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = If((UpdateRow.PengirimanPaket Is Nothing), DBNull.Value, UpdateRow.PengirimanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pPenerimaanPaket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = If((UpdateRow.PenerimaanPaket Is Nothing), DBNull.Value, UpdateRow.PenerimaanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenPengirimanPaket", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(20).Value = If((UpdateRow.PersenPengirimanPaket Is Nothing), DBNull.Value, UpdateRow.PersenPengirimanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenPenerimaanPaket", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(21).Value = If((UpdateRow.PersenPenerimaanPaket Is Nothing), DBNull.Value, UpdateRow.PersenPenerimaanPaket)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(22).Value = If((UpdateRow.KodeDestinasi Is Nothing), DBNull.Value, UpdateRow.KodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pPenjualanTiket", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(23).Value = If((UpdateRow.PenjualanTiket Is Nothing), DBNull.Value, UpdateRow.PenjualanTiket)
                SqlTransObj.SqlCmd.Parameters.Add("@pDivisi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(24).Value = If((UpdateRow.Divisi Is Nothing), DBNull.Value, UpdateRow.Divisi)
                SqlTransObj.SqlCmd.Parameters.Add("@pWilayah", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(25).Value = If((UpdateRow.Wilayah Is Nothing), DBNull.Value, UpdateRow.Wilayah)
                SqlTransObj.SqlCmd.Parameters.Add("@pOtherFee", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(26).Value = If((UpdateRow.OtherFee Is Nothing), DBNull.Value, UpdateRow.OtherFee)
                SqlTransObj.SqlCmd.Parameters.Add("@pFoodFee", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(27).Value = If((UpdateRow.FoodFee Is Nothing), DBNull.Value, UpdateRow.FoodFee)
                SqlTransObj.SqlCmd.Parameters.Add("@pAgentFee", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(28).Value = If((UpdateRow.AgentFee Is Nothing), DBNull.Value, UpdateRow.AgentFee)
                Reader = SqlTransObj.SqlCmd.ExecuteReader()

            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            ' With no result set, AssignResult has just emptied Rows, so RowCount is 0 after a
            ' successful call.
            Reader.Close()
            Reader = Nothing
            ' Moves the remembered key to the value just written, exactly as Update does, so
            ' repeated calls follow a renamed row.
            pkKodeAgen = UpdateRow.KodeAgen

            ' SUCCESS is reported even if no row had the remembered key. This variant gives no way
            ' to tell that case apart.
            Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If (Reader IsNot Nothing) Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Dispose()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Changes columns on all rows matching a raw predicate. For example, Filter "[Wilayah] = 'A'"
    ''' with SetValues "[Divisi] = 'B'" runs SELECT ... WHERE [Wilayah] = 'A'; UPDATE
    ''' [Administration_Agent] SET [Divisi] = 'B' WHERE [Wilayah] = 'A';
    ''' </summary>
    Public Function UpdateFilter(Filter As String, SetValues As String) As ExecutionResult

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Reader As SqlDataReader = Nothing

        If (SqlTransObj Is Nothing) Then

            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' Both values are spliced into the text verbatim. An empty Filter or SetValues makes
            ' the SQL invalid and the call FAILED.
            Cmd.CommandText = String.Format(FAdministration_AgentUF, Filter, SetValues)
            Cmd.Connection.Open()

        Else

            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_AgentUF, Filter, SetValues)

        End If

        Try

            If (SqlTransObj Is Nothing) Then
                ' The reader's first result set is the pre-update SELECT, so Rows shows values
                ' from before the change.
                Reader = Cmd.ExecuteReader(Me.CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Reader = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            'Assing Result
            Result.IsHasResult = AssignResult(Reader)

            Reader.Close()
            Reader = Nothing

            ' SUCCESS covers a predicate that matched no rows as well; RowCount is then 0.
            Result.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            If (Reader IsNot Nothing) Then Reader.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If (SqlTransObj Is Nothing) Then
            Cmd.Connection.Dispose()
            Cmd.Dispose()
        End If

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Writes every row queued in InsertRow to the table in one SqlBulkCopy operation, instead of
    ''' running INSERT statements row by row. The queue is cleared only after a successful write, so
    ''' a failed call leaves the rows in place for a retry. Rows and UpdateRow are not touched.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult

        Dim Result As New ExecutionResult

        Try
            'preparing table structure
            Dim MyTable As DataTable = New DataTable("Administration_Agent")
            ' Columns.Add with only a name creates columns of the default String type, so
            ' converting each value to its destination column type is left to the bulk copy.
            MyTable.Columns.Add("KodeAgen")
            MyTable.Columns.Add("NamaAgen")
            MyTable.Columns.Add("LokasiAgen")
            MyTable.Columns.Add("PenanggungJawab")
            MyTable.Columns.Add("NoTlp")
            MyTable.Columns.Add("TglBerlakuSertifikat")
            MyTable.Columns.Add("TglBerakhirSertifikat")
            MyTable.Columns.Add("FotoSertifikat")
            MyTable.Columns.Add("WarnaBangku")
            MyTable.Columns.Add("KodePickup")
            MyTable.Columns.Add("Komisi")
            MyTable.Columns.Add("HandlingPassenger")
            MyTable.Columns.Add("PrefixCode")
            MyTable.Columns.Add("CB")
            MyTable.Columns.Add("CO")
            MyTable.Columns.Add("MB")
            MyTable.Columns.Add("MO")
            MyTable.Columns.Add("PengirimanPaket")
            MyTable.Columns.Add("PenerimaanPaket")
            MyTable.Columns.Add("PersenPengirimanPaket")
            MyTable.Columns.Add("PersenPenerimaanPaket")
            MyTable.Columns.Add("KodeDestinasi")
            MyTable.Columns.Add("PenjualanTiket")
            MyTable.Columns.Add("Divisi")
            MyTable.Columns.Add("Wilayah")
            MyTable.Columns.Add("OtherFee")
            MyTable.Columns.Add("FoodFee")
            MyTable.Columns.Add("AgentFee")

            ' Inside this loop Row is the loop variable, not the Row property. RowArray must
            ' supply its values in the column order above, and an array longer than 28 makes
            ' Rows.Add throw, so the call fails before anything is sent.
            For Each Row As Administration_AgentRow In InsertRow
                MyTable.Rows.Add(Row.RowArray)
            Next

            'Binding to SqlBulkCopy
            If (SqlTransObj Is Nothing) Then

                ' The standalone path opens its own connection. The Using blocks dispose the bulk
                ' copy and the connection even when WriteToServer throws.
                Using MyConnection As New SqlConnection(ConnectionString)
                    MyConnection.Open()

                    ' No ColumnMappings are set, so SqlBulkCopy matches source columns to the
                    ' destination table by ordinal position. The column order above must match the
                    ' table's physical column order, not just its names.
                    Using Sbc As New SqlBulkCopy(MyConnection)
                        Sbc.DestinationTableName = "Administration_Agent"
                        Sbc.WriteToServer(MyTable)
                    End Using

                    MyTable.Dispose()
                End Using

            Else

                ' The transaction path runs the bulk copy on SqlTransObj's open connection and
                ' transaction, so the rows commit or roll back together with the rest of that
                ' transaction.
                Using Sbc As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    Sbc.DestinationTableName = "Administration_Agent"
                    Sbc.WriteToServer(MyTable)
                End Using
                MyTable.Dispose()

            End If

            Result.Result = RESULTTYPE.SUCCESS
            ' Emptied only here, after both building the table and writing it succeeded. An empty
            ' queue still reaches this point with SUCCESS.
            InsertRow.Clear()

        Catch ex As Exception
            ' A failure leaves InsertRow as it was, so the caller can inspect or retry it.
            ' IsHasResult is not set by this method on either path.
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        LastExecutionResult = Result

        Return Result

    End Function

    ''' <summary>
    ''' Returns True when a row with this KodeAgen exists, meaning the key is already taken, and
    ''' False when the lookup finds none. It runs GetDataByKey, so Rows and LastExecutionResult are
    ''' replaced as a side effect.
    ''' </summary>
    Public Function IsKeyAvailable(pKodeAgen As String) As Boolean

        Try

            ' GetDataByKey turns query errors into a FAILED result instead of throwing, so this
            ' check reads only IsHasResult and ignores the RESULTTYPE.
            Dim Result As ExecutionResult = GetDataByKey(pKodeAgen)

            If Result.IsHasResult Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Exceptions that escape GetDataByKey, such as a failure to open the connection, are
            ' rethrown with their original stack.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Turns a reader into Rows for every reader-based method except BeginUpdate. It replaces Rows
    ''' with one row object per record of the reader's current result set and returns whether any
    ''' were read. It never calls NextResult, so in the multi-statement batches only the leading
    ''' SELECT is read.
    ''' </summary>
    Public Function AssignResult(Dr As SqlClient.SqlDataReader) As Boolean

        ' Clearing first makes each call replace the list. When the reader has no result set, Read
        ' returns False at once and Rows ends empty.
        Rows.Clear()

        While Dr.Read

            Dim R As Administration_AgentRow = New Administration_AgentRow
            ' KodeAgen is copied without a DBNull check, unlike the optional columns that follow.
            R.KodeAgen = Dr(0)
            R.NamaAgen = If((Dr.IsDBNull(1)), Nothing, Dr(1))
            R.LokasiAgen = If((Dr.IsDBNull(2)), Nothing, Dr(2))
            R.PenanggungJawab = If((Dr.IsDBNull(3)), Nothing, Dr(3))
            R.NoTlp = If((Dr.IsDBNull(4)), Nothing, Dr(4))
            ' The dates are copied as the objects the reader returns. NULL becomes Nothing rather
            ' than a default date.
            R.TglBerlakuSertifikat = If((Dr.IsDBNull(5)), Nothing, Dr(5))
            R.TglBerakhirSertifikat = If((Dr.IsDBNull(6)), Nothing, Dr(6))
            R.FotoSertifikat = If((Dr.IsDBNull(7)), Nothing, Dr(7))
            R.WarnaBangku = If((Dr.IsDBNull(8)), Nothing, Dr(8))
            R.KodePickup = If((Dr.IsDBNull(9)), Nothing, Dr(9))
            ' The value goes through CDbl before CDec, which keeps 15 significant digits. For
            ' example, a stored 12345678901234.5678 comes back as 12345678901234.6.
            R.Komisi = If((Dr.IsDBNull(10)), Nothing, New Decimal?(CDec(CDbl(Dr(10)))))
            ' The If here has type Integer, so a NULL HandlingPassenger becomes 0 in the row
            ' object, the same as in BeginUpdate.
            R.HandlingPassenger = If((Dr.IsDBNull(11)), Nothing, CInt(Dr(11)))
            R.PrefixCode = If((Dr.IsDBNull(12)), Nothing, Dr(12))
            ' CB and CO, at ordinals 13 and 14, are copied without an IsDBNull check, so a NULL
            ' would reach the properties as DBNull.Value.
            R.CB = Dr(13)
            R.CO = Dr(14)
            R.MB = If((Dr.IsDBNull(15)), Nothing, Dr(15))
            R.MO = If((Dr.IsDBNull(16)), Nothing, Dr(16))
            R.PengirimanPaket = If((Dr.IsDBNull(17)), Nothing, Dr(17))
            R.PenerimaanPaket = If((Dr.IsDBNull(18)), Nothing, Dr(18))
            R.PersenPengirimanPaket = If((Dr.IsDBNull(19)), Nothing, New Decimal?(CDec(CDbl(Dr(19)))))
            R.PersenPenerimaanPaket = If((Dr.IsDBNull(20)), Nothing, New Decimal?(CDec(CDbl(Dr(20)))))
            R.KodeDestinasi = If((Dr.IsDBNull(21)), Nothing, Dr(21))
            R.PenjualanTiket = If((Dr.IsDBNull(22)), Nothing, Dr(22))
            R.Divisi = If((Dr.IsDBNull(23)), Nothing, Dr(23))
            R.Wilayah = If((Dr.IsDBNull(24)), Nothing, Dr(24))
            R.OtherFee = If((Dr.IsDBNull(25)), Nothing, New Decimal?(CDec(CDbl(Dr(25)))))
            R.FoodFee = If((Dr.IsDBNull(26)), Nothing, Dr(26))
            R.AgentFee = If((Dr.IsDBNull(27)), Nothing, New Decimal?(CDec(CDbl(Dr(27)))))
            ' Each record gets a new row object, so the entries in Rows are independent of one
            ' another and of UpdateRow.
            Rows.Add(R)

        End While

        ' True means at least one record was read. Callers store this as IsHasResult.
        If (Rows.Count > 0) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
