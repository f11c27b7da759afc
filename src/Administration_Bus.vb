Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Collections.Generic

''' <summary>
''' Wraps the Administration_Bus table of a SQL Server database. The private SQL texts below are run
''' by the query methods. Their reader results are turned into Administration_BusRow objects by
''' AssignResult and kept in Rows, and the outcome is stored in LastExecutionResult as well as
''' returned. The constructor fixes one of two modes. With a connection string, each call opens and
''' closes its own connection; with a SqlTrans object, calls reuse that object's shared command,
''' connection and transaction. Updates go BeginUpdate, edit UpdateRow, then Update; bulk inserts go
''' AddToInsertRow repeatedly, then BulkInsert.
''' </summary>
Public Class Administration_Bus

    ''' <summary>
    ''' Used only when the instance is built with the connection-string constructor: each
    ''' non-transactional call creates a new SqlConnection from it, and BulkInsert opens one too. In
    ''' transaction mode it stays empty and is not read.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader on the non-transactional path. With the default CloseConnection,
    ''' closing the reader also closes the connection, so the later Cmd.Connection.Close() finds it
    ''' already closed. The transactional path ignores this field and calls ExecuteReader without a
    ''' behaviour, which keeps the shared connection open for the rest of the transaction.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Copy of the ExecutionResult from the latest call that reached its end; the methods overwrite
    ''' it just before returning. A call that throws before its Try block, such as a failed
    ''' Connection.Open(), leaves the earlier result in place, and so do the early returns of Update
    ''' and UpdateNoSelect.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Result set of the latest read, rebuilt from scratch by AssignResult on each query. Insert,
    ''' Update and the delete methods also fill it with whatever their batch selects. BeginUpdate
    ''' clears it and does not refill it.
    ''' </summary>
    Public Rows As New List(Of Administration_BusRow)
    ''' <summary>
    ''' Queue of extra named parameters for the caller's own SQL. Only GetDataByQuery and
    ''' GetDataByParam copy it onto the command. After a read that completes without error they
    ''' replace it with an empty list, so the next call starts clean. If the read throws, the queued
    ''' parameters remain for the next call.
    ''' </summary>
    Public SqlCmdParamList As New List(Of SqlCmdParam)

#Region "DALProperties"

    ''' <summary>
    ''' Pairs of column name and display caption. PrepareNewColName rebuilds it whenever
    ''' Administration_BusDataTable is read, and it is passed to ReplaceColumnName there.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' Working copy of one row for the update cycle. BeginUpdate reloads it from the database, the
    ''' caller edits its fields, and Update or UpdateNoSelect writes all 21 fields back. Its KodeBus
    ''' becomes the row's key after the update, so changing it renames the row.
    ''' </summary>
    Public UpdateRow As New Administration_BusRow
    ''' <summary>
    ''' Rows waiting for BulkInsert. AddToInsertRow appends to it, and BulkInsert empties it only
    ''' after the copy to the server succeeds.
    ''' </summary>
    Public InsertRow As New List(Of Administration_BusRow)

#End Region

#Region "KeyOperations"

    ''' <summary>
    ''' Key of the row under update, captured by BeginUpdate and used in the WHERE clause of the
    ''' update statements. It starts as Nothing, which makes Update and UpdateNoSelect return
    ''' without touching the database. After a successful update it follows UpdateRow.KodeBus, so a
    ''' renamed row can be updated again.
    ''' </summary>
    Private pkKodeBus As String = Nothing

#End Region

