' Holds the data-access state for the Process_Tiket table: a connection string, the command
' behaviour, the last result, the loaded rows, and SQL text templates for selecting, inserting,
' deleting, truncating and updating. The loaded Rows feed Row, RowCount and a DataTable export
' that fills 30 typed columns and then renames them using the pairs built by PrepareNewColName.
' AddParam gathers command parameters into SqlCmdParamList. The keyed templates find a row by
' KodePerjalanan together with NomorBangku. The update templates take the new key values as
' @ppk... parameters and the current key as @pk... parameters, so both must be supplied.
Imports System.Data.SqlClient


Partial Public Class Process_Tiket
  ''' <summary>
  ''' Empty until the constructor assigns the caller's value.
  ''' </summary>
  Public ConnectionString As String = ""
  ''' <summary>
  ''' With CloseConnection, closing a data reader opened under this behaviour also closes its
  ''' connection, so the caller never closes the connection separately.
  ''' </summary>
  Public CommandBehaviour As System.Data.CommandBehavior = Data.CommandBehavior.CloseConnection
  ''' <summary>
  ''' Created up front so it can be read before any operation without being Nothing.
  ''' </summary>
  Public LastExecutionResult As New ExecutionResult
  ''' <summary>
  ''' Starts empty. Row, RowCount and the DataTable export all read from this list.
  ''' </summary>
  Public Rows As New List(Of Process_TiketRow)
  ''' <summary>
  ''' A single row object, created up front so it is never Nothing.
  ''' </summary>
  Public UpdateRow As New Process_TiketRow
  ''' <summary>
  ''' Despite the singular name, this is a list and can hold any number of rows.
  ''' </summary>
  Public InsertRow As New List(Of Process_TiketRow)
  ''' <summary>
  ''' Returns the first loaded row. An empty Rows list makes this throw ArgumentOutOfRangeException,
  ''' so check RowCount first.
  ''' </summary>
  Public ReadOnly Property Row As Process_TiketRow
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
  ''' Builds a new DataTable on every read. Editing the returned table does not change Rows, and
  ''' changing Rows does not change a table that was already returned.
  ''' </summary>
  Public ReadOnly Property Process_TiketDataTable As DataTable
    Get
      Dim table As New DataTable("Process_Tiket")
        ' Column order here must match the argument order in the Rows.Add call below, because
        ' DataTable.Rows.Add assigns values by position.
        table.Columns.Add("KodeTiket", GetType(String))
        table.Columns.Add("KodePerjalanan", GetType(String))
        table.Columns.Add("NomorBangku", GetType(String))
        table.Columns.Add("NamaPenumpang", GetType(String))
        table.Columns.Add("NoHP", GetType(String))
        ' Harga is typed Decimal, IdMenuMakanan Integer, and the Tanggal, CO, MO and PaymentDate
        ' columns DateTime. The row values must convert to these types or Rows.Add throws.
        table.Columns.Add("Harga", GetType(Decimal))
        table.Columns.Add("ScanTiket", GetType(String))
        table.Columns.Add("TanggalScan", GetType(DateTime))
        table.Columns.Add("ScanTiketBy", GetType(String))
        table.Columns.Add("KodePickup", GetType(String))
        table.Columns.Add("KodeDestinasi", GetType(String))
        table.Columns.Add("KodeAgen", GetType(String))
        table.Columns.Add("ScanCheckPoint", GetType(String))
        table.Columns.Add("TanggalScanCP", GetType(DateTime))
        table.Columns.Add("ScanCheckPointBy", GetType(String))
        table.Columns.Add("ScanKuponMakan", GetType(String))
        table.Columns.Add("TanggalScanKM", GetType(DateTime))
        table.Columns.Add("ScanKuponMakanBy", GetType(String))
        table.Columns.Add("Refund", GetType(String))
        table.Columns.Add("CB", GetType(String))
        table.Columns.Add("CO", GetType(DateTime))
        table.Columns.Add("MB", GetType(String))
        table.Columns.Add("MO", GetType(DateTime))
        table.Columns.Add("BookingId", GetType(String))
        table.Columns.Add("BookingStatus", GetType(String))
        table.Columns.Add("IdentityNo", GetType(String))
        table.Columns.Add("IdentityType", GetType(String))
        table.Columns.Add("IdMenuMakanan", GetType(Integer))
        table.Columns.Add("PaymentNo", GetType(String))
        table.Columns.Add("PaymentDate", GetType(DateTime))
      ' Adds one DataRow for each loaded row. With no loaded rows, the table still has all 30
      ' columns but no rows.
      For Each i As Process_TiketRow In Rows
        table.Rows.Add(i.KodeTiket, i.KodePerjalanan, i.NomorBangku, i.NamaPenumpang, i.NoHP, i.Harga, i.ScanTiket, i.TanggalScan, i.ScanTiketBy, i.KodePickup, i.KodeDestinasi, i.KodeAgen, i.ScanCheckPoint, i.TanggalScanCP, i.ScanCheckPointBy, i.ScanKuponMakan, i.TanggalScanKM, i.ScanKuponMakanBy, i.Refund, i.CB, i.CO, i.MB, i.MO, i.BookingId, i.BookingStatus, i.IdentityNo, i.IdentityType, i.IdMenuMakanan, i.PaymentNo, i.PaymentDate)
      Next

      ' Must run before the rename, because SubColNameList is filled only by PrepareNewColName.
      PrepareNewColName()
      ' Hands the table and the name pairs to Common.ReplaceColumnName, and callers get its result
      ' rather than the table built above.
      Return Common.ReplaceColumnName(table, SubColNameList)
    End Get
  End Property
  ''' <summary>
  ''' One command parameter as a name, a SqlDbType and a value, kept until a command is built.
  ''' </summary>
  Public Class SqlCmdParam
    Public Name As String
    Public DbType As SqlDbType
    Public Value As Object
    Public Sub New(pName As String, pDbType As SqlDbType, pValue As Object)
      Name = pName
      DbType = pDbType
      Value = pValue
    End Sub
  End Class
  ''' <summary>
  ''' AddParam appends to this list. A duplicate name becomes a separate entry; it does not replace
  ''' the earlier one.
  ''' </summary>
  Public SqlCmdParamList As New List(Of SqlCmdParam)
  ''' <summary>
  ''' Wraps the three arguments in a SqlCmdParam and appends it, keeping calls in order.
  ''' </summary>
  Public Sub AddParam(Name As String, DbType As SqlDbType, Value As Object)
    SqlCmdParamList.Add(New SqlCmdParam(Name, DbType, Value))
  End Sub
  'Col Name Subs
  Private SubColNameList As New List(Of SubsColName)
  ''' <summary>
  ''' Clears the list first, so repeated calls leave exactly one set of pairs instead of piling up
  ''' duplicates. Each pair maps a field name to a spaced display name.
  ''' </summary>
  Public Sub PrepareNewColName()
    SubColNameList.Clear()
    SubColNameList.Add(New SubsColName("KodeTiket", "Kode Tiket"))
    SubColNameList.Add(New SubsColName("KodePerjalanan", "Kode Perjalanan"))
    SubColNameList.Add(New SubsColName("NomorBangku", "Nomor Bangku"))
    SubColNameList.Add(New SubsColName("NamaPenumpang", "Nama Penumpang"))
    ' Each capital letter starts a new word in the display name, so NoHP becomes "No H P";
    ' TanggalScanCP and the two-letter fields follow the same rule.
    SubColNameList.Add(New SubsColName("NoHP", "No H P"))
    SubColNameList.Add(New SubsColName("Harga", "Harga"))
    SubColNameList.Add(New SubsColName("ScanTiket", "Scan Tiket"))
    SubColNameList.Add(New SubsColName("TanggalScan", "Tanggal Scan"))
    SubColNameList.Add(New SubsColName("ScanTiketBy", "Scan Tiket By"))
    SubColNameList.Add(New SubsColName("KodePickup", "Kode Pickup"))
    SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
    SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
    SubColNameList.Add(New SubsColName("ScanCheckPoint", "Scan Check Point"))
    SubColNameList.Add(New SubsColName("TanggalScanCP", "Tanggal Scan C P"))
    SubColNameList.Add(New SubsColName("ScanCheckPointBy", "Scan Check Point By"))
    SubColNameList.Add(New SubsColName("ScanKuponMakan", "Scan Kupon Makan"))
    SubColNameList.Add(New SubsColName("TanggalScanKM", "Tanggal Scan K M"))
    SubColNameList.Add(New SubsColName("ScanKuponMakanBy", "Scan Kupon Makan By"))
    SubColNameList.Add(New SubsColName("Refund", "Refund"))
    SubColNameList.Add(New SubsColName("CB", "C B"))
    SubColNameList.Add(New SubsColName("CO", "C O"))
    SubColNameList.Add(New SubsColName("MB", "M B"))
    SubColNameList.Add(New SubsColName("MO", "M O"))
    SubColNameList.Add(New SubsColName("BookingId", "Booking Id"))
    SubColNameList.Add(New SubsColName("BookingStatus", "Booking Status"))
    SubColNameList.Add(New SubsColName("IdentityNo", "Identity No"))
    SubColNameList.Add(New SubsColName("IdentityType", "Identity Type"))
    SubColNameList.Add(New SubsColName("IdMenuMakanan", "Id Menu Makanan"))
    SubColNameList.Add(New SubsColName("PaymentNo", "Payment No"))
    SubColNameList.Add(New SubsColName("PaymentDate", "Payment Date"))

  End Sub
  'Sql Transaction
  Private SqlTransObj As SqlTrans
  Private pkKodePerjalanan As String = Nothing
  Private pkNomorBangku As String = Nothing

  ''' <summary>
  ''' Reads every row with no filter.
  ''' </summary>
  Private FProcess_TiketSA As String = "SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [ScanTiketBy], [KodePickup], [KodeDestinasi], [KodeAgen], [ScanCheckPoint], [TanggalScanCP], [ScanCheckPointBy], [ScanKuponMakan], [TanggalScanKM], [ScanKuponMakanBy], [Refund], [CB], [CO], [MB], [MO], [BookingId], [BookingStatus], [IdentityNo], [IdentityType], [IdMenuMakanan], [PaymentNo], [PaymentDate] FROM [Process_Tiket];"
  ''' <summary>
  ''' Identical text to FProcess_TiketSAF. {0} is a WHERE condition that must be substituted before
  ''' the text is run.
  ''' </summary>
  Private FProcess_TiketSAP As String = "SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [ScanTiketBy], [KodePickup], [KodeDestinasi], [KodeAgen], [ScanCheckPoint], [TanggalScanCP], [ScanCheckPointBy], [ScanKuponMakan], [TanggalScanKM], [ScanKuponMakanBy], [Refund], [CB], [CO], [MB], [MO], [BookingId], [BookingStatus], [IdentityNo], [IdentityType], [IdMenuMakanan], [PaymentNo], [PaymentDate] FROM [Process_Tiket] WHERE {0};"
  Private FProcess_TiketSAF As String = "SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [ScanTiketBy], [KodePickup], [KodeDestinasi], [KodeAgen], [ScanCheckPoint], [TanggalScanCP], [ScanCheckPointBy], [ScanKuponMakan], [TanggalScanKM], [ScanKuponMakanBy], [Refund], [CB], [CO], [MB], [MO], [BookingId], [BookingStatus], [IdentityNo], [IdentityType], [IdMenuMakanan], [PaymentNo], [PaymentDate] FROM [Process_Tiket] WHERE {0};"
  ''' <summary>
  ''' {0} is the condition and {1} the row limit; for example, {1} = 10 returns at most 10 rows.
  ''' With no ORDER BY, the text does not fix which rows come back.
  ''' </summary>
  Private FProcess_TiketSAFTOPN As String = "SELECT TOP {1} [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [ScanTiketBy], [KodePickup], [KodeDestinasi], [KodeAgen], [ScanCheckPoint], [TanggalScanCP], [ScanCheckPointBy], [ScanKuponMakan], [TanggalScanKM], [ScanKuponMakanBy], [Refund], [CB], [CO], [MB], [MO], [BookingId], [BookingStatus], [IdentityNo], [IdentityType], [IdMenuMakanan], [PaymentNo], [PaymentDate] FROM [Process_Tiket] WHERE {0};"

  ''' <summary>
  ''' Selects the single row whose KodePerjalanan and NomorBangku both match, because these two
  ''' columns are the key used throughout the file.
  ''' </summary>
  Private FProcess_TiketSK As String = "SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [ScanTiketBy], [KodePickup], [KodeDestinasi], [KodeAgen], [ScanCheckPoint], [TanggalScanCP], [ScanCheckPointBy], [ScanKuponMakan], [TanggalScanKM], [ScanKuponMakanBy], [Refund], [CB], [CO], [MB], [MO], [BookingId], [BookingStatus], [IdentityNo], [IdentityType], [IdMenuMakanan], [PaymentNo], [PaymentDate] FROM [Process_Tiket] WHERE [KodePerjalanan] = @pKodePerjalanan AND [NomorBangku] = @pNomorBangku;"

  ''' <summary>
  ''' The trailing SELECT runs in the same batch after the INSERT, so the new row comes back as a
  ''' result set, found by the same two key parameters.
  ''' </summary>
  Private FProcess_TiketI As String = "INSERT INTO [Process_Tiket] ([KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [ScanTiketBy], [KodePickup], [KodeDestinasi], [KodeAgen], [ScanCheckPoint], [TanggalScanCP], [ScanCheckPointBy], [ScanKuponMakan], [TanggalScanKM], [ScanKuponMakanBy], [Refund], [CB], [CO], [MB], [MO], [BookingId], [BookingStatus], [IdentityNo], [IdentityType], [IdMenuMakanan], [PaymentNo], [PaymentDate]) VALUES (@pKodeTiket, @pKodePerjalanan, @pNomorBangku, @pNamaPenumpang, @pNoHP, @pHarga, @pScanTiket, @pTanggalScan, @pScanTiketBy, @pKodePickup, @pKodeDestinasi, @pKodeAgen, @pScanCheckPoint, @pTanggalScanCP, @pScanCheckPointBy, @pScanKuponMakan, @pTanggalScanKM, @pScanKuponMakanBy, @pRefund, @pCB, @pCO, @pMB, @pMO, @pBookingId, @pBookingStatus, @pIdentityNo, @pIdentityType, @pIdMenuMakanan, @pPaymentNo, @pPaymentDate); SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [ScanTiketBy], [KodePickup], [KodeDestinasi], [KodeAgen], [ScanCheckPoint], [TanggalScanCP], [ScanCheckPointBy], [ScanKuponMakan], [TanggalScanKM], [ScanKuponMakanBy], [Refund], [CB], [CO], [MB], [MO], [BookingId], [BookingStatus], [IdentityNo], [IdentityType], [IdMenuMakanan], [PaymentNo], [PaymentDate] FROM [Process_Tiket] WHERE [KodePerjalanan] = @pKodePerjalanan AND [NomorBangku] = @pNomorBangku;"
  ''' <summary>
  ''' The same insert without the trailing SELECT, so no result set comes back.
  ''' </summary>
  Private FProcess_TiketI_NS As String = "INSERT INTO [Process_Tiket] ([KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [ScanTiketBy], [KodePickup], [KodeDestinasi], [KodeAgen], [ScanCheckPoint], [TanggalScanCP], [ScanCheckPointBy], [ScanKuponMakan], [TanggalScanKM], [ScanKuponMakanBy], [Refund], [CB], [CO], [MB], [MO], [BookingId], [BookingStatus], [IdentityNo], [IdentityType], [IdMenuMakanan], [PaymentNo], [PaymentDate]) VALUES (@pKodeTiket, @pKodePerjalanan, @pNomorBangku, @pNamaPenumpang, @pNoHP, @pHarga, @pScanTiket, @pTanggalScan, @pScanTiketBy, @pKodePickup, @pKodeDestinasi, @pKodeAgen, @pScanCheckPoint, @pTanggalScanCP, @pScanCheckPointBy, @pScanKuponMakan, @pTanggalScanKM, @pScanKuponMakanBy, @pRefund, @pCB, @pCO, @pMB, @pMO, @pBookingId, @pBookingStatus, @pIdentityNo, @pIdentityType, @pIdMenuMakanan, @pPaymentNo, @pPaymentDate);"

  ''' <summary>
  ''' The SELECT runs before the DELETE with the same key, so the caller receives the contents of
  ''' the row being removed.
  ''' </summary>
  Private FProcess_TiketD As String = "SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [ScanTiketBy], [KodePickup], [KodeDestinasi], [KodeAgen], [ScanCheckPoint], [TanggalScanCP], [ScanCheckPointBy], [ScanKuponMakan], [TanggalScanKM], [ScanKuponMakanBy], [Refund], [CB], [CO], [MB], [MO], [BookingId], [BookingStatus], [IdentityNo], [IdentityType], [IdMenuMakanan], [PaymentNo], [PaymentDate] FROM [Process_Tiket] WHERE [KodePerjalanan] = @pKodePerjalanan AND [NomorBangku] = @pNomorBangku; DELETE FROM [Process_Tiket] WHERE [KodePerjalanan] = @pKodePerjalanan AND [NomorBangku] = @pNomorBangku;"
  ''' <summary>
  ''' {0} appears in both statements, so the rows returned are exactly those the DELETE then
  ''' removes, as long as the condition selects the same rows both times.
  ''' </summary>
  Private FProcess_TiketDF As String = "SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [ScanTiketBy], [KodePickup], [KodeDestinasi], [KodeAgen], [ScanCheckPoint], [TanggalScanCP], [ScanCheckPointBy], [ScanKuponMakan], [TanggalScanKM], [ScanKuponMakanBy], [Refund], [CB], [CO], [MB], [MO], [BookingId], [BookingStatus], [IdentityNo], [IdentityType], [IdMenuMakanan], [PaymentNo], [PaymentDate] FROM [Process_Tiket] WHERE {0}; DELETE FROM [Process_Tiket] WHERE {0};"

  ''' <summary>
  ''' Removes every row of the table, with no condition and no returned rows.
  ''' </summary>
  Private FProcess_TiketT As String = "TRUNCATE TABLE [Process_Tiket];"

  Private FProcess_TiketU As String = "UPDATE [Process_Tiket] SET [KodeTiket] = @pKodeTiket, [KodePerjalanan] = @ppkKodePerjalanan, [NomorBangku] = @ppkNomorBangku, [NamaPenumpang] = @pNamaPenumpang, [NoHP] = @pNoHP, [Harga] = @pHarga, [ScanTiket] = @pScanTiket, [TanggalScan] = @pTanggalScan, [ScanTiketBy] = @pScanTiketBy, [KodePickup] = @pKodePickup, [KodeDestinasi] = @pKodeDestinasi, [KodeAgen] = @pKodeAgen, [ScanCheckPoint] = @pScanCheckPoint, [TanggalScanCP] = @pTanggalScanCP, [ScanCheckPointBy] = @pScanCheckPointBy, [ScanKuponMakan] = @pScanKuponMakan, [TanggalScanKM] = @pTanggalScanKM, [ScanKuponMakanBy] = @pScanKuponMakanBy, [Refund] = @pRefund, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [BookingId] = @pBookingId, [BookingStatus] = @pBookingStatus, [IdentityNo] = @pIdentityNo, [IdentityType] = @pIdentityType, [IdMenuMakanan] = @pIdMenuMakanan, [PaymentNo] = @pPaymentNo, [PaymentDate] = @pPaymentDate WHERE [KodePerjalanan] = @pkKodePerjalanan AND [NomorBangku] = @pkNomorBangku; SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [ScanTiketBy], [KodePickup], [KodeDestinasi], [KodeAgen], [ScanCheckPoint], [TanggalScanCP], [ScanCheckPointBy], [ScanKuponMakan], [TanggalScanKM], [ScanKuponMakanBy], [Refund], [CB], [CO], [MB], [MO], [BookingId], [BookingStatus], [IdentityNo], [IdentityType], [IdMenuMakanan], [PaymentNo], [PaymentDate] FROM [Process_Tiket] WHERE [KodePerjalanan] = @ppkKodePerjalanan AND [NomorBangku] = @ppkNomorBangku;"
  ''' <summary>
  ''' The same update without the trailing SELECT, so no result set comes back.
  ''' </summary>
  Private FProcess_TiketU_NS As String = "UPDATE [Process_Tiket] SET [KodeTiket] = @pKodeTiket, [KodePerjalanan] = @ppkKodePerjalanan, [NomorBangku] = @ppkNomorBangku, [NamaPenumpang] = @pNamaPenumpang, [NoHP] = @pNoHP, [Harga] = @pHarga, [ScanTiket] = @pScanTiket, [TanggalScan] = @pTanggalScan, [ScanTiketBy] = @pScanTiketBy, [KodePickup] = @pKodePickup, [KodeDestinasi] = @pKodeDestinasi, [KodeAgen] = @pKodeAgen, [ScanCheckPoint] = @pScanCheckPoint, [TanggalScanCP] = @pTanggalScanCP, [ScanCheckPointBy] = @pScanCheckPointBy, [ScanKuponMakan] = @pScanKuponMakan, [TanggalScanKM] = @pTanggalScanKM, [ScanKuponMakanBy] = @pScanKuponMakanBy, [Refund] = @pRefund, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO, [BookingId] = @pBookingId, [BookingStatus] = @pBookingStatus, [IdentityNo] = @pIdentityNo, [IdentityType] = @pIdentityType, [IdMenuMakanan] = @pIdMenuMakanan, [PaymentNo] = @pPaymentNo, [PaymentDate] = @pPaymentDate WHERE [KodePerjalanan] = @pkKodePerjalanan AND [NomorBangku] = @pkNomorBangku;"
  ''' <summary>
  ''' The SELECT runs before the UPDATE, so the returned rows carry the values from before the
  ''' change. {0} is the condition and {1} the SET list.
  ''' </summary>
  Private FProcess_TiketUF As String = "SELECT [KodeTiket], [KodePerjalanan], [NomorBangku], [NamaPenumpang], [NoHP], [Harga], [ScanTiket], [TanggalScan], [ScanTiketBy], [KodePickup], [KodeDestinasi], [KodeAgen], [ScanCheckPoint], [TanggalScanCP], [ScanCheckPointBy], [ScanKuponMakan], [TanggalScanKM], [ScanKuponMakanBy], [Refund], [CB], [CO], [MB], [MO], [BookingId], [BookingStatus], [IdentityNo], [IdentityType], [IdMenuMakanan], [PaymentNo], [PaymentDate] FROM [Process_Tiket] WHERE {0}; UPDATE [Process_Tiket] SET {1} WHERE {0};"

  ''' <summary>
  ''' Only stores the connection string. Everything else keeps the defaults set by the field
  ''' initialisers.
  ''' </summary>
  Public Sub New(pConnectionString As String)
    ConnectionString = pConnectionString
  End Sub

End Class