#Region "SQLQueries"

    ''' <summary>
    ''' Set only by the SqlTrans constructor. When it is Nothing, the methods build their own
    ''' command and connection. Otherwise they borrow its SqlCmd (and BulkInsert borrows its SqlCon
    ''' and SqlTrn), clearing old parameters first because that command is shared between calls.
    ''' </summary>
    Private SqlTransObj As SqlTrans
    ''' <summary>
    ''' Unfiltered select of the 21 columns, used by GetData. AssignResult reads the columns by
    ''' index in this order, and the other SELECT texts in this class list them in the same order.
    ''' </summary>
    Private FAdministration_BusSA As String = _
			"SELECT " & _
				"[KodeBus], " & _
				"[KodeTipeBus], " & _
				"[NoPlatKendaraan], " & _
				"[TanggalBeli], " & _
				"[KapasitasPenumpang], " & _
				"[KapasitasBagasi], " & _
				"[Merk], " & _
				"[HakKepemilikan], " & _
				"[TanggalSTNK], " & _
				"[Status], " & _
				"[CB], " & _
				"[CO], " & _
				"[MB], " & _
				"[MO], " & _
				"[KilometerAkhir], " & _
				"[NamaPT], " & _
				"[BiayaPerjalananTambahan], " & _
				"[KomisiKenek], " & _
				"[SkemaBiayaPerjalanan], " & _
				"[PPDitambah], " & _
				"[TipeBus] " & _
			"FROM [Administration_Bus];"

    Private FAdministration_BusSAP As String = _
			"SELECT " & _
				"[KodeBus], " & _
				"[KodeTipeBus], " & _
				"[NoPlatKendaraan], " & _
				"[TanggalBeli], " & _
				"[KapasitasPenumpang], " & _
				"[KapasitasBagasi], " & _
				"[Merk], " & _
				"[HakKepemilikan], " & _
				"[TanggalSTNK], " & _
				"[Status], " & _
				"[CB], " & _
				"[CO], " & _
				"[MB], " & _
				"[MO], " & _
				"[KilometerAkhir], " & _
				"[NamaPT], " & _
				"[BiayaPerjalananTambahan], " & _
				"[KomisiKenek], " & _
				"[SkemaBiayaPerjalanan], " & _
				"[PPDitambah], " & _
				"[TipeBus] " & _
			"FROM [Administration_Bus] WHERE {0};"

    Private FAdministration_BusSAF As String = _
			"SELECT " & _
				"[KodeBus], " & _
				"[KodeTipeBus], " & _
				"[NoPlatKendaraan], " & _
				"[TanggalBeli], " & _
				"[KapasitasPenumpang], " & _
				"[KapasitasBagasi], " & _
				"[Merk], " & _
				"[HakKepemilikan], " & _
				"[TanggalSTNK], " & _
				"[Status], " & _
				"[CB], " & _
				"[CO], " & _
				"[MB], " & _
				"[MO], " & _
				"[KilometerAkhir], " & _
				"[NamaPT], " & _
				"[BiayaPerjalananTambahan], " & _
				"[KomisiKenek], " & _
				"[SkemaBiayaPerjalanan], " & _
				"[PPDitambah], " & _
				"[TipeBus] " & _
			"FROM [Administration_Bus] WHERE {0};"

    ''' <summary>
    ''' TOP-limited filtered select in which {0} takes the condition and {1} the row count.
    ''' GetDataFilterTopN passes (Filter, NumberOfRows), so Filter "1=1" with NumberOfRows 5 gives
    ''' "SELECT TOP 5 ... WHERE 1=1;". With no ORDER BY in the text, the server decides which five
    ''' rows come back.
    ''' </summary>
    Private FAdministration_BusSAFTOPN As String = _
			"SELECT TOP {1} " & _
				"[KodeBus], " & _
				"[KodeTipeBus], " & _
				"[NoPlatKendaraan], " & _
				"[TanggalBeli], " & _
				"[KapasitasPenumpang], " & _
				"[KapasitasBagasi], " & _
				"[Merk], " & _
				"[HakKepemilikan], " & _
				"[TanggalSTNK], " & _
				"[Status], " & _
				"[CB], " & _
				"[CO], " & _
				"[MB], " & _
				"[MO], " & _
				"[KilometerAkhir], " & _
				"[NamaPT], " & _
				"[BiayaPerjalananTambahan], " & _
				"[KomisiKenek], " & _
				"[SkemaBiayaPerjalanan], " & _
				"[PPDitambah], " & _
				"[TipeBus] " & _
			"FROM [Administration_Bus] WHERE {0};"

    Private FAdministration_BusSK As String = _
			"SELECT " & _
				"[KodeBus], " & _
				"[KodeTipeBus], " & _
				"[NoPlatKendaraan], " & _
				"[TanggalBeli], " & _
				"[KapasitasPenumpang], " & _
				"[KapasitasBagasi], " & _
				"[Merk], " & _
				"[HakKepemilikan], " & _
				"[TanggalSTNK], " & _
				"[Status], " & _
				"[CB], " & _
				"[CO], " & _
				"[MB], " & _
				"[MO], " & _
				"[KilometerAkhir], " & _
				"[NamaPT], " & _
				"[BiayaPerjalananTambahan], " & _
				"[KomisiKenek], " & _
				"[SkemaBiayaPerjalanan], " & _
				"[PPDitambah], " & _
				"[TipeBus] " & _
			"FROM [Administration_Bus] WHERE [KodeBus] = @pKodeBus;"

    Private FAdministration_BusI As String = _
			"INSERT INTO [Administration_Bus] (" & _
				"[KodeBus], " & _
				"[KodeTipeBus], " & _
				"[NoPlatKendaraan], " & _
				"[TanggalBeli], " & _
				"[KapasitasPenumpang], " & _
				"[KapasitasBagasi], " & _
				"[Merk], " & _
				"[HakKepemilikan], " & _
				"[TanggalSTNK], " & _
				"[Status], " & _
				"[CB], " & _
				"[CO], " & _
				"[MB], " & _
				"[MO], " & _
				"[KilometerAkhir], " & _
				"[NamaPT], " & _
				"[BiayaPerjalananTambahan], " & _
				"[KomisiKenek], " & _
				"[SkemaBiayaPerjalanan], " & _
				"[PPDitambah], " & _
				"[TipeBus]" & _
			") VALUES (" & _
				"@pKodeBus, " & _
				"@pKodeTipeBus, " & _
				"@pNoPlatKendaraan, " & _
				"@pTanggalBeli, " & _
				"@pKapasitasPenumpang, " & _
				"@pKapasitasBagasi, " & _
				"@pMerk, " & _
				"@pHakKepemilikan, " & _
				"@pTanggalSTNK, " & _
				"@pStatus, " & _
				"@pCB, " & _
				"@pCO, " & _
				"@pMB, " & _
				"@pMO, " & _
				"@pKilometerAkhir, " & _
				"@pNamaPT, " & _
				"@pBiayaPerjalananTambahan, " & _
				"@pKomisiKenek, " & _
				"@pSkemaBiayaPerjalanan, " & _
				"@pPPDitambah, " & _
				"@pTipeBus" & _
			"); " & _
			"SELECT " & _
				"[KodeBus], " & _
				"[KodeTipeBus], " & _
				"[NoPlatKendaraan], " & _
				"[TanggalBeli], " & _
				"[KapasitasPenumpang], " & _
				"[KapasitasBagasi], " & _
				"[Merk], " & _
				"[HakKepemilikan], " & _
				"[TanggalSTNK], " & _
				"[Status], " & _
				"[CB], " & _
				"[CO], " & _
				"[MB], " & _
				"[MO], " & _
				"[KilometerAkhir], " & _
				"[NamaPT], " & _
				"[BiayaPerjalananTambahan], " & _
				"[KomisiKenek], " & _
				"[SkemaBiayaPerjalanan], " & _
				"[PPDitambah], " & _
				"[TipeBus] " & _
			"FROM [Administration_Bus] WHERE [KodeBus] = @pKodeBus;"


    ''' <summary>
    ''' Same INSERT without the follow-up SELECT. The reader gets no rows, so InsertNoSelect leaves
    ''' Rows empty and IsHasResult False.
    ''' </summary>
    Private FAdministration_BusI_NS As String = _
			"INSERT INTO [Administration_Bus] (" & _
				"[KodeBus], " & _
				"[KodeTipeBus], " & _
				"[NoPlatKendaraan], " & _
				"[TanggalBeli], " & _
				"[KapasitasPenumpang], " & _
				"[KapasitasBagasi], " & _
				"[Merk], " & _
				"[HakKepemilikan], " & _
				"[TanggalSTNK], " & _
				"[Status], " & _
				"[CB], " & _
				"[CO], " & _
				"[MB], " & _
				"[MO], " & _
				"[KilometerAkhir], " & _
				"[NamaPT], " & _
				"[BiayaPerjalananTambahan], " & _
				"[KomisiKenek], " & _
				"[SkemaBiayaPerjalanan], " & _
				"[PPDitambah], " & _
				"[TipeBus]" & _
			") VALUES (" & _
				"@pKodeBus, " & _
				"@pKodeTipeBus, " & _
				"@pNoPlatKendaraan, " & _
				"@pTanggalBeli, " & _
				"@pKapasitasPenumpang, " & _
				"@pKapasitasBagasi, " & _
				"@pMerk, " & _
				"@pHakKepemilikan, " & _
				"@pTanggalSTNK, " & _
				"@pStatus, " & _
				"@pCB, " & _
				"@pCO, " & _
				"@pMB, " & _
				"@pMO, " & _
				"@pKilometerAkhir, " & _
				"@pNamaPT, " & _
				"@pBiayaPerjalananTambahan, " & _
				"@pKomisiKenek, " & _
				"@pSkemaBiayaPerjalanan, " & _
				"@pPPDitambah, " & _
				"@pTipeBus" & _
			");"

    ''' <summary>
    ''' Delete batch that selects the row first and deletes it after. The reader therefore returns
    ''' the row as it was before deletion, and DeleteByKey hands it back in Rows.
    ''' </summary>
    Private FAdministration_BusD As String = _
			"SELECT " & _
				"[KodeBus], " & _
				"[KodeTipeBus], " & _
				"[NoPlatKendaraan], " & _
				"[TanggalBeli], " & _
				"[KapasitasPenumpang], " & _
				"[KapasitasBagasi], " & _
				"[Merk], " & _
				"[HakKepemilikan], " & _
				"[TanggalSTNK], " & _
				"[Status], " & _
				"[CB], " & _
				"[CO], " & _
				"[MB], " & _
				"[MO], " & _
				"[KilometerAkhir], " & _
				"[NamaPT], " & _
				"[BiayaPerjalananTambahan], " & _
				"[KomisiKenek], " & _
				"[SkemaBiayaPerjalanan], " & _
				"[PPDitambah], " & _
				"[TipeBus] " & _
			"FROM [Administration_Bus] WHERE [KodeBus] = @pKodeBus; " & _
			"DELETE FROM [Administration_Bus] WHERE [KodeBus] = @pKodeBus;"

    ''' <summary>
    ''' Delete by caller-supplied condition. {0} fills both WHERE clauses with the same text, so one
    ''' condition picks both the returned rows and the deleted rows. For example, Filter "[Status] =
    ''' 'X'" returns those rows in Rows and then removes them.
    ''' </summary>
    Private FAdministration_BusDF As String = _
			"SELECT " & _
				"[KodeBus], " & _
				"[KodeTipeBus], " & _
				"[NoPlatKendaraan], " & _
				"[TanggalBeli], " & _
				"[KapasitasPenumpang], " & _
				"[KapasitasBagasi], " & _
				"[Merk], " & _
				"[HakKepemilikan], " & _
				"[TanggalSTNK], " & _
				"[Status], " & _
				"[CB], " & _
				"[CO], " & _
				"[MB], " & _
				"[MO], " & _
				"[KilometerAkhir], " & _
				"[NamaPT], " & _
				"[BiayaPerjalananTambahan], " & _
				"[KomisiKenek], " & _
				"[SkemaBiayaPerjalanan], " & _
				"[PPDitambah], " & _
				"[TipeBus] " & _
			"FROM [Administration_Bus] WHERE {0}; " & _
			"DELETE FROM [Administration_Bus] WHERE {0};"

    ''' <summary>
    ''' Removes the table's rows in one statement. It returns no result set, so Truncate ends with
    ''' Rows empty.
    ''' </summary>
    Private FAdministration_BusT As String = _
			"TRUNCATE TABLE [Administration_Bus];"

    Private FAdministration_BusU As String = _
			"UPDATE [Administration_Bus] SET " & _
				"[KodeBus] = @ppkKodeBus, " & _
				"[KodeTipeBus] = @pKodeTipeBus, " & _
				"[NoPlatKendaraan] = @pNoPlatKendaraan, " & _
				"[TanggalBeli] = @pTanggalBeli, " & _
				"[KapasitasPenumpang] = @pKapasitasPenumpang, " & _
				"[KapasitasBagasi] = @pKapasitasBagasi, " & _
				"[Merk] = @pMerk, " & _
				"[HakKepemilikan] = @pHakKepemilikan, " & _
				"[TanggalSTNK] = @pTanggalSTNK, " & _
				"[Status] = @pStatus, " & _
				"[CB] = @pCB, " & _
				"[CO] = @pCO, " & _
				"[MB] = @pMB, " & _
				"[MO] = @pMO, " & _
				"[KilometerAkhir] = @pKilometerAkhir, " & _
				"[NamaPT] = @pNamaPT, " & _
				"[BiayaPerjalananTambahan] = @pBiayaPerjalananTambahan, " & _
				"[KomisiKenek] = @pKomisiKenek, " & _
				"[SkemaBiayaPerjalanan] = @pSkemaBiayaPerjalanan, " & _
				"[PPDitambah] = @pPPDitambah, " & _
				"[TipeBus] = @pTipeBus " & _
			"WHERE [KodeBus] = @pkKodeBus; " & _
			"SELECT " & _
				"[KodeBus], " & _
				"[KodeTipeBus], " & _
				"[NoPlatKendaraan], " & _
				"[TanggalBeli], " & _
				"[KapasitasPenumpang], " & _
				"[KapasitasBagasi], " & _
				"[Merk], " & _
				"[HakKepemilikan], " & _
				"[TanggalSTNK], " & _
				"[Status], " & _
				"[CB], " & _
				"[CO], " & _
				"[MB], " & _
				"[MO], " & _
				"[KilometerAkhir], " & _
				"[NamaPT], " & _
				"[BiayaPerjalananTambahan], " & _
				"[KomisiKenek], " & _
				"[SkemaBiayaPerjalanan], " & _
				"[PPDitambah], " & _
				"[TipeBus] " & _
			"FROM [Administration_Bus] WHERE [KodeBus] = @ppkKodeBus;"

    ''' <summary>
    ''' Same two-key UPDATE without the read-back, run by UpdateNoSelect.
    ''' </summary>
    Private FAdministration_BusU_NS As String = _
			"UPDATE [Administration_Bus] SET " & _
				"[KodeBus] = @ppkKodeBus, " & _
				"[KodeTipeBus] = @pKodeTipeBus, " & _
				"[NoPlatKendaraan] = @pNoPlatKendaraan, " & _
				"[TanggalBeli] = @pTanggalBeli, " & _
				"[KapasitasPenumpang] = @pKapasitasPenumpang, " & _
				"[KapasitasBagasi] = @pKapasitasBagasi, " & _
				"[Merk] = @pMerk, " & _
				"[HakKepemilikan] = @pHakKepemilikan, " & _
				"[TanggalSTNK] = @pTanggalSTNK, " & _
				"[Status] = @pStatus, " & _
				"[CB] = @pCB, " & _
				"[CO] = @pCO, " & _
				"[MB] = @pMB, " & _
				"[MO] = @pMO, " & _
				"[KilometerAkhir] = @pKilometerAkhir, " & _
				"[NamaPT] = @pNamaPT, " & _
				"[BiayaPerjalananTambahan] = @pBiayaPerjalananTambahan, " & _
				"[KomisiKenek] = @pKomisiKenek, " & _
				"[SkemaBiayaPerjalanan] = @pSkemaBiayaPerjalanan, " & _
				"[PPDitambah] = @pPPDitambah, " & _
				"[TipeBus] = @pTipeBus " & _
			"WHERE [KodeBus] = @pkKodeBus;"

    ''' <summary>
    ''' Filtered update in which {0} is the condition and {1} the SET list. Filter "[Status] = 'X'"
    ''' with SetValues "[Status] = 'Y'" gives "... WHERE [Status] = 'X'; UPDATE [Administration_Bus]
    ''' SET [Status] = 'Y' WHERE [Status] = 'X';". Because the SELECT runs first, Rows ends up
    ''' holding the matching rows as they were before the change.
    ''' </summary>
    Private FAdministration_BusUF As String = _
			"SELECT " & _
				"[KodeBus], " & _
				"[KodeTipeBus], " & _
				"[NoPlatKendaraan], " & _
				"[TanggalBeli], " & _
				"[KapasitasPenumpang], " & _
				"[KapasitasBagasi], " & _
				"[Merk], " & _
				"[HakKepemilikan], " & _
				"[TanggalSTNK], " & _
				"[Status], " & _
				"[CB], " & _
				"[CO], " & _
				"[MB], " & _
				"[MO], " & _
				"[KilometerAkhir], " & _
				"[NamaPT], " & _
				"[BiayaPerjalananTambahan], " & _
				"[KomisiKenek], " & _
				"[SkemaBiayaPerjalanan], " & _
				"[PPDitambah], " & _
				"[TipeBus] " & _
			"FROM [Administration_Bus] WHERE {0}; " & _
			"UPDATE [Administration_Bus] SET {1} WHERE {0};"

#End Region

    ''' <summary>
    ''' First row of the latest result. It indexes Rows(0) directly, so reading it after an EMPTY
    ''' result throws ArgumentOutOfRangeException; check RowCount or the result before using it.
    ''' </summary>
    Public ReadOnly Property Row() As Administration_BusRow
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
    ''' Builds a new typed DataTable from the current Rows each time it is read. Its columns carry
    ''' the database names. The final step passes the table and the caption pairs to
    ''' ReplaceColumnName and returns what that call gives back.
    ''' </summary>
    Public ReadOnly Property Administration_BusDataTable() As DataTable
        Get
            Dim dt As New DataTable("Administration_Bus")
            ' Column types follow the row fields. Text columns are String; TanggalBeli,
            ' TanggalSTNK, CO and MO are Date; the capacities, kilometres and amounts are Integer.
            ' The order matches the values added per row below.
            dt.Columns.Add("KodeBus", GetType(String))
            dt.Columns.Add("KodeTipeBus", GetType(String))
            dt.Columns.Add("NoPlatKendaraan", GetType(String))
            dt.Columns.Add("TanggalBeli", GetType(Date))
            dt.Columns.Add("KapasitasPenumpang", GetType(Integer))
            dt.Columns.Add("KapasitasBagasi", GetType(Integer))
            dt.Columns.Add("Merk", GetType(String))
            dt.Columns.Add("HakKepemilikan", GetType(String))
            dt.Columns.Add("TanggalSTNK", GetType(Date))
            dt.Columns.Add("Status", GetType(String))
            dt.Columns.Add("CB", GetType(String))
            dt.Columns.Add("CO", GetType(Date))
            dt.Columns.Add("MB", GetType(String))
            dt.Columns.Add("MO", GetType(Date))
            dt.Columns.Add("KilometerAkhir", GetType(Integer))
            dt.Columns.Add("NamaPT", GetType(String))
            dt.Columns.Add("BiayaPerjalananTambahan", GetType(Integer))
            dt.Columns.Add("KomisiKenek", GetType(Integer))
            dt.Columns.Add("SkemaBiayaPerjalanan", GetType(String))
            dt.Columns.Add("PPDitambah", GetType(Integer))
            dt.Columns.Add("TipeBus", GetType(String))

            ' Values are added by position, so this argument list has to stay in the same order as
            ' the columns declared above.
            For Each r As Administration_BusRow In Rows
                dt.Rows.Add( _
					r.KodeBus, _
					r.KodeTipeBus, _
					r.NoPlatKendaraan, _
					r.TanggalBeli, _
					r.KapasitasPenumpang, _
					r.KapasitasBagasi, _
					r.Merk, _
					r.HakKepemilikan, _
					r.TanggalSTNK, _
					r.Status, _
					r.CB, _
					r.CO, _
					r.MB, _
					r.MO, _
					r.KilometerAkhir, _
					r.NamaPT, _
					r.BiayaPerjalananTambahan, _
					r.KomisiKenek, _
					r.SkemaBiayaPerjalanan, _
					r.PPDitambah, _
					r.TipeBus)
            Next
            ' The caption list is rebuilt just before use, so it holds one pair per column each
            ' time a table is produced.
            PrepareNewColName()
            Return ReplaceColumnName(dt, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Connection-string mode: each database call opens a fresh connection from this string and
    ''' closes it before returning.
    ''' </summary>
    Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    ''' <summary>
    ''' Transaction mode: stores the given SqlTrans and leaves ConnectionString empty. Calls then
    ''' run on its command and connection, which this class neither opens nor closes. The field
    ''' holds the same object the caller passed.
    ''' </summary>
    Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

    Public Sub AddParam(ByVal Name As String, ByVal DbType As System.Data.SqlDbType, ByVal Value As Object)
        SqlCmdParamList.Add(New SqlCmdParam(Name, DbType, Value))
    End Sub

    ''' <summary>
    ''' Fills SubColNameList with a caption for each of the 21 columns, made by splitting the name
    ''' before each capital letter. For example, KapasitasPenumpang becomes "Kapasitas Penumpang"
    ''' and NamaPT becomes "Nama P T".
    ''' </summary>
    Public Sub PrepareNewColName()
        ' Cleared first so that repeated calls, one per DataTable read, do not pile up duplicate
        ' pairs.
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodeBus", "Kode Bus"))
        SubColNameList.Add(New SubsColName("KodeTipeBus", "Kode Tipe Bus"))
        SubColNameList.Add(New SubsColName("NoPlatKendaraan", "No Plat Kendaraan"))
        SubColNameList.Add(New SubsColName("TanggalBeli", "Tanggal Beli"))
        SubColNameList.Add(New SubsColName("KapasitasPenumpang", "Kapasitas Penumpang"))
        SubColNameList.Add(New SubsColName("KapasitasBagasi", "Kapasitas Bagasi"))
        SubColNameList.Add(New SubsColName("Merk", "Merk"))
        SubColNameList.Add(New SubsColName("HakKepemilikan", "Hak Kepemilikan"))
        SubColNameList.Add(New SubsColName("TanggalSTNK", "Tanggal S T N K"))
        SubColNameList.Add(New SubsColName("Status", "Status"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
        SubColNameList.Add(New SubsColName("KilometerAkhir", "Kilometer Akhir"))
        SubColNameList.Add(New SubsColName("NamaPT", "Nama P T"))
        SubColNameList.Add(New SubsColName("BiayaPerjalananTambahan", "Biaya Perjalanan Tambahan"))
        SubColNameList.Add(New SubsColName("KomisiKenek", "Komisi Kenek"))
        SubColNameList.Add(New SubsColName("SkemaBiayaPerjalanan", "Skema Biaya Perjalanan"))
        SubColNameList.Add(New SubsColName("PPDitambah", "P P Ditambah"))
        SubColNameList.Add(New SubsColName("TipeBus", "Tipe Bus"))
    End Sub


#Region "Default_SQL_Operation"

    ''' <summary>
    ''' Reads the whole table into Rows. The result is SUCCESS when rows came back, EMPTY when none
    ''' did, and FAILED with MessageException set when the query throws. The other read methods
    ''' repeat this pattern.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        ' Mode switch used throughout: either a fresh command on a new connection, or the shared
        ' command of the transaction object.
        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FAdministration_BusSA
            ' Open() and the setup above sit outside the Try. A connection failure therefore
            ' surfaces as an exception to the caller instead of a FAILED result, and
            ' LastExecutionResult keeps its previous value.
            Cmd.Connection.Open()
        Else
            ' The shared command already carries its connection and transaction, so only its type,
            ' timeout and text change here.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_BusSA
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' CommandBehaviour goes to ExecuteReader here, so with the default
                ' CloseConnection, closing Dr also closes this connection.
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command still carries parameters from the previous call on the same
                ' transaction. Clearing them keeps stale or duplicate names from being sent with
                ' this query.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' AssignResult replaces Rows and returns True when at least one row came back.
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' The outcome comes from Rows after the read: zero rows gives EMPTY, and one or more
            ' gives SUCCESS.
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' The reader is closed when the failure came after it opened, for example while
            ' AssignResult converted a row. Dr is still Nothing if ExecuteReader itself threw.
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        ' Only the connection created here is closed and its command disposed; in transaction mode
        ' the shared objects stay open for later calls. Close has no effect when CloseConnection
        ' has already shut the connection.
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        ' Stored before returning, so callers can inspect the outcome later without keeping the
        ' return value.
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Runs caller-written SQL with the parameters queued by AddParam and loads the result through
    ''' AssignResult. AssignResult reads columns 0 to 20 by position, so the query has to return the
    ''' 21 table columns in this class's order. A shorter column list makes AssignResult throw,
    ''' which gives FAILED.
    ''' </summary>
    Public Function GetDataByQuery(ByVal Query As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = Query
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = Query
        End If

        Try
            ' ParamCmd points at whichever command will execute, so the parameter loop below
            ' serves both modes. Cmd is Nothing in transaction mode, hence the reassignment.
            Dim ParamCmd As SqlClient.SqlCommand = Cmd
            If SqlTransObj IsNot Nothing Then
                ParamCmd = SqlTransObj.SqlCmd
                ParamCmd.Parameters.Clear()
            End If
            ' Copies the queued parameters onto the command in the order they were added.
            For Each sqlcmdPar As SqlCmdParam In SqlCmdParamList
                ParamCmd.Parameters.Add(sqlcmdPar.Name, sqlcmdPar.DbType)
                ' The value goes onto the parameter just added, which is the last one in the
                ' collection.
                ParamCmd.Parameters(ParamCmd.Parameters.Count - 1).Value = sqlcmdPar.Value
            Next

            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' The list is replaced only after the reader was read and closed without error, so a
            ' failing query keeps the same parameters queued.
            SqlCmdParamList = New List(Of SqlCmdParam)
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Loads the row whose KodeBus equals pKodeBus into Rows, with an EMPTY result when no such key
    ''' exists. IsKeyAvailable and the non-transactional paths of Update and UpdateNoSelect also
    ''' call it, so it replaces Rows and LastExecutionResult during those calls as well.
    ''' </summary>
    Public Function GetDataByKey(ByVal pKodeBus As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FAdministration_BusSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_BusSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' A fresh command has no parameters, so index 0 is the one just added. The
                ' transactional branch clears the collection first to get the same position.
                Cmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeBus
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeBus
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    Public Function GetDataByParam(ByVal Filter As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = String.Format(FAdministration_BusSAF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_BusSAF, Filter)
        End If

        Try
            Dim ParamCmd As SqlClient.SqlCommand = Cmd
            If SqlTransObj IsNot Nothing Then
                ParamCmd = SqlTransObj.SqlCmd
                ParamCmd.Parameters.Clear()
            End If
            For Each sqlcmdPar As SqlCmdParam In SqlCmdParamList
                ParamCmd.Parameters.Add(sqlcmdPar.Name, sqlcmdPar.DbType)
                ParamCmd.Parameters(ParamCmd.Parameters.Count - 1).Value = sqlcmdPar.Value
            Next

            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            SqlCmdParamList = New List(Of SqlCmdParam)
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Filtered read with the condition as literal SQL text and no parameters, so values inside
    ''' Filter have to be written into the text as SQL literals. This method neither uses nor clears
    ''' the AddParam queue.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = String.Format(FAdministration_BusSAF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_BusSAF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Same as GetDataFilter but capped at NumberOfRows rows through TOP. The count is formatted
    ''' into the text as a number: 0 returns no rows and an EMPTY result, and a negative count is
    ''' rejected by the server, giving FAILED.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            ' Argument order matters here: Filter fills {0} (WHERE) and NumberOfRows fills {1}
            ' (TOP).
            Cmd.CommandText = String.Format(FAdministration_BusSAFTOPN, Filter, NumberOfRows)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_BusSAFTOPN, Filter, NumberOfRows)
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            If Rows.Count = 0 Then
                ExecResult.Result = RESULTTYPE.EMPTY
            Else
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Inserts one row and reads it back into Rows. Each argument is an Object, so callers can pass
    ''' Nothing for a NULL column. The values are bound to typed parameters (VarChar, DateTime or
    ''' Int) and converted by the provider. The result is SUCCESS when the batch runs and FAILED
    ''' with the server's message when it raises an error.
    ''' </summary>
    Public Function Insert(ByVal pKodeBus As Object, ByVal pKodeTipeBus As Object, ByVal pNoPlatKendaraan As Object, ByVal pTanggalBeli As Object, ByVal pKapasitasPenumpang As Object, ByVal pKapasitasBagasi As Object, ByVal pMerk As Object, ByVal pHakKepemilikan As Object, ByVal pTanggalSTNK As Object, ByVal pStatus As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object, ByVal pKilometerAkhir As Object, ByVal pNamaPT As Object, ByVal pBiayaPerjalananTambahan As Object, ByVal pKomisiKenek As Object, ByVal pSkemaBiayaPerjalanan As Object, ByVal pPPDitambah As Object, ByVal pTipeBus As Object) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FAdministration_BusI
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_BusI
        End If

        Try
            ' Each parameter's value is set by index right after its Add, so the index numbers
            ' have to follow the Add order; inserting a parameter in the middle shifts every later
            ' index.
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                ' Nothing becomes DBNull.Value, so the column is stored as NULL. IIf evaluates
                ' both branches, but neither has side effects here.
                Cmd.Parameters(0).Value = IIf(pKodeBus Is Nothing, System.DBNull.Value, pKodeBus)
                Cmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = IIf(pKodeTipeBus Is Nothing, System.DBNull.Value, pKodeTipeBus)
                Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(pNoPlatKendaraan Is Nothing, System.DBNull.Value, pNoPlatKendaraan)
                Cmd.Parameters.Add("@pTanggalBeli", SqlDbType.DateTime)
                Cmd.Parameters(3).Value = IIf(pTanggalBeli Is Nothing, System.DBNull.Value, pTanggalBeli)
                Cmd.Parameters.Add("@pKapasitasPenumpang", SqlDbType.Int)
                Cmd.Parameters(4).Value = IIf(pKapasitasPenumpang Is Nothing, System.DBNull.Value, pKapasitasPenumpang)
                Cmd.Parameters.Add("@pKapasitasBagasi", SqlDbType.Int)
                Cmd.Parameters(5).Value = IIf(pKapasitasBagasi Is Nothing, System.DBNull.Value, pKapasitasBagasi)
                Cmd.Parameters.Add("@pMerk", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(pMerk Is Nothing, System.DBNull.Value, pMerk)
                Cmd.Parameters.Add("@pHakKepemilikan", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(pHakKepemilikan Is Nothing, System.DBNull.Value, pHakKepemilikan)
                Cmd.Parameters.Add("@pTanggalSTNK", SqlDbType.DateTime)
                Cmd.Parameters(8).Value = IIf(pTanggalSTNK Is Nothing, System.DBNull.Value, pTanggalSTNK)
                Cmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(pStatus Is Nothing, System.DBNull.Value, pStatus)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(pCB Is Nothing, System.DBNull.Value, pCB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(11).Value = IIf(pCO Is Nothing, System.DBNull.Value, pCO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(12).Value = IIf(pMB Is Nothing, System.DBNull.Value, pMB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(13).Value = IIf(pMO Is Nothing, System.DBNull.Value, pMO)
                Cmd.Parameters.Add("@pKilometerAkhir", SqlDbType.Int)
                Cmd.Parameters(14).Value = IIf(pKilometerAkhir Is Nothing, System.DBNull.Value, pKilometerAkhir)
                Cmd.Parameters.Add("@pNamaPT", SqlDbType.VarChar)
                Cmd.Parameters(15).Value = IIf(pNamaPT Is Nothing, System.DBNull.Value, pNamaPT)
                Cmd.Parameters.Add("@pBiayaPerjalananTambahan", SqlDbType.Int)
                Cmd.Parameters(16).Value = IIf(pBiayaPerjalananTambahan Is Nothing, System.DBNull.Value, pBiayaPerjalananTambahan)
                Cmd.Parameters.Add("@pKomisiKenek", SqlDbType.Int)
                Cmd.Parameters(17).Value = IIf(pKomisiKenek Is Nothing, System.DBNull.Value, pKomisiKenek)
                Cmd.Parameters.Add("@pSkemaBiayaPerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(18).Value = IIf(pSkemaBiayaPerjalanan Is Nothing, System.DBNull.Value, pSkemaBiayaPerjalanan)
                Cmd.Parameters.Add("@pPPDitambah", SqlDbType.Int)
                Cmd.Parameters(19).Value = IIf(pPPDitambah Is Nothing, System.DBNull.Value, pPPDitambah)
                Cmd.Parameters.Add("@pTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(20).Value = IIf(pTipeBus Is Nothing, System.DBNull.Value, pTipeBus)
                ' The reader returns the row selected back by the batch, not a count of affected
                ' rows.
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The transaction branch repeats the same 21 bindings on the shared command, after
                ' clearing what the previous call left on it.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeBus Is Nothing, System.DBNull.Value, pKodeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeTipeBus Is Nothing, System.DBNull.Value, pKodeTipeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pNoPlatKendaraan Is Nothing, System.DBNull.Value, pNoPlatKendaraan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalBeli", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pTanggalBeli Is Nothing, System.DBNull.Value, pTanggalBeli)
                SqlTransObj.SqlCmd.Parameters.Add("@pKapasitasPenumpang", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pKapasitasPenumpang Is Nothing, System.DBNull.Value, pKapasitasPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pKapasitasBagasi", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pKapasitasBagasi Is Nothing, System.DBNull.Value, pKapasitasBagasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pMerk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pMerk Is Nothing, System.DBNull.Value, pMerk)
                SqlTransObj.SqlCmd.Parameters.Add("@pHakKepemilikan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pHakKepemilikan Is Nothing, System.DBNull.Value, pHakKepemilikan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalSTNK", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pTanggalSTNK Is Nothing, System.DBNull.Value, pTanggalSTNK)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pStatus Is Nothing, System.DBNull.Value, pStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pCB Is Nothing, System.DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pCO Is Nothing, System.DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pMB Is Nothing, System.DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pMO Is Nothing, System.DBNull.Value, pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pKilometerAkhir", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pKilometerAkhir Is Nothing, System.DBNull.Value, pKilometerAkhir)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPT", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pNamaPT Is Nothing, System.DBNull.Value, pNamaPT)
                SqlTransObj.SqlCmd.Parameters.Add("@pBiayaPerjalananTambahan", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pBiayaPerjalananTambahan Is Nothing, System.DBNull.Value, pBiayaPerjalananTambahan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKomisiKenek", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pKomisiKenek Is Nothing, System.DBNull.Value, pKomisiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pSkemaBiayaPerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pSkemaBiayaPerjalanan Is Nothing, System.DBNull.Value, pSkemaBiayaPerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPPDitambah", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(pPPDitambah Is Nothing, System.DBNull.Value, pPPDitambah)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(20).Value = IIf(pTipeBus Is Nothing, System.DBNull.Value, pTipeBus)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' IsHasResult is True when the read-back SELECT found the row.
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' SUCCESS is set without checking Rows; reaching this line means the batch ran without
            ' an exception.
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function


    ''' <summary>
    ''' Same insert without the read-back SELECT, for when the stored row is not needed. It still
    ''' goes through ExecuteReader and AssignResult, so Rows is cleared and IsHasResult comes back
    ''' False even when the insert succeeds.
    ''' </summary>
    Public Function InsertNoSelect(ByVal pKodeBus As Object, ByVal pKodeTipeBus As Object, ByVal pNoPlatKendaraan As Object, ByVal pTanggalBeli As Object, ByVal pKapasitasPenumpang As Object, ByVal pKapasitasBagasi As Object, ByVal pMerk As Object, ByVal pHakKepemilikan As Object, ByVal pTanggalSTNK As Object, ByVal pStatus As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object, ByVal pKilometerAkhir As Object, ByVal pNamaPT As Object, ByVal pBiayaPerjalananTambahan As Object, ByVal pKomisiKenek As Object, ByVal pSkemaBiayaPerjalanan As Object, ByVal pPPDitambah As Object, ByVal pTipeBus As Object) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FAdministration_BusI_NS
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_BusI_NS
        End If

        Try
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = IIf(pKodeBus Is Nothing, System.DBNull.Value, pKodeBus)
                Cmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = IIf(pKodeTipeBus Is Nothing, System.DBNull.Value, pKodeTipeBus)
                Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(pNoPlatKendaraan Is Nothing, System.DBNull.Value, pNoPlatKendaraan)
                Cmd.Parameters.Add("@pTanggalBeli", SqlDbType.DateTime)
                Cmd.Parameters(3).Value = IIf(pTanggalBeli Is Nothing, System.DBNull.Value, pTanggalBeli)
                Cmd.Parameters.Add("@pKapasitasPenumpang", SqlDbType.Int)
                Cmd.Parameters(4).Value = IIf(pKapasitasPenumpang Is Nothing, System.DBNull.Value, pKapasitasPenumpang)
                Cmd.Parameters.Add("@pKapasitasBagasi", SqlDbType.Int)
                Cmd.Parameters(5).Value = IIf(pKapasitasBagasi Is Nothing, System.DBNull.Value, pKapasitasBagasi)
                Cmd.Parameters.Add("@pMerk", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(pMerk Is Nothing, System.DBNull.Value, pMerk)
                Cmd.Parameters.Add("@pHakKepemilikan", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(pHakKepemilikan Is Nothing, System.DBNull.Value, pHakKepemilikan)
                Cmd.Parameters.Add("@pTanggalSTNK", SqlDbType.DateTime)
                Cmd.Parameters(8).Value = IIf(pTanggalSTNK Is Nothing, System.DBNull.Value, pTanggalSTNK)
                Cmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(pStatus Is Nothing, System.DBNull.Value, pStatus)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(pCB Is Nothing, System.DBNull.Value, pCB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(11).Value = IIf(pCO Is Nothing, System.DBNull.Value, pCO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(12).Value = IIf(pMB Is Nothing, System.DBNull.Value, pMB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(13).Value = IIf(pMO Is Nothing, System.DBNull.Value, pMO)
                Cmd.Parameters.Add("@pKilometerAkhir", SqlDbType.Int)
                Cmd.Parameters(14).Value = IIf(pKilometerAkhir Is Nothing, System.DBNull.Value, pKilometerAkhir)
                Cmd.Parameters.Add("@pNamaPT", SqlDbType.VarChar)
                Cmd.Parameters(15).Value = IIf(pNamaPT Is Nothing, System.DBNull.Value, pNamaPT)
                Cmd.Parameters.Add("@pBiayaPerjalananTambahan", SqlDbType.Int)
                Cmd.Parameters(16).Value = IIf(pBiayaPerjalananTambahan Is Nothing, System.DBNull.Value, pBiayaPerjalananTambahan)
                Cmd.Parameters.Add("@pKomisiKenek", SqlDbType.Int)
                Cmd.Parameters(17).Value = IIf(pKomisiKenek Is Nothing, System.DBNull.Value, pKomisiKenek)
                Cmd.Parameters.Add("@pSkemaBiayaPerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(18).Value = IIf(pSkemaBiayaPerjalanan Is Nothing, System.DBNull.Value, pSkemaBiayaPerjalanan)
                Cmd.Parameters.Add("@pPPDitambah", SqlDbType.Int)
                Cmd.Parameters(19).Value = IIf(pPPDitambah Is Nothing, System.DBNull.Value, pPPDitambah)
                Cmd.Parameters.Add("@pTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(20).Value = IIf(pTipeBus Is Nothing, System.DBNull.Value, pTipeBus)
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeBus Is Nothing, System.DBNull.Value, pKodeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pKodeTipeBus Is Nothing, System.DBNull.Value, pKodeTipeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pNoPlatKendaraan Is Nothing, System.DBNull.Value, pNoPlatKendaraan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalBeli", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pTanggalBeli Is Nothing, System.DBNull.Value, pTanggalBeli)
                SqlTransObj.SqlCmd.Parameters.Add("@pKapasitasPenumpang", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pKapasitasPenumpang Is Nothing, System.DBNull.Value, pKapasitasPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pKapasitasBagasi", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pKapasitasBagasi Is Nothing, System.DBNull.Value, pKapasitasBagasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pMerk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pMerk Is Nothing, System.DBNull.Value, pMerk)
                SqlTransObj.SqlCmd.Parameters.Add("@pHakKepemilikan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pHakKepemilikan Is Nothing, System.DBNull.Value, pHakKepemilikan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalSTNK", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pTanggalSTNK Is Nothing, System.DBNull.Value, pTanggalSTNK)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pStatus Is Nothing, System.DBNull.Value, pStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pCB Is Nothing, System.DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pCO Is Nothing, System.DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pMB Is Nothing, System.DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pMO Is Nothing, System.DBNull.Value, pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pKilometerAkhir", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pKilometerAkhir Is Nothing, System.DBNull.Value, pKilometerAkhir)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPT", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pNamaPT Is Nothing, System.DBNull.Value, pNamaPT)
                SqlTransObj.SqlCmd.Parameters.Add("@pBiayaPerjalananTambahan", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pBiayaPerjalananTambahan Is Nothing, System.DBNull.Value, pBiayaPerjalananTambahan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKomisiKenek", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pKomisiKenek Is Nothing, System.DBNull.Value, pKomisiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pSkemaBiayaPerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pSkemaBiayaPerjalanan Is Nothing, System.DBNull.Value, pSkemaBiayaPerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPPDitambah", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(pPPDitambah Is Nothing, System.DBNull.Value, pPPDitambah)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(20).Value = IIf(pTipeBus Is Nothing, System.DBNull.Value, pTipeBus)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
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
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Deletes the row with the given key and returns it in Rows, as read just before the DELETE.
    ''' The result is SUCCESS even when no row matched, so IsHasResult or RowCount tells whether
    ''' anything was actually deleted.
    ''' </summary>
    Public Function DeleteByKey(ByVal pKodeBus As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FAdministration_BusD
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_BusD
        End If

        Try
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeBus
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeBus
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' Rows gets the pre-delete copy from the batch's SELECT. Closing the reader next lets
            ' the rest of the batch, including the DELETE, be processed before success is
            ' reported.
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Deletes the rows matching the condition text and returns their pre-delete values in Rows. An
    ''' empty Filter produces invalid SQL and a FAILED result with nothing deleted; a condition such
    ''' as 1=1 is needed to match the whole table.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = String.Format(FAdministration_BusDF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_BusDF, Filter)
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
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
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Empties the table with TRUNCATE TABLE. The reader yields no rows, so Rows is cleared and
    ''' IsHasResult is False while the result is SUCCESS.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FAdministration_BusT
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_BusT
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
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
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' First step of the update cycle: remembers pKodeBus as the key to update and loads that row
    ''' into UpdateRow for the caller to edit. The result is EMPTY when the key does not exist, and
    ''' UpdateRow then stays a blank new row. Rows is cleared once the query has run and is not
    ''' refilled.
    ''' </summary>
    Public Function BeginUpdate(ByVal pKodeBus As String) As ExecutionResult
        ' Stored before the query, so the key is kept even when the row is missing or the read
        ' fails. A later Update then matches no row and still reports SUCCESS.
        pkKodeBus = pKodeBus
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FAdministration_BusSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_BusSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeBus
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeBus
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' Rows is emptied here and not refilled, because the row goes to UpdateRow instead.
            Rows.Clear()
            ' A new UpdateRow replaces the old one, so fields from an earlier cycle do not carry
            ' over when the key is missing.
            UpdateRow = New Administration_BusRow
            ' EMPTY is the default and switches to SUCCESS once a row has been read.
            ExecResult.Result = RESULTTYPE.EMPTY
            While Dr.Read
                ' Uses the same per-column conversion as AssignResult. If the reader returned
                ' several rows, later ones overwrite the fields set by earlier ones.
                UpdateRow.KodeBus = Dr(0)
                UpdateRow.KodeTipeBus = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
                UpdateRow.NoPlatKendaraan = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
                UpdateRow.TanggalBeli = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
                ' NULL is loaded as 0, and Update later sends that 0 back, so a column that was
                ' NULL holds 0 after a BeginUpdate and Update round trip.
                If Dr.IsDBNull(4) Then UpdateRow.KapasitasPenumpang = 0 Else UpdateRow.KapasitasPenumpang = Dr(4)
                If Dr.IsDBNull(5) Then UpdateRow.KapasitasBagasi = 0 Else UpdateRow.KapasitasBagasi = Dr(5)
                UpdateRow.Merk = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
                UpdateRow.HakKepemilikan = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
                UpdateRow.TanggalSTNK = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
                UpdateRow.Status = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
                ' CB and CO are taken from the reader without a DBNull check, unlike the other
                ' nullable columns.
                UpdateRow.CB = Dr(10)
                UpdateRow.CO = Dr(11)
                UpdateRow.MB = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
                UpdateRow.MO = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
                If Dr.IsDBNull(14) Then UpdateRow.KilometerAkhir = 0 Else UpdateRow.KilometerAkhir = Dr(14)
                UpdateRow.NamaPT = IIf(Dr.IsDBNull(15), Nothing, Dr(15))
                If Dr.IsDBNull(16) Then UpdateRow.BiayaPerjalananTambahan = 0 Else UpdateRow.BiayaPerjalananTambahan = Dr(16)
                If Dr.IsDBNull(17) Then UpdateRow.KomisiKenek = 0 Else UpdateRow.KomisiKenek = Dr(17)
                UpdateRow.SkemaBiayaPerjalanan = IIf(Dr.IsDBNull(18), Nothing, Dr(18))
                If Dr.IsDBNull(19) Then UpdateRow.PPDitambah = 0 Else UpdateRow.PPDitambah = Dr(19)
                UpdateRow.TipeBus = IIf(Dr.IsDBNull(20), Nothing, Dr(20))
                ExecResult.Result = RESULTTYPE.SUCCESS
            End While
            Dr.Close()
            Dr = Nothing
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Second step of the update cycle: writes all UpdateRow fields to the row found by pkKodeBus
    ''' and reads the updated row back into Rows. Without a prior BeginUpdate, pkKodeBus is Nothing
    ''' and the method returns a new ExecutionResult at once, without running SQL or setting
    ''' LastExecutionResult.
    ''' </summary>
    Public Function Update() As ExecutionResult
        ' For a String, comparing with Nothing using = is also True for "", so an empty key
        ' returns early in the same way.
        If pkKodeBus = Nothing Then Return New ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FAdministration_BusU
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_BusU
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' The non-transactional path first calls GetDataByKey, which reloads the current
                ' row into Rows on its own connection and sets LastExecutionResult. This method's
                ' read-back and final result overwrite both further down; if the batch throws
                ' first, Rows keeps the pre-update row. The transactional path skips this call.
                GetDataByKey(pkKodeBus)
                ' Index 0 is the current key for WHERE, and index 1 is the new key from UpdateRow
                ' for SET and the read-back. The remaining parameters follow the column order,
                ' shifted by one.
                Cmd.Parameters.Add("@pkKodeBus", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pkKodeBus
                Cmd.Parameters.Add("@ppkKodeBus", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = UpdateRow.KodeBus
                Cmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(UpdateRow.KodeTipeBus Is Nothing, System.DBNull.Value, UpdateRow.KodeTipeBus)
                Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(UpdateRow.NoPlatKendaraan Is Nothing, System.DBNull.Value, UpdateRow.NoPlatKendaraan)
                Cmd.Parameters.Add("@pTanggalBeli", SqlDbType.DateTime)
                Cmd.Parameters(4).Value = IIf(UpdateRow.TanggalBeli Is Nothing, System.DBNull.Value, UpdateRow.TanggalBeli)
                Cmd.Parameters.Add("@pKapasitasPenumpang", SqlDbType.Int)
                Cmd.Parameters(5).Value = IIf(CObj(UpdateRow.KapasitasPenumpang) Is Nothing, System.DBNull.Value, UpdateRow.KapasitasPenumpang)
                Cmd.Parameters.Add("@pKapasitasBagasi", SqlDbType.Int)
                Cmd.Parameters(6).Value = IIf(CObj(UpdateRow.KapasitasBagasi) Is Nothing, System.DBNull.Value, UpdateRow.KapasitasBagasi)
                Cmd.Parameters.Add("@pMerk", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(UpdateRow.Merk Is Nothing, System.DBNull.Value, UpdateRow.Merk)
                Cmd.Parameters.Add("@pHakKepemilikan", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(UpdateRow.HakKepemilikan Is Nothing, System.DBNull.Value, UpdateRow.HakKepemilikan)
                Cmd.Parameters.Add("@pTanggalSTNK", SqlDbType.DateTime)
                Cmd.Parameters(9).Value = IIf(UpdateRow.TanggalSTNK Is Nothing, System.DBNull.Value, UpdateRow.TanggalSTNK)
                Cmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(UpdateRow.Status Is Nothing, System.DBNull.Value, UpdateRow.Status)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                ' CB and CO are bound without the Nothing-to-DBNull step. A parameter whose Value
                ' is Nothing is not sent, so the server rejects the statement for the missing
                ' parameter and the result is FAILED.
                Cmd.Parameters(11).Value = UpdateRow.CB
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(12).Value = UpdateRow.CO
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = IIf(UpdateRow.MB Is Nothing, System.DBNull.Value, UpdateRow.MB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(14).Value = IIf(UpdateRow.MO Is Nothing, System.DBNull.Value, UpdateRow.MO)
                Cmd.Parameters.Add("@pKilometerAkhir", SqlDbType.Int)
                Cmd.Parameters(15).Value = IIf(CObj(UpdateRow.KilometerAkhir) Is Nothing, System.DBNull.Value, UpdateRow.KilometerAkhir)
                Cmd.Parameters.Add("@pNamaPT", SqlDbType.VarChar)
                Cmd.Parameters(16).Value = IIf(UpdateRow.NamaPT Is Nothing, System.DBNull.Value, UpdateRow.NamaPT)
                Cmd.Parameters.Add("@pBiayaPerjalananTambahan", SqlDbType.Int)
                Cmd.Parameters(17).Value = IIf(CObj(UpdateRow.BiayaPerjalananTambahan) Is Nothing, System.DBNull.Value, UpdateRow.BiayaPerjalananTambahan)
                Cmd.Parameters.Add("@pKomisiKenek", SqlDbType.Int)
                Cmd.Parameters(18).Value = IIf(CObj(UpdateRow.KomisiKenek) Is Nothing, System.DBNull.Value, UpdateRow.KomisiKenek)
                Cmd.Parameters.Add("@pSkemaBiayaPerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(19).Value = IIf(UpdateRow.SkemaBiayaPerjalanan Is Nothing, System.DBNull.Value, UpdateRow.SkemaBiayaPerjalanan)
                Cmd.Parameters.Add("@pPPDitambah", SqlDbType.Int)
                Cmd.Parameters(20).Value = IIf(CObj(UpdateRow.PPDitambah) Is Nothing, System.DBNull.Value, UpdateRow.PPDitambah)
                Cmd.Parameters.Add("@pTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(21).Value = IIf(UpdateRow.TipeBus Is Nothing, System.DBNull.Value, UpdateRow.TipeBus)
                ' The UPDATE yields no result set, so the reader returns the SELECT's row found by
                ' the new key.
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeBus
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeBus
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.KodeTipeBus Is Nothing, System.DBNull.Value, UpdateRow.KodeTipeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.NoPlatKendaraan Is Nothing, System.DBNull.Value, UpdateRow.NoPlatKendaraan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalBeli", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.TanggalBeli Is Nothing, System.DBNull.Value, UpdateRow.TanggalBeli)
                SqlTransObj.SqlCmd.Parameters.Add("@pKapasitasPenumpang", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(CObj(UpdateRow.KapasitasPenumpang) Is Nothing, System.DBNull.Value, UpdateRow.KapasitasPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pKapasitasBagasi", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(CObj(UpdateRow.KapasitasBagasi) Is Nothing, System.DBNull.Value, UpdateRow.KapasitasBagasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pMerk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Merk Is Nothing, System.DBNull.Value, UpdateRow.Merk)
                SqlTransObj.SqlCmd.Parameters.Add("@pHakKepemilikan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.HakKepemilikan Is Nothing, System.DBNull.Value, UpdateRow.HakKepemilikan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalSTNK", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.TanggalSTNK Is Nothing, System.DBNull.Value, UpdateRow.TanggalSTNK)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.Status Is Nothing, System.DBNull.Value, UpdateRow.Status)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(12).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.MB Is Nothing, System.DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.MO Is Nothing, System.DBNull.Value, UpdateRow.MO)
                SqlTransObj.SqlCmd.Parameters.Add("@pKilometerAkhir", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(CObj(UpdateRow.KilometerAkhir) Is Nothing, System.DBNull.Value, UpdateRow.KilometerAkhir)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPT", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.NamaPT Is Nothing, System.DBNull.Value, UpdateRow.NamaPT)
                SqlTransObj.SqlCmd.Parameters.Add("@pBiayaPerjalananTambahan", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(CObj(UpdateRow.BiayaPerjalananTambahan) Is Nothing, System.DBNull.Value, UpdateRow.BiayaPerjalananTambahan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKomisiKenek", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(CObj(UpdateRow.KomisiKenek) Is Nothing, System.DBNull.Value, UpdateRow.KomisiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pSkemaBiayaPerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(UpdateRow.SkemaBiayaPerjalanan Is Nothing, System.DBNull.Value, UpdateRow.SkemaBiayaPerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPPDitambah", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(20).Value = IIf(CObj(UpdateRow.PPDitambah) Is Nothing, System.DBNull.Value, UpdateRow.PPDitambah)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(21).Value = IIf(UpdateRow.TipeBus Is Nothing, System.DBNull.Value, UpdateRow.TipeBus)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' Rows now holds the row under its new key. IsHasResult is False if the WHERE matched
            ' nothing.
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            ' pkKodeBus follows the new key, so a second Update after more edits to UpdateRow
            ' still finds the row.
            pkKodeBus = UpdateRow.KodeBus
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Same as Update without the read-back SELECT. AssignResult clears Rows and IsHasResult comes
    ''' back False, so success has to be judged from Result alone.
    ''' </summary>
    Public Function UpdateNoSelect() As ExecutionResult
        If pkKodeBus = Nothing Then Return New ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            Cmd.CommandText = FAdministration_BusU_NS
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FAdministration_BusU_NS
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' As in Update, this extra read on its own connection refills Rows and
                ' LastExecutionResult before the update statement runs.
                GetDataByKey(pkKodeBus)
                Cmd.Parameters.Add("@pkKodeBus", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pkKodeBus
                Cmd.Parameters.Add("@ppkKodeBus", SqlDbType.VarChar)
                Cmd.Parameters(1).Value = UpdateRow.KodeBus
                Cmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(UpdateRow.KodeTipeBus Is Nothing, System.DBNull.Value, UpdateRow.KodeTipeBus)
                Cmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(UpdateRow.NoPlatKendaraan Is Nothing, System.DBNull.Value, UpdateRow.NoPlatKendaraan)
                Cmd.Parameters.Add("@pTanggalBeli", SqlDbType.DateTime)
                Cmd.Parameters(4).Value = IIf(UpdateRow.TanggalBeli Is Nothing, System.DBNull.Value, UpdateRow.TanggalBeli)
                Cmd.Parameters.Add("@pKapasitasPenumpang", SqlDbType.Int)
                Cmd.Parameters(5).Value = IIf(CObj(UpdateRow.KapasitasPenumpang) Is Nothing, System.DBNull.Value, UpdateRow.KapasitasPenumpang)
                Cmd.Parameters.Add("@pKapasitasBagasi", SqlDbType.Int)
                Cmd.Parameters(6).Value = IIf(CObj(UpdateRow.KapasitasBagasi) Is Nothing, System.DBNull.Value, UpdateRow.KapasitasBagasi)
                Cmd.Parameters.Add("@pMerk", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(UpdateRow.Merk Is Nothing, System.DBNull.Value, UpdateRow.Merk)
                Cmd.Parameters.Add("@pHakKepemilikan", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(UpdateRow.HakKepemilikan Is Nothing, System.DBNull.Value, UpdateRow.HakKepemilikan)
                Cmd.Parameters.Add("@pTanggalSTNK", SqlDbType.DateTime)
                Cmd.Parameters(9).Value = IIf(UpdateRow.TanggalSTNK Is Nothing, System.DBNull.Value, UpdateRow.TanggalSTNK)
                Cmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(UpdateRow.Status Is Nothing, System.DBNull.Value, UpdateRow.Status)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = UpdateRow.CB
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(12).Value = UpdateRow.CO
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = IIf(UpdateRow.MB Is Nothing, System.DBNull.Value, UpdateRow.MB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(14).Value = IIf(UpdateRow.MO Is Nothing, System.DBNull.Value, UpdateRow.MO)
                Cmd.Parameters.Add("@pKilometerAkhir", SqlDbType.Int)
                Cmd.Parameters(15).Value = IIf(CObj(UpdateRow.KilometerAkhir) Is Nothing, System.DBNull.Value, UpdateRow.KilometerAkhir)
                Cmd.Parameters.Add("@pNamaPT", SqlDbType.VarChar)
                Cmd.Parameters(16).Value = IIf(UpdateRow.NamaPT Is Nothing, System.DBNull.Value, UpdateRow.NamaPT)
                Cmd.Parameters.Add("@pBiayaPerjalananTambahan", SqlDbType.Int)
                Cmd.Parameters(17).Value = IIf(CObj(UpdateRow.BiayaPerjalananTambahan) Is Nothing, System.DBNull.Value, UpdateRow.BiayaPerjalananTambahan)
                Cmd.Parameters.Add("@pKomisiKenek", SqlDbType.Int)
                Cmd.Parameters(18).Value = IIf(CObj(UpdateRow.KomisiKenek) Is Nothing, System.DBNull.Value, UpdateRow.KomisiKenek)
                Cmd.Parameters.Add("@pSkemaBiayaPerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(19).Value = IIf(UpdateRow.SkemaBiayaPerjalanan Is Nothing, System.DBNull.Value, UpdateRow.SkemaBiayaPerjalanan)
                Cmd.Parameters.Add("@pPPDitambah", SqlDbType.Int)
                Cmd.Parameters(20).Value = IIf(CObj(UpdateRow.PPDitambah) Is Nothing, System.DBNull.Value, UpdateRow.PPDitambah)
                Cmd.Parameters.Add("@pTipeBus", SqlDbType.VarChar)
                Cmd.Parameters(21).Value = IIf(UpdateRow.TipeBus Is Nothing, System.DBNull.Value, UpdateRow.TipeBus)
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeBus
                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeBus
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.KodeTipeBus Is Nothing, System.DBNull.Value, UpdateRow.KodeTipeBus)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPlatKendaraan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.NoPlatKendaraan Is Nothing, System.DBNull.Value, UpdateRow.NoPlatKendaraan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalBeli", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.TanggalBeli Is Nothing, System.DBNull.Value, UpdateRow.TanggalBeli)
                SqlTransObj.SqlCmd.Parameters.Add("@pKapasitasPenumpang", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(CObj(UpdateRow.KapasitasPenumpang) Is Nothing, System.DBNull.Value, UpdateRow.KapasitasPenumpang)
                SqlTransObj.SqlCmd.Parameters.Add("@pKapasitasBagasi", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(CObj(UpdateRow.KapasitasBagasi) Is Nothing, System.DBNull.Value, UpdateRow.KapasitasBagasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pMerk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Merk Is Nothing, System.DBNull.Value, UpdateRow.Merk)
                SqlTransObj.SqlCmd.Parameters.Add("@pHakKepemilikan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.HakKepemilikan Is Nothing, System.DBNull.Value, UpdateRow.HakKepemilikan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalSTNK", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.TanggalSTNK Is Nothing, System.DBNull.Value, UpdateRow.TanggalSTNK)
                SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.Status Is Nothing, System.DBNull.Value, UpdateRow.Status)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = UpdateRow.CB
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(12).Value = UpdateRow.CO
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.MB Is Nothing, System.DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.MO Is Nothing, System.DBNull.Value, UpdateRow.MO)
                SqlTransObj.SqlCmd.Parameters.Add("@pKilometerAkhir", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(CObj(UpdateRow.KilometerAkhir) Is Nothing, System.DBNull.Value, UpdateRow.KilometerAkhir)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPT", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.NamaPT Is Nothing, System.DBNull.Value, UpdateRow.NamaPT)
                SqlTransObj.SqlCmd.Parameters.Add("@pBiayaPerjalananTambahan", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(CObj(UpdateRow.BiayaPerjalananTambahan) Is Nothing, System.DBNull.Value, UpdateRow.BiayaPerjalananTambahan)
                SqlTransObj.SqlCmd.Parameters.Add("@pKomisiKenek", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(CObj(UpdateRow.KomisiKenek) Is Nothing, System.DBNull.Value, UpdateRow.KomisiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pSkemaBiayaPerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(UpdateRow.SkemaBiayaPerjalanan Is Nothing, System.DBNull.Value, UpdateRow.SkemaBiayaPerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPPDitambah", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(20).Value = IIf(CObj(UpdateRow.PPDitambah) Is Nothing, System.DBNull.Value, UpdateRow.PPDitambah)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeBus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(21).Value = IIf(UpdateRow.TipeBus Is Nothing, System.DBNull.Value, UpdateRow.TipeBus)
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ExecResult.IsHasResult = AssignResult(Dr)
            Dr.Close()
            Dr = Nothing
            pkKodeBus = UpdateRow.KodeBus
            ExecResult.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

    ''' <summary>
    ''' Applies a caller-written SET list to the rows matching Filter, with both pieces inserted as
    ''' raw SQL text. Rows receives the matching rows as they were before the change, and the result
    ''' is SUCCESS even when nothing matched.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Dim Cmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlClient.SqlCommand
            Cmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = CommandTimeout
            ' Filter lands in both the SELECT and the UPDATE through the repeated {0}; SetValues
            ' appears once.
            Cmd.CommandText = String.Format(FAdministration_BusUF, Filter, SetValues)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_BusUF, Filter, SetValues)
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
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
        If SqlTransObj Is Nothing Then Cmd.Connection.Close() : Cmd.Dispose()
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

#End Region

#Region "DALInsertOperations"

    ''' <summary>
    ''' Turns an array of 21 values, in table column order, into a row and appends it to InsertRow.
    ''' A vbNullChar in a slot marks a NULL column. Returns the new row, or Nothing when the array
    ''' has the wrong length or a value cannot be converted, in which case nothing is queued.
    ''' </summary>
    Public Function AddToInsertRow(ByVal Items() As Object) As Administration_BusRow
        Try
            ' The length check throws into the local Catch, which turns it into a Nothing return;
            ' a 20-item array, for example, returns Nothing and leaves InsertRow unchanged.
            If Items.Length <> 21 Then Throw New Exception("Length not matched")
            Dim r As New Administration_BusRow()
            r.KodeBus = Items(0)
            ' Text slots are compared against vbNullChar with =: a slot holding vbNullChar becomes
            ' Nothing, and any other value is stored as given.
            r.KodeTipeBus = IIf(Items(1) = vbNullChar, Nothing, Items(1))
            r.NoPlatKendaraan = IIf(Items(2) = vbNullChar, Nothing, Items(2))
            ' Date and number slots use vbNullChar.Equals, which is True only for a String equal
            ' to vbNullChar and does not convert the slot. A date slot otherwise goes through
            ' CDate, so a string such as "bad" there ends in the Catch.
            If vbNullChar.Equals(Items(3)) Then r.TanggalBeli = Nothing Else r.TanggalBeli = CDate(Items(3))
            r.KapasitasPenumpang = IIf(vbNullChar.Equals(Items(4)), Nothing, Items(4))
            r.KapasitasBagasi = IIf(vbNullChar.Equals(Items(5)), Nothing, Items(5))
            r.Merk = IIf(Items(6) = vbNullChar, Nothing, Items(6))
            r.HakKepemilikan = IIf(Items(7) = vbNullChar, Nothing, Items(7))
            If vbNullChar.Equals(Items(8)) Then r.TanggalSTNK = Nothing Else r.TanggalSTNK = CDate(Items(8))
            r.Status = IIf(Items(9) = vbNullChar, Nothing, Items(9))
            ' KodeBus (slot 0), CB (slot 10) and CO (slot 11) have no NULL marker and are taken as
            ' given, CO through CDate. A vbNullChar in slot 11 therefore fails conversion and
            ' returns Nothing.
            r.CB = Items(10)
            r.CO = CDate(Items(11))
            r.MB = IIf(Items(12) = vbNullChar, Nothing, Items(12))
            If vbNullChar.Equals(Items(13)) Then r.MO = Nothing Else r.MO = CDate(Items(13))
            r.KilometerAkhir = IIf(vbNullChar.Equals(Items(14)), Nothing, Items(14))
            r.NamaPT = IIf(Items(15) = vbNullChar, Nothing, Items(15))
            r.BiayaPerjalananTambahan = IIf(vbNullChar.Equals(Items(16)), Nothing, Items(16))
            r.KomisiKenek = IIf(vbNullChar.Equals(Items(17)), Nothing, Items(17))
            r.SkemaBiayaPerjalanan = IIf(Items(18) = vbNullChar, Nothing, Items(18))
            r.PPDitambah = IIf(vbNullChar.Equals(Items(19)), Nothing, Items(19))
            r.TipeBus = IIf(Items(20) = vbNullChar, Nothing, Items(20))
            ' The row is queued only after all slots converted, so a failed array leaves no
            ' partial row behind.
            InsertRow.Add(r)
            Return r
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sends the queued InsertRow rows to the table in one SqlBulkCopy operation, inside the
    ''' caller's transaction in transaction mode. On success the queue is emptied; on failure it is
    ''' kept, so the same rows go with the next attempt. Sets Result and LastExecutionResult but not
    ''' IsHasResult, and leaves Rows untouched.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim ExecResult As New ExecutionResult
        Try
            ' Columns are declared without a type, so they are String columns, and SqlBulkCopy
            ' converts their text to the destination column types. With no ColumnMappings set,
            ' SqlBulkCopy matches columns by position, so this order has to equal the table's
            ' column order.
            Dim dt As New DataTable("Administration_Bus")
            dt.Columns.Add("KodeBus")
            dt.Columns.Add("KodeTipeBus")
            dt.Columns.Add("NoPlatKendaraan")
            dt.Columns.Add("TanggalBeli")
            dt.Columns.Add("KapasitasPenumpang")
            dt.Columns.Add("KapasitasBagasi")
            dt.Columns.Add("Merk")
            dt.Columns.Add("HakKepemilikan")
            dt.Columns.Add("TanggalSTNK")
            dt.Columns.Add("Status")
            dt.Columns.Add("CB")
            dt.Columns.Add("CO")
            dt.Columns.Add("MB")
            dt.Columns.Add("MO")
            dt.Columns.Add("KilometerAkhir")
            dt.Columns.Add("NamaPT")
            dt.Columns.Add("BiayaPerjalananTambahan")
            dt.Columns.Add("KomisiKenek")
            dt.Columns.Add("SkemaBiayaPerjalanan")
            dt.Columns.Add("PPDitambah")
            dt.Columns.Add("TipeBus")
            For Each r As Administration_BusRow In InsertRow
                ' RowArray supplies the values for one row, matched to the columns above by
                ' position.
                dt.Rows.Add(r.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                ' Using closes the connection opened here even when WriteToServer throws.
                Using SqlCon As New SqlClient.SqlConnection(ConnectionString)
                    SqlCon.Open()
                    Using SqlBulk As New SqlClient.SqlBulkCopy(SqlCon)
                        SqlBulk.DestinationTableName = "Administration_Bus"
                        SqlBulk.WriteToServer(dt)
                    End Using
                    dt.Dispose()
                    ExecResult.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' The shared connection and transaction are passed in, so the copied rows commit
                ' or roll back together with the caller's other statements.
                Using SqlBulk As New SqlClient.SqlBulkCopy( _
                    SqlTransObj.SqlCon, _
                    SqlClient.SqlBulkCopyOptions.Default, _
                    SqlTransObj.SqlTrn)
                    SqlBulk.DestinationTableName = "Administration_Bus"
                    SqlBulk.WriteToServer(dt)
                End Using
                dt.Dispose()
                ExecResult.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only when the copy succeeded.
            InsertRow.Clear()

        Catch ex As Exception
            ExecResult.MessageException = ex.Message
            ExecResult.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = ExecResult
        Return ExecResult
    End Function

#End Region

#Region "KeyAvailability"

    ''' <summary>
    ''' Returns True when a row with this KodeBus already exists, that is, when the lookup found
    ''' something, and False when it did not. As a side effect the lookup replaces Rows and
    ''' LastExecutionResult.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pKodeBus As String) As Boolean
        Try
            ' GetDataByKey catches query errors itself and returns them as a FAILED result without
            ' assigning IsHasResult. Only errors raised before its Try, such as a failed
            ' Connection.Open, reach the Catch below.
            If Me.GetDataByKey(pKodeBus).IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Rethrown unchanged, keeping the original stack trace.
            Throw
        End Try
    End Function

#End Region

#Region "private"

    ''' <summary>
    ''' Shared reader-to-Rows step for the query methods: it clears Rows, converts each record by
    ''' column index into a new Administration_BusRow, and returns whether any row came back. It
    ''' reads only the current result set, which in the batches above is the first one that produces
    ''' rows.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlClient.SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read
            Dim r As New Administration_BusRow()
            ' Indexes 0 to 20 follow the SELECT column order. KodeBus, CB and CO are read without
            ' a DBNull check.
            r.KodeBus = Dr(0)
            ' Text and date columns map NULL to Nothing through IIf, which evaluates Dr(1) in both
            ' cases; the DBNull it returns for a NULL is discarded.
            r.KodeTipeBus = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
            r.NoPlatKendaraan = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
            r.TanggalBeli = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
            ' Integer columns map NULL to 0, so a stored 0 and a NULL look the same in Rows.
            If Dr.IsDBNull(4) Then r.KapasitasPenumpang = 0 Else r.KapasitasPenumpang = Dr(4)
            If Dr.IsDBNull(5) Then r.KapasitasBagasi = 0 Else r.KapasitasBagasi = Dr(5)
            r.Merk = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            r.HakKepemilikan = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            r.TanggalSTNK = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            r.Status = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            r.CB = Dr(10)
            r.CO = Dr(11)
            r.MB = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
            r.MO = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
            If Dr.IsDBNull(14) Then r.KilometerAkhir = 0 Else r.KilometerAkhir = Dr(14)
            r.NamaPT = IIf(Dr.IsDBNull(15), Nothing, Dr(15))
            If Dr.IsDBNull(16) Then r.BiayaPerjalananTambahan = 0 Else r.BiayaPerjalananTambahan = Dr(16)
            If Dr.IsDBNull(17) Then r.KomisiKenek = 0 Else r.KomisiKenek = Dr(17)
            r.SkemaBiayaPerjalanan = IIf(Dr.IsDBNull(18), Nothing, Dr(18))
            If Dr.IsDBNull(19) Then r.PPDitambah = 0 Else r.PPDitambah = Dr(19)
            r.TipeBus = IIf(Dr.IsDBNull(20), Nothing, Dr(20))
            Rows.Add(r)
        End While
        ' True exactly when at least one record was read; the callers copy this into IsHasResult.
        If Rows.Count > 0 Then Return True Else Return False
    End Function

#End Region

    ''' <summary>
    ''' Holds one queued parameter (name, SQL type and value) until GetDataByQuery or GetDataByParam
    ''' copies it onto a command.
    ''' </summary>
    Public Class SqlCmdParam
        Public Name As String = ""
        Public DbType As System.Data.SqlDbType
        Public Value As Object

        Sub New(ByVal Name As String, ByVal DbType As System.Data.SqlDbType, ByVal Value As Object)
            Me.Name = Name
            Me.DbType = DbType
            Me.Value = Value
        End Sub
    End Class

End Class
