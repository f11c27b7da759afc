Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' Every instance keeps the outcome of its latest call in public fields (Rows, UpdateRow,
''' LastExecutionResult), so one instance serves one sequence of calls, and each call replaces what
''' the previous call left there.
''' </summary>
Public Class ViewTrackingPengirimanPaket
  ''' <summary>
  ''' Used only when no SqlTrans was given. Every method then builds a new SqlConnection from it and
  ''' opens it for that single call. The first constructor sets it, and the transaction constructor
  ''' leaves it empty.
  ''' </summary>
  Public ConnectionString As String = ""
  ''' <summary>
  ''' Passed only to ExecuteReader in the own-connection branches. With CloseConnection, closing the
  ''' reader also closes that connection. The transaction branches call ExecuteReader() with no
  ''' behaviour, so the shared connection stays open for the next command.
  ''' </summary>
  Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
  ''' <summary>
  ''' Overwritten at the end of every data method with the same object it returns, so callers can
  ''' inspect the last outcome later. IsKeyAvailable, AssignResult and PrepareNewColName do not set
  ''' it themselves.
  ''' </summary>
  Public LastExecutionResult As New ExecutionResult
  ''' <summary>
  ''' AssignResult clears and refills this list each time it runs. Nearly every data method calls
  ''' AssignResult, so each call discards the rows of the call before it. BeginUpdate also clears it
  ''' but adds nothing.
  ''' </summary>
  Public Rows As New List(Of ViewTrackingPengirimanPaketRow)
  ''' <summary>
  ''' One row object, reused. BeginUpdate writes into its fields in place, and Update reads them
  ''' back as parameter values, so a caller sets fields here between those two calls.
  ''' </summary>
  Public UpdateRow As New ViewTrackingPengirimanPaketRow
  ''' <summary>
  ''' Rows staged for BulkInsert. They are cleared only after the bulk write succeeds. On failure
  ''' they stay, so a repeated call sends the whole list again.
  ''' </summary>
  Public InsertRow As New List(Of ViewTrackingPengirimanPaketRow)
  ''' <summary>
  ''' Set only by the transaction constructor. When it is not Nothing, every method uses its SqlCmd,
  ''' and BulkInsert also uses its SqlCon and SqlTrn. Nothing in this class commits, rolls back,
  ''' closes or disposes it.
  ''' </summary>
  Private SqlTransObj As SqlTrans
  ''' <summary>
  ''' Pairs of field name and display header. PrepareNewColName rebuilds this list, and the
  ''' DataTable property passes it to Common.ReplaceColumnName.
  ''' </summary>
  Private SubColNameList As New List(Of SubsColName)


  ''' <summary>
  ''' Column order here fixes the reader ordinals 0 to 51 that AssignResult and BeginUpdate use. For
  ''' example, ordinal 21 is Qty and ordinal 49 is Lintang. Any change to this list must be matched
  ''' in those readers and in the DataTable property.
  ''' </summary>
  Private FViewTrackingPengirimanPaketSA As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [KodeCustomer], [NamaCustomer], [AlamatCustomer], [TelpCustomer], [PIC], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [KodeLayanan], [NamaLayanan], [PaketKonten], [Qty], [KoliAkhir], [FlagKoli], [Berat], [Panjang], [Lebar], [Tinggi], [BeratFinal], [Asuransi], [NilaiBarang], [BiayaAsuransi], [BiayaKirimDasar], [PersenDiskon], [Diskon], [TotalBiayaKirim], [KodeStatus], [NamaStatus], [KodeAgen], [NamaAgen], [NoSuratJalan], [TglSuratJalan], [KodeAgenPenerima], [NamaAgenPenerima], [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoKonfirmasiSuratJalan], [TglKonfirmasi], [TglStatus], [Lintang], [Bujur], [CatatanTracking] FROM [ViewTrackingPengirimanPaket];"
  ''' <summary>
  ''' String.Format puts the caller's Filter text in place of {0} unchanged. For example, Filter
  ''' "[Qty] &gt; 5" gives "... WHERE [Qty] &gt; 5;". Braces inside Filter are not parsed, because
  ''' only the template is a format string.
  ''' </summary>
  Private FViewTrackingPengirimanPaketSAF As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [KodeCustomer], [NamaCustomer], [AlamatCustomer], [TelpCustomer], [PIC], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [KodeLayanan], [NamaLayanan], [PaketKonten], [Qty], [KoliAkhir], [FlagKoli], [Berat], [Panjang], [Lebar], [Tinggi], [BeratFinal], [Asuransi], [NilaiBarang], [BiayaAsuransi], [BiayaKirimDasar], [PersenDiskon], [Diskon], [TotalBiayaKirim], [KodeStatus], [NamaStatus], [KodeAgen], [NamaAgen], [NoSuratJalan], [TglSuratJalan], [KodeAgenPenerima], [NamaAgenPenerima], [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoKonfirmasiSuratJalan], [TglKonfirmasi], [TglStatus], [Lintang], [Bujur], [CatatanTracking] FROM [ViewTrackingPengirimanPaket] WHERE {0};"
  ''' <summary>
  ''' {1} receives NumberOfRows and {0} receives the filter. For example, ("[Qty] &gt; 5", 10)
  ''' yields "SELECT TOP 10 ... WHERE [Qty] &gt; 5;". The template has no ORDER BY, so the server
  ''' chooses which matching rows fill the top N.
  ''' </summary>
  Private FViewTrackingPengirimanPaketSAFTOPN As String = "SELECT TOP {1} [NoPengiriman], [TglPengiriman], [TipeCustomer], [KodeCustomer], [NamaCustomer], [AlamatCustomer], [TelpCustomer], [PIC], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [KodeLayanan], [NamaLayanan], [PaketKonten], [Qty], [KoliAkhir], [FlagKoli], [Berat], [Panjang], [Lebar], [Tinggi], [BeratFinal], [Asuransi], [NilaiBarang], [BiayaAsuransi], [BiayaKirimDasar], [PersenDiskon], [Diskon], [TotalBiayaKirim], [KodeStatus], [NamaStatus], [KodeAgen], [NamaAgen], [NoSuratJalan], [TglSuratJalan], [KodeAgenPenerima], [NamaAgenPenerima], [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoKonfirmasiSuratJalan], [TglKonfirmasi], [TglStatus], [Lintang], [Bujur], [CatatanTracking] FROM [ViewTrackingPengirimanPaket] WHERE {0};"
  ''' <summary>
  ''' Used by GetDataByKey and BeginUpdate. It has the same column list and order as the full
  ''' select, so the ordinal readers apply to its rows unchanged.
  ''' </summary>
  Private FViewTrackingPengirimanPaketSK As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [KodeCustomer], [NamaCustomer], [AlamatCustomer], [TelpCustomer], [PIC], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [KodeLayanan], [NamaLayanan], [PaketKonten], [Qty], [KoliAkhir], [FlagKoli], [Berat], [Panjang], [Lebar], [Tinggi], [BeratFinal], [Asuransi], [NilaiBarang], [BiayaAsuransi], [BiayaKirimDasar], [PersenDiskon], [Diskon], [TotalBiayaKirim], [KodeStatus], [NamaStatus], [KodeAgen], [NamaAgen], [NoSuratJalan], [TglSuratJalan], [KodeAgenPenerima], [NamaAgenPenerima], [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoKonfirmasiSuratJalan], [TglKonfirmasi], [TglStatus], [Lintang], [Bujur], [CatatanTracking] FROM [ViewTrackingPengirimanPaket] WHERE ;"
  Private FViewTrackingPengirimanPaketI As String = "INSERT INTO [ViewTrackingPengirimanPaket] ([NoPengiriman], [TglPengiriman], [TipeCustomer], [KodeCustomer], [NamaCustomer], [AlamatCustomer], [TelpCustomer], [PIC], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [KodeLayanan], [NamaLayanan], [PaketKonten], [Qty], [KoliAkhir], [FlagKoli], [Berat], [Panjang], [Lebar], [Tinggi], [BeratFinal], [Asuransi], [NilaiBarang], [BiayaAsuransi], [BiayaKirimDasar], [PersenDiskon], [Diskon], [TotalBiayaKirim], [KodeStatus], [NamaStatus], [KodeAgen], [NamaAgen], [NoSuratJalan], [TglSuratJalan], [KodeAgenPenerima], [NamaAgenPenerima], [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoKonfirmasiSuratJalan], [TglKonfirmasi], [TglStatus], [Lintang], [Bujur], [CatatanTracking]) VALUES (@pNoPengiriman, @pTglPengiriman, @pTipeCustomer, @pKodeCustomer, @pNamaCustomer, @pAlamatCustomer, @pTelpCustomer, @pPIC, @pNamaPenerima, @pAlamatPenerima, @pTelpPenerima, @pKodePickup, @pPickupPoint, @pKodeDestinasi, @pDestinationPoint, @pKodeProduk, @pNamaProduk, @pFlagProduk, @pKodeLayanan, @pNamaLayanan, @pPaketKonten, @pQty, @pKoliAkhir, @pFlagKoli, @pBerat, @pPanjang, @pLebar, @pTinggi, @pBeratFinal, @pAsuransi, @pNilaiBarang, @pBiayaAsuransi, @pBiayaKirimDasar, @pPersenDiskon, @pDiskon, @pTotalBiayaKirim, @pKodeStatus, @pNamaStatus, @pKodeAgen, @pNamaAgen, @pNoSuratJalan, @pTglSuratJalan, @pKodeAgenPenerima, @pNamaAgenPenerima, @pNoKonfirmasiKenek, @pTglKonfirmasiKenek, @pNoKonfirmasiSuratJalan, @pTglKonfirmasi, @pTglStatus, @pLintang, @pBujur, @pCatatanTracking); SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [KodeCustomer], [NamaCustomer], [AlamatCustomer], [TelpCustomer], [PIC], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [KodeLayanan], [NamaLayanan], [PaketKonten], [Qty], [KoliAkhir], [FlagKoli], [Berat], [Panjang], [Lebar], [Tinggi], [BeratFinal], [Asuransi], [NilaiBarang], [BiayaAsuransi], [BiayaKirimDasar], [PersenDiskon], [Diskon], [TotalBiayaKirim], [KodeStatus], [NamaStatus], [KodeAgen], [NamaAgen], [NoSuratJalan], [TglSuratJalan], [KodeAgenPenerima], [NamaAgenPenerima], [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoKonfirmasiSuratJalan], [TglKonfirmasi], [TglStatus], [Lintang], [Bujur], [CatatanTracking] FROM [ViewTrackingPengirimanPaket] WHERE ;"
  ''' <summary>
  ''' Used by DeleteByKey. A select is paired ahead of a delete in one batch, so any rows the select
  ''' returns reach Rows before the delete statement is processed.
  ''' </summary>
  Private FViewTrackingPengirimanPaketD As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [KodeCustomer], [NamaCustomer], [AlamatCustomer], [TelpCustomer], [PIC], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [KodeLayanan], [NamaLayanan], [PaketKonten], [Qty], [KoliAkhir], [FlagKoli], [Berat], [Panjang], [Lebar], [Tinggi], [BeratFinal], [Asuransi], [NilaiBarang], [BiayaAsuransi], [BiayaKirimDasar], [PersenDiskon], [Diskon], [TotalBiayaKirim], [KodeStatus], [NamaStatus], [KodeAgen], [NamaAgen], [NoSuratJalan], [TglSuratJalan], [KodeAgenPenerima], [NamaAgenPenerima], [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoKonfirmasiSuratJalan], [TglKonfirmasi], [TglStatus], [Lintang], [Bujur], [CatatanTracking] FROM [ViewTrackingPengirimanPaket] WHERE ; DELETE FROM [ViewTrackingPengirimanPaket] WHERE ;"
  ''' <summary>
  ''' {0} appears twice, so one Filter value drives both statements. For example, Filter
  ''' "[KodeStatus] = 'X'" selects the matching rows and then deletes them. Rows therefore ends up
  ''' holding the deleted rows as they were just before removal.
  ''' </summary>
  Private FViewTrackingPengirimanPaketDF As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [KodeCustomer], [NamaCustomer], [AlamatCustomer], [TelpCustomer], [PIC], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [KodeLayanan], [NamaLayanan], [PaketKonten], [Qty], [KoliAkhir], [FlagKoli], [Berat], [Panjang], [Lebar], [Tinggi], [BeratFinal], [Asuransi], [NilaiBarang], [BiayaAsuransi], [BiayaKirimDasar], [PersenDiskon], [Diskon], [TotalBiayaKirim], [KodeStatus], [NamaStatus], [KodeAgen], [NamaAgen], [NoSuratJalan], [TglSuratJalan], [KodeAgenPenerima], [NamaAgenPenerima], [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoKonfirmasiSuratJalan], [TglKonfirmasi], [TglStatus], [Lintang], [Bujur], [CatatanTracking] FROM [ViewTrackingPengirimanPaket] WHERE {0}; DELETE FROM [ViewTrackingPengirimanPaket] WHERE {0};"
  ''' <summary>
  ''' TRUNCATE returns no result set, so when Truncate runs this, AssignResult finds no rows and
  ''' Rows ends up empty.
  ''' </summary>
  Private FViewTrackingPengirimanPaketT As String = "TRUNCATE TABLE [ViewTrackingPengirimanPaket];"
  ''' <summary>
  ''' Assigns all 52 columns from parameters whose names Update adds one for one, then selects in
  ''' the same batch. The UPDATE itself yields no result set, so AssignResult reads the SELECT.
  ''' </summary>
  Private FViewTrackingPengirimanPaketU As String = "UPDATE [ViewTrackingPengirimanPaket] SET [NoPengiriman] = @pNoPengiriman, [TglPengiriman] = @pTglPengiriman, [TipeCustomer] = @pTipeCustomer, [KodeCustomer] = @pKodeCustomer, [NamaCustomer] = @pNamaCustomer, [AlamatCustomer] = @pAlamatCustomer, [TelpCustomer] = @pTelpCustomer, [PIC] = @pPIC, [NamaPenerima] = @pNamaPenerima, [AlamatPenerima] = @pAlamatPenerima, [TelpPenerima] = @pTelpPenerima, [KodePickup] = @pKodePickup, [PickupPoint] = @pPickupPoint, [KodeDestinasi] = @pKodeDestinasi, [DestinationPoint] = @pDestinationPoint, [KodeProduk] = @pKodeProduk, [NamaProduk] = @pNamaProduk, [FlagProduk] = @pFlagProduk, [KodeLayanan] = @pKodeLayanan, [NamaLayanan] = @pNamaLayanan, [PaketKonten] = @pPaketKonten, [Qty] = @pQty, [KoliAkhir] = @pKoliAkhir, [FlagKoli] = @pFlagKoli, [Berat] = @pBerat, [Panjang] = @pPanjang, [Lebar] = @pLebar, [Tinggi] = @pTinggi, [BeratFinal] = @pBeratFinal, [Asuransi] = @pAsuransi, [NilaiBarang] = @pNilaiBarang, [BiayaAsuransi] = @pBiayaAsuransi, [BiayaKirimDasar] = @pBiayaKirimDasar, [PersenDiskon] = @pPersenDiskon, [Diskon] = @pDiskon, [TotalBiayaKirim] = @pTotalBiayaKirim, [KodeStatus] = @pKodeStatus, [NamaStatus] = @pNamaStatus, [KodeAgen] = @pKodeAgen, [NamaAgen] = @pNamaAgen, [NoSuratJalan] = @pNoSuratJalan, [TglSuratJalan] = @pTglSuratJalan, [KodeAgenPenerima] = @pKodeAgenPenerima, [NamaAgenPenerima] = @pNamaAgenPenerima, [NoKonfirmasiKenek] = @pNoKonfirmasiKenek, [TglKonfirmasiKenek] = @pTglKonfirmasiKenek, [NoKonfirmasiSuratJalan] = @pNoKonfirmasiSuratJalan, [TglKonfirmasi] = @pTglKonfirmasi, [TglStatus] = @pTglStatus, [Lintang] = @pLintang, [Bujur] = @pBujur, [CatatanTracking] = @pCatatanTracking WHERE ; SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [KodeCustomer], [NamaCustomer], [AlamatCustomer], [TelpCustomer], [PIC], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [KodeLayanan], [NamaLayanan], [PaketKonten], [Qty], [KoliAkhir], [FlagKoli], [Berat], [Panjang], [Lebar], [Tinggi], [BeratFinal], [Asuransi], [NilaiBarang], [BiayaAsuransi], [BiayaKirimDasar], [PersenDiskon], [Diskon], [TotalBiayaKirim], [KodeStatus], [NamaStatus], [KodeAgen], [NamaAgen], [NoSuratJalan], [TglSuratJalan], [KodeAgenPenerima], [NamaAgenPenerima], [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoKonfirmasiSuratJalan], [TglKonfirmasi], [TglStatus], [Lintang], [Bujur], [CatatanTracking] FROM [ViewTrackingPengirimanPaket] WHERE ;"
  ''' <summary>
  ''' Runs the select before the update. Rows therefore receives values from before the SET is
  ''' applied. For example, Filter "[NoPengiriman] = 'A1'" with SetValues "[Qty] = 2" yields rows
  ''' still showing the old Qty. SetValues goes into {1} unchanged.
  ''' </summary>
  Private FViewTrackingPengirimanPaketUF As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [KodeCustomer], [NamaCustomer], [AlamatCustomer], [TelpCustomer], [PIC], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [KodePickup], [PickupPoint], [KodeDestinasi], [DestinationPoint], [KodeProduk], [NamaProduk], [FlagProduk], [KodeLayanan], [NamaLayanan], [PaketKonten], [Qty], [KoliAkhir], [FlagKoli], [Berat], [Panjang], [Lebar], [Tinggi], [BeratFinal], [Asuransi], [NilaiBarang], [BiayaAsuransi], [BiayaKirimDasar], [PersenDiskon], [Diskon], [TotalBiayaKirim], [KodeStatus], [NamaStatus], [KodeAgen], [NamaAgen], [NoSuratJalan], [TglSuratJalan], [KodeAgenPenerima], [NamaAgenPenerima], [NoKonfirmasiKenek], [TglKonfirmasiKenek], [NoKonfirmasiSuratJalan], [TglKonfirmasi], [TglStatus], [Lintang], [Bujur], [CatatanTracking] FROM [ViewTrackingPengirimanPaket] WHERE {0}; UPDATE [ViewTrackingPengirimanPaket] SET {1} WHERE {0};"

  ''' <summary>
  ''' Reads index 0 of Rows, so it throws ArgumentOutOfRangeException when the last call returned no
  ''' rows. Check RowCount or the EMPTY result before using it.
  ''' </summary>
  Public ReadOnly Property Row() As ViewTrackingPengirimanPaketRow
    Get
      Return Rows(0)
    End Get
  End Property

  ''' <summary>
  ''' Counts the rows left by the latest AssignResult call. This is 0 after Truncate, after
  ''' BeginUpdate, or after an empty select.
  ''' </summary>
  Public ReadOnly Property RowCount() As Integer
    Get
      Return Rows.Count
    End Get
  End Property

  ''' <summary>
  ''' Builds a new, independent DataTable on every read, so later changes to Rows do not reach a
  ''' table already returned. Columns are typed and declared in the same order as the SELECT column
  ''' list.
  ''' </summary>
  Public ReadOnly Property ViewTrackingPengirimanPaketDataTable() As DataTable
    Get
      Dim Dt As New DataTable("ViewTrackingPengirimanPaket")
      ' Dt.Rows.Add below fills values by position, so the order of these Columns.Add calls must
      ' stay identical to the argument order in that call.
      Dt.Columns.Add("NoPengiriman", GetType(String))
      Dt.Columns.Add("TglPengiriman", GetType(DateTime))
      Dt.Columns.Add("TipeCustomer", GetType(String))
      Dt.Columns.Add("KodeCustomer", GetType(String))
      Dt.Columns.Add("NamaCustomer", GetType(String))
      Dt.Columns.Add("AlamatCustomer", GetType(String))
      Dt.Columns.Add("TelpCustomer", GetType(String))
      Dt.Columns.Add("PIC", GetType(String))
      Dt.Columns.Add("NamaPenerima", GetType(String))
      Dt.Columns.Add("AlamatPenerima", GetType(String))
      Dt.Columns.Add("TelpPenerima", GetType(String))
      Dt.Columns.Add("KodePickup", GetType(String))
      Dt.Columns.Add("PickupPoint", GetType(String))
      Dt.Columns.Add("KodeDestinasi", GetType(String))
      Dt.Columns.Add("DestinationPoint", GetType(String))
      Dt.Columns.Add("KodeProduk", GetType(String))
      Dt.Columns.Add("NamaProduk", GetType(String))
      Dt.Columns.Add("FlagProduk", GetType(String))
      Dt.Columns.Add("KodeLayanan", GetType(String))
      Dt.Columns.Add("NamaLayanan", GetType(String))
      Dt.Columns.Add("PaketKonten", GetType(String))
      Dt.Columns.Add("Qty", GetType(Integer))
      Dt.Columns.Add("KoliAkhir", GetType(Integer))
      Dt.Columns.Add("FlagKoli", GetType(String))
      Dt.Columns.Add("Berat", GetType(Decimal))
      Dt.Columns.Add("Panjang", GetType(Decimal))
      Dt.Columns.Add("Lebar", GetType(Decimal))
      Dt.Columns.Add("Tinggi", GetType(Decimal))
      Dt.Columns.Add("BeratFinal", GetType(Decimal))
      Dt.Columns.Add("Asuransi", GetType(String))
      Dt.Columns.Add("NilaiBarang", GetType(Decimal))
      Dt.Columns.Add("BiayaAsuransi", GetType(Decimal))
      Dt.Columns.Add("BiayaKirimDasar", GetType(Decimal))
      Dt.Columns.Add("PersenDiskon", GetType(Decimal))
      Dt.Columns.Add("Diskon", GetType(Decimal))
      Dt.Columns.Add("TotalBiayaKirim", GetType(Decimal))
      Dt.Columns.Add("KodeStatus", GetType(String))
      Dt.Columns.Add("NamaStatus", GetType(String))
      Dt.Columns.Add("KodeAgen", GetType(String))
      Dt.Columns.Add("NamaAgen", GetType(String))
      Dt.Columns.Add("NoSuratJalan", GetType(String))
      Dt.Columns.Add("TglSuratJalan", GetType(DateTime))
      Dt.Columns.Add("KodeAgenPenerima", GetType(String))
      Dt.Columns.Add("NamaAgenPenerima", GetType(String))
      Dt.Columns.Add("NoKonfirmasiKenek", GetType(String))
      Dt.Columns.Add("TglKonfirmasiKenek", GetType(DateTime))
      Dt.Columns.Add("NoKonfirmasiSuratJalan", GetType(String))
      Dt.Columns.Add("TglKonfirmasi", GetType(DateTime))
      Dt.Columns.Add("TglStatus", GetType(DateTime))
      ' Lintang and Bujur are typed Double, matching SqlDbType.Float in Insert and Update and the
      ' raw reader values that AssignResult stores for ordinals 49 and 50.
      Dt.Columns.Add("Lintang", GetType(Double))
      Dt.Columns.Add("Bujur", GetType(Double))
      Dt.Columns.Add("CatatanTracking", GetType(String))
      ' Copies Rows in list order, which is the order the reader returned them. An empty Rows
      ' yields a table with columns and no rows.
      For Each Row As ViewTrackingPengirimanPaketRow In Rows
        ' The 52 values are positional and correspond one for one to the columns declared above.
        ' Adding or moving a field requires the same change in both places.
        Dt.Rows.Add(Row.NoPengiriman, Row.TglPengiriman, Row.TipeCustomer, Row.KodeCustomer, Row.NamaCustomer, Row.AlamatCustomer, Row.TelpCustomer, Row.PIC, Row.NamaPenerima, Row.AlamatPenerima, Row.TelpPenerima, Row.KodePickup, Row.PickupPoint, Row.KodeDestinasi, Row.DestinationPoint, Row.KodeProduk, Row.NamaProduk, Row.FlagProduk, Row.KodeLayanan, Row.NamaLayanan, Row.PaketKonten, Row.Qty, Row.KoliAkhir, Row.FlagKoli, Row.Berat, Row.Panjang, Row.Lebar, Row.Tinggi, Row.BeratFinal, Row.Asuransi, Row.NilaiBarang, Row.BiayaAsuransi, Row.BiayaKirimDasar, Row.PersenDiskon, Row.Diskon, Row.TotalBiayaKirim, Row.KodeStatus, Row.NamaStatus, Row.KodeAgen, Row.NamaAgen, Row.NoSuratJalan, Row.TglSuratJalan, Row.KodeAgenPenerima, Row.NamaAgenPenerima, Row.NoKonfirmasiKenek, Row.TglKonfirmasiKenek, Row.NoKonfirmasiSuratJalan, Row.TglKonfirmasi, Row.TglStatus, Row.Lintang, Row.Bujur, Row.CatatanTracking)
      Next
      ' Rebuilds the name list before the rename step, so the list is current even if nothing else
      ' called PrepareNewColName. The table returned is whatever Common.ReplaceColumnName produces
      ' from Dt and that list.
      PrepareNewColName()
      Return Common.ReplaceColumnName(Dt, SubColNameList)
    End Get
  End Property

  ''' <summary>
  ''' Clears the list first, so repeated calls (one per DataTable read) keep exactly 52 pairs
  ''' instead of adding duplicates. Each pair maps a field name to its display header.
  ''' </summary>
  Public Sub PrepareNewColName()
    SubColNameList.Clear()
    SubColNameList.Add(New SubsColName("NoPengiriman", "No Pengiriman"))
    SubColNameList.Add(New SubsColName("TglPengiriman", "Tgl Pengiriman"))
    SubColNameList.Add(New SubsColName("TipeCustomer", "Tipe Customer"))
    SubColNameList.Add(New SubsColName("KodeCustomer", "Kode Customer"))
    SubColNameList.Add(New SubsColName("NamaCustomer", "Nama Customer"))
    SubColNameList.Add(New SubsColName("AlamatCustomer", "Alamat Customer"))
    SubColNameList.Add(New SubsColName("TelpCustomer", "Telp Customer"))
    SubColNameList.Add(New SubsColName("PIC", "P I C"))
    SubColNameList.Add(New SubsColName("NamaPenerima", "Nama Penerima"))
    SubColNameList.Add(New SubsColName("AlamatPenerima", "Alamat Penerima"))
    SubColNameList.Add(New SubsColName("TelpPenerima", "Telp Penerima"))
    SubColNameList.Add(New SubsColName("KodePickup", "Kode Pickup"))
    SubColNameList.Add(New SubsColName("PickupPoint", "Pickup Point"))
    SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
    SubColNameList.Add(New SubsColName("DestinationPoint", "Destination Point"))
    SubColNameList.Add(New SubsColName("KodeProduk", "Kode Produk"))
    SubColNameList.Add(New SubsColName("NamaProduk", "Nama Produk"))
    SubColNameList.Add(New SubsColName("FlagProduk", "Flag Produk"))
    SubColNameList.Add(New SubsColName("KodeLayanan", "Kode Layanan"))
    SubColNameList.Add(New SubsColName("NamaLayanan", "Nama Layanan"))
    SubColNameList.Add(New SubsColName("PaketKonten", "Paket Konten"))
    ' Pairs whose two texts are equal, such as Qty here and Berat below, keep that column's name
    ' unchanged after the rename.
    SubColNameList.Add(New SubsColName("Qty", "Qty"))
    SubColNameList.Add(New SubsColName("KoliAkhir", "Koli Akhir"))
    SubColNameList.Add(New SubsColName("FlagKoli", "Flag Koli"))
    SubColNameList.Add(New SubsColName("Berat", "Berat"))
    SubColNameList.Add(New SubsColName("Panjang", "Panjang"))
    SubColNameList.Add(New SubsColName("Lebar", "Lebar"))
    SubColNameList.Add(New SubsColName("Tinggi", "Tinggi"))
    SubColNameList.Add(New SubsColName("BeratFinal", "Berat Final"))
    SubColNameList.Add(New SubsColName("Asuransi", "Asuransi"))
    SubColNameList.Add(New SubsColName("NilaiBarang", "Nilai Barang"))
    SubColNameList.Add(New SubsColName("BiayaAsuransi", "Biaya Asuransi"))
    SubColNameList.Add(New SubsColName("BiayaKirimDasar", "Biaya Kirim Dasar"))
    SubColNameList.Add(New SubsColName("PersenDiskon", "Persen Diskon"))
    SubColNameList.Add(New SubsColName("Diskon", "Diskon"))
    SubColNameList.Add(New SubsColName("TotalBiayaKirim", "Total Biaya Kirim"))
    SubColNameList.Add(New SubsColName("KodeStatus", "Kode Status"))
    SubColNameList.Add(New SubsColName("NamaStatus", "Nama Status"))
    SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
    SubColNameList.Add(New SubsColName("NamaAgen", "Nama Agen"))
    SubColNameList.Add(New SubsColName("NoSuratJalan", "No Surat Jalan"))
    SubColNameList.Add(New SubsColName("TglSuratJalan", "Tgl Surat Jalan"))
    SubColNameList.Add(New SubsColName("KodeAgenPenerima", "Kode Agen Penerima"))
    SubColNameList.Add(New SubsColName("NamaAgenPenerima", "Nama Agen Penerima"))
    SubColNameList.Add(New SubsColName("NoKonfirmasiKenek", "No Konfirmasi Kenek"))
    SubColNameList.Add(New SubsColName("TglKonfirmasiKenek", "Tgl Konfirmasi Kenek"))
    SubColNameList.Add(New SubsColName("NoKonfirmasiSuratJalan", "No Konfirmasi Surat Jalan"))
    SubColNameList.Add(New SubsColName("TglKonfirmasi", "Tgl Konfirmasi"))
    SubColNameList.Add(New SubsColName("TglStatus", "Tgl Status"))
    SubColNameList.Add(New SubsColName("Lintang", "Lintang"))
    SubColNameList.Add(New SubsColName("Bujur", "Bujur"))
    SubColNameList.Add(New SubsColName("CatatanTracking", "Catatan Tracking"))
  End Sub

  ''' <summary>
  ''' Own-connection mode. SqlTransObj stays Nothing, so every method opens a connection from
  ''' pConnectionString and closes it before returning.
  ''' </summary>
  Public Sub New(ByVal pConnectionString As String)
    ConnectionString = pConnectionString
  End Sub

  ''' <summary>
  ''' Transaction mode. Only the reference is kept, so every later call runs on the caller's SqlCmd,
  ''' connection and transaction. ConnectionString stays empty in this mode.
  ''' </summary>
  Public Sub New(ByRef pSqlTransaction As SqlTrans)
    SqlTransObj = pSqlTransaction
  End Sub

  ''' <summary>
  ''' Loads every row of the table into Rows. The result is EMPTY when none come back, SUCCESS
  ''' otherwise, and FAILED with the exception message when execution or reading throws.
  ''' </summary>
  Public Function GetData() As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing

    ' The branch picks between a new private command and the shared transaction command. Both
    ' branches set the same text and timeout, so the SQL sent is identical either way.
    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      ' Common.CommandTimeout is applied to every command, in both modes, so one shared setting
      ' controls how long each statement may run.
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FViewTrackingPengirimanPaketSA
      ' Open runs before the Try. A connection failure therefore propagates to the caller as an
      ' exception, instead of becoming a FAILED result, and LastExecutionResult keeps its previous
      ' value.
      Cmd.Connection.Open()
    Else
      ' The shared SqlCmd is reused across calls. Setting CommandText here replaces the statement
      ' left by the previous method on the same transaction.
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FViewTrackingPengirimanPaketSA
    End If

    Try
      If SqlTransObj Is Nothing Then
        ' CommandBehaviour is normally CloseConnection, so the reader's Close below also closes
        ' this private connection.
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        ' The shared command may still hold the 52 parameters from an earlier Insert or Update.
        ' Clearing them keeps stale parameters from being sent with this statement.
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      ' AssignResult empties Rows, adds one row per record read, and returns True only when at
      ' least one was added.
      Result.IsHasResult = AssignResult(Dr)
      ' The reader is closed before any other command can run on the connection. SqlClient allows
      ' only one open reader per connection unless MARS is enabled.
      Dr.Close()
      Dr = Nothing
      ' Rows.Count > 0 is the same test AssignResult used, so EMPTY always matches IsHasResult =
      ' False.
      If Rows.Count = 0 Then
        Result.Result = RESULTTYPE.EMPTY
      Else
        Result.Result = RESULTTYPE.SUCCESS
      End If
    Catch ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    ' Only a private connection is closed and disposed here. The shared connection stays open for
    ' the caller's later statements in the same transaction.
    If SqlTransObj Is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Same flow as GetData, run with the SK template. IsKeyAvailable relies on it, and Update's
  ''' own-connection branch calls it first. Its rows replace Rows.
  ''' </summary>
  Public Function GetDataByKey() As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      ' The SK text is used exactly as stored, with no String.Format and no parameters added.
      Cmd.CommandText = FViewTrackingPengirimanPaketSK
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FViewTrackingPengirimanPaketSK
    End If

    Try
      If SqlTransObj Is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        ' The shared command's parameters are cleared here too, so leftovers from Insert or Update
        ' are not sent with the key select.
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      If Rows.Count = 0 Then
        Result.Result = RESULTTYPE.EMPTY
      Else
        Result.Result = RESULTTYPE.SUCCESS
      End If
    Catch ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Returns the rows matching Filter. Filter is raw SQL condition text, for example "[KodeAgen] =
  ''' 'A'". A blank Filter leaves WHERE without a condition, which SQL Server rejects as a syntax
  ''' error, so the call reports FAILED.
  ''' </summary>
  Public Function GetDataFilter(Filter As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      ' Formatting happens before the connection opens. A well-formed string goes out as one batch
      ' with no parameters, so any values in the condition must already be SQL literals.
      Cmd.CommandText = String.Format(FViewTrackingPengirimanPaketSAF, Filter)
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FViewTrackingPengirimanPaketSAF, Filter)
    End If

    Try
      If SqlTransObj Is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      ' A filter that matches nothing is not an error. It gives EMPTY with IsHasResult False.
      If Rows.Count = 0 Then
        Result.Result = RESULTTYPE.EMPTY
      Else
        Result.Result = RESULTTYPE.SUCCESS
      End If
    Catch ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Like GetDataFilter, with TOP N added. NumberOfRows 0 becomes TOP 0 and returns EMPTY. A
  ''' negative count is rejected by SQL Server, and that error is caught as FAILED.
  ''' </summary>
  Public Function GetDataFilterTopN(Filter As String, NumberOfRows As Integer) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      ' Argument order matters: Filter fills {0} in the WHERE clause, and NumberOfRows fills {1}
      ' after TOP.
      Cmd.CommandText = String.Format(FViewTrackingPengirimanPaketSAFTOPN, Filter, NumberOfRows)
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FViewTrackingPengirimanPaketSAFTOPN, Filter, NumberOfRows)
    End If

    Try
      If SqlTransObj Is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      If Rows.Count = 0 Then
        Result.Result = RESULTTYPE.EMPTY
      Else
        Result.Result = RESULTTYPE.SUCCESS
      End If
    Catch ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Adds one row from 52 loosely typed arguments, then reads the inserted values back into Rows
  ''' through the trailing SELECT. Any argument passed as Nothing is stored as NULL.
  ''' </summary>
  Public Function Insert(pNoPengiriman As Object, pTglPengiriman As Object, pTipeCustomer As Object, pKodeCustomer As Object, pNamaCustomer As Object, pAlamatCustomer As Object, pTelpCustomer As Object, pPIC As Object, pNamaPenerima As Object, pAlamatPenerima As Object, pTelpPenerima As Object, pKodePickup As Object, pPickupPoint As Object, pKodeDestinasi As Object, pDestinationPoint As Object, pKodeProduk As Object, pNamaProduk As Object, pFlagProduk As Object, pKodeLayanan As Object, pNamaLayanan As Object, pPaketKonten As Object, pQty As Object, pKoliAkhir As Object, pFlagKoli As Object, pBerat As Object, pPanjang As Object, pLebar As Object, pTinggi As Object, pBeratFinal As Object, pAsuransi As Object, pNilaiBarang As Object, pBiayaAsuransi As Object, pBiayaKirimDasar As Object, pPersenDiskon As Object, pDiskon As Object, pTotalBiayaKirim As Object, pKodeStatus As Object, pNamaStatus As Object, pKodeAgen As Object, pNamaAgen As Object, pNoSuratJalan As Object, pTglSuratJalan As Object, pKodeAgenPenerima As Object, pNamaAgenPenerima As Object, pNoKonfirmasiKenek As Object, pTglKonfirmasiKenek As Object, pNoKonfirmasiSuratJalan As Object, pTglKonfirmasi As Object, pTglStatus As Object, pLintang As Object, pBujur As Object, pCatatanTracking As Object) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing

    ' As in the other methods, the connection opens before the Try, so an unreachable server
    ' throws to the caller instead of returning FAILED.
    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FViewTrackingPengirimanPaketI
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FViewTrackingPengirimanPaketI
    End If

    Try
      If SqlTransObj Is Nothing Then
        ' Each Add is followed at once by setting Parameters(i). Add order and index must move
        ' together: inserting a parameter in the middle without renumbering would put values into
        ' the wrong names.
        Cmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
        ' IIf maps Nothing to DBNull.Value, since SqlClient needs DBNull to send NULL. For
        ' example, pNoPengiriman = Nothing sends NULL for NoPengiriman. Both IIf branches are
        ' evaluated, which is harmless here because both are plain values.
        Cmd.Parameters(0).Value = IIf(pNoPengiriman Is Nothing, DBNull.Value, pNoPengiriman)
        Cmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
        Cmd.Parameters(1).Value = IIf(pTglPengiriman Is Nothing, DBNull.Value, pTglPengiriman)
        Cmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
        Cmd.Parameters(2).Value = IIf(pTipeCustomer Is Nothing, DBNull.Value, pTipeCustomer)
        Cmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
        Cmd.Parameters(3).Value = IIf(pKodeCustomer Is Nothing, DBNull.Value, pKodeCustomer)
        Cmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
        Cmd.Parameters(4).Value = IIf(pNamaCustomer Is Nothing, DBNull.Value, pNamaCustomer)
        Cmd.Parameters.Add("@pAlamatCustomer", SqlDbType.VarChar)
        Cmd.Parameters(5).Value = IIf(pAlamatCustomer Is Nothing, DBNull.Value, pAlamatCustomer)
        Cmd.Parameters.Add("@pTelpCustomer", SqlDbType.VarChar)
        Cmd.Parameters(6).Value = IIf(pTelpCustomer Is Nothing, DBNull.Value, pTelpCustomer)
        Cmd.Parameters.Add("@pPIC", SqlDbType.VarChar)
        Cmd.Parameters(7).Value = IIf(pPIC Is Nothing, DBNull.Value, pPIC)
        Cmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
        Cmd.Parameters(8).Value = IIf(pNamaPenerima Is Nothing, DBNull.Value, pNamaPenerima)
        Cmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
        Cmd.Parameters(9).Value = IIf(pAlamatPenerima Is Nothing, DBNull.Value, pAlamatPenerima)
        Cmd.Parameters.Add("@pTelpPenerima", SqlDbType.VarChar)
        Cmd.Parameters(10).Value = IIf(pTelpPenerima Is Nothing, DBNull.Value, pTelpPenerima)
        Cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
        Cmd.Parameters(11).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
        Cmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
        Cmd.Parameters(12).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
        Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
        Cmd.Parameters(13).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
        Cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
        Cmd.Parameters(14).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
        Cmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
        Cmd.Parameters(15).Value = IIf(pKodeProduk Is Nothing, DBNull.Value, pKodeProduk)
        Cmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
        Cmd.Parameters(16).Value = IIf(pNamaProduk Is Nothing, DBNull.Value, pNamaProduk)
        Cmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
        Cmd.Parameters(17).Value = IIf(pFlagProduk Is Nothing, DBNull.Value, pFlagProduk)
        Cmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
        Cmd.Parameters(18).Value = IIf(pKodeLayanan Is Nothing, DBNull.Value, pKodeLayanan)
        Cmd.Parameters.Add("@pNamaLayanan", SqlDbType.VarChar)
        Cmd.Parameters(19).Value = IIf(pNamaLayanan Is Nothing, DBNull.Value, pNamaLayanan)
        Cmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
        Cmd.Parameters(20).Value = IIf(pPaketKonten Is Nothing, DBNull.Value, pPaketKonten)
        ' Arguments are typed Object, so any value compiles. Conversion to Int happens when the
        ' command executes, and a value that cannot convert, such as "abc", throws inside the Try
        ' and gives FAILED.
        Cmd.Parameters.Add("@pQty", SqlDbType.Int)
        Cmd.Parameters(21).Value = IIf(pQty Is Nothing, DBNull.Value, pQty)
        Cmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
        Cmd.Parameters(22).Value = IIf(pKoliAkhir Is Nothing, DBNull.Value, pKoliAkhir)
        Cmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
        Cmd.Parameters(23).Value = IIf(pFlagKoli Is Nothing, DBNull.Value, pFlagKoli)
        ' The decimal parameters get no precision or scale here, so SqlClient infers them from
        ' each value it is given.
        Cmd.Parameters.Add("@pBerat", SqlDbType.Decimal)
        Cmd.Parameters(24).Value = IIf(pBerat Is Nothing, DBNull.Value, pBerat)
        Cmd.Parameters.Add("@pPanjang", SqlDbType.Decimal)
        Cmd.Parameters(25).Value = IIf(pPanjang Is Nothing, DBNull.Value, pPanjang)
        Cmd.Parameters.Add("@pLebar", SqlDbType.Decimal)
        Cmd.Parameters(26).Value = IIf(pLebar Is Nothing, DBNull.Value, pLebar)
        Cmd.Parameters.Add("@pTinggi", SqlDbType.Decimal)
        Cmd.Parameters(27).Value = IIf(pTinggi Is Nothing, DBNull.Value, pTinggi)
        Cmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
        Cmd.Parameters(28).Value = IIf(pBeratFinal Is Nothing, DBNull.Value, pBeratFinal)
        Cmd.Parameters.Add("@pAsuransi", SqlDbType.VarChar)
        Cmd.Parameters(29).Value = IIf(pAsuransi Is Nothing, DBNull.Value, pAsuransi)
        Cmd.Parameters.Add("@pNilaiBarang", SqlDbType.Decimal)
        Cmd.Parameters(30).Value = IIf(pNilaiBarang Is Nothing, DBNull.Value, pNilaiBarang)
        Cmd.Parameters.Add("@pBiayaAsuransi", SqlDbType.Decimal)
        Cmd.Parameters(31).Value = IIf(pBiayaAsuransi Is Nothing, DBNull.Value, pBiayaAsuransi)
        Cmd.Parameters.Add("@pBiayaKirimDasar", SqlDbType.Decimal)
        Cmd.Parameters(32).Value = IIf(pBiayaKirimDasar Is Nothing, DBNull.Value, pBiayaKirimDasar)
        Cmd.Parameters.Add("@pPersenDiskon", SqlDbType.Decimal)
        Cmd.Parameters(33).Value = IIf(pPersenDiskon Is Nothing, DBNull.Value, pPersenDiskon)
        Cmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
        Cmd.Parameters(34).Value = IIf(pDiskon Is Nothing, DBNull.Value, pDiskon)
        Cmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
        Cmd.Parameters(35).Value = IIf(pTotalBiayaKirim Is Nothing, DBNull.Value, pTotalBiayaKirim)
        Cmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
        Cmd.Parameters(36).Value = IIf(pKodeStatus Is Nothing, DBNull.Value, pKodeStatus)
        Cmd.Parameters.Add("@pNamaStatus", SqlDbType.VarChar)
        Cmd.Parameters(37).Value = IIf(pNamaStatus Is Nothing, DBNull.Value, pNamaStatus)
        Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
        Cmd.Parameters(38).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
        Cmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
        Cmd.Parameters(39).Value = IIf(pNamaAgen Is Nothing, DBNull.Value, pNamaAgen)
        Cmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
        Cmd.Parameters(40).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
        Cmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
        Cmd.Parameters(41).Value = IIf(pTglSuratJalan Is Nothing, DBNull.Value, pTglSuratJalan)
        Cmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
        Cmd.Parameters(42).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
        Cmd.Parameters.Add("@pNamaAgenPenerima", SqlDbType.VarChar)
        Cmd.Parameters(43).Value = IIf(pNamaAgenPenerima Is Nothing, DBNull.Value, pNamaAgenPenerima)
        Cmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
        Cmd.Parameters(44).Value = IIf(pNoKonfirmasiKenek Is Nothing, DBNull.Value, pNoKonfirmasiKenek)
        Cmd.Parameters.Add("@pTglKonfirmasiKenek", SqlDbType.DateTime)
        Cmd.Parameters(45).Value = IIf(pTglKonfirmasiKenek Is Nothing, DBNull.Value, pTglKonfirmasiKenek)
        Cmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
        Cmd.Parameters(46).Value = IIf(pNoKonfirmasiSuratJalan Is Nothing, DBNull.Value, pNoKonfirmasiSuratJalan)
        Cmd.Parameters.Add("@pTglKonfirmasi", SqlDbType.DateTime)
        Cmd.Parameters(47).Value = IIf(pTglKonfirmasi Is Nothing, DBNull.Value, pTglKonfirmasi)
        Cmd.Parameters.Add("@pTglStatus", SqlDbType.DateTime)
        Cmd.Parameters(48).Value = IIf(pTglStatus Is Nothing, DBNull.Value, pTglStatus)
        ' Lintang and Bujur are sent as SQL float, the type that AssignResult later reads back
        ' without conversion.
        Cmd.Parameters.Add("@pLintang", SqlDbType.Float)
        Cmd.Parameters(49).Value = IIf(pLintang Is Nothing, DBNull.Value, pLintang)
        Cmd.Parameters.Add("@pBujur", SqlDbType.Float)
        Cmd.Parameters(50).Value = IIf(pBujur Is Nothing, DBNull.Value, pBujur)
        Cmd.Parameters.Add("@pCatatanTracking", SqlDbType.VarChar)
        Cmd.Parameters(51).Value = IIf(pCatatanTracking Is Nothing, DBNull.Value, pCatatanTracking)
        ' The private command executes with CommandBehaviour. The INSERT runs first, and the
        ' reader then exposes the SELECT's rows.
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        ' The shared command is cleared before the same 52 parameters are rebuilt in the same
        ' order, so no parameter from an earlier call is bound twice.
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pNoPengiriman Is Nothing, DBNull.Value, pNoPengiriman)
        SqlTransObj.SqlCmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTglPengiriman Is Nothing, DBNull.Value, pTglPengiriman)
        SqlTransObj.SqlCmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pTipeCustomer Is Nothing, DBNull.Value, pTipeCustomer)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pKodeCustomer Is Nothing, DBNull.Value, pKodeCustomer)
        SqlTransObj.SqlCmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pNamaCustomer Is Nothing, DBNull.Value, pNamaCustomer)
        SqlTransObj.SqlCmd.Parameters.Add("@pAlamatCustomer", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pAlamatCustomer Is Nothing, DBNull.Value, pAlamatCustomer)
        SqlTransObj.SqlCmd.Parameters.Add("@pTelpCustomer", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pTelpCustomer Is Nothing, DBNull.Value, pTelpCustomer)
        SqlTransObj.SqlCmd.Parameters.Add("@pPIC", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pPIC Is Nothing, DBNull.Value, pPIC)
        SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pNamaPenerima Is Nothing, DBNull.Value, pNamaPenerima)
        SqlTransObj.SqlCmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pAlamatPenerima Is Nothing, DBNull.Value, pAlamatPenerima)
        SqlTransObj.SqlCmd.Parameters.Add("@pTelpPenerima", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pTelpPenerima Is Nothing, DBNull.Value, pTelpPenerima)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
        SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
        SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pKodeProduk Is Nothing, DBNull.Value, pKodeProduk)
        SqlTransObj.SqlCmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pNamaProduk Is Nothing, DBNull.Value, pNamaProduk)
        SqlTransObj.SqlCmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pFlagProduk Is Nothing, DBNull.Value, pFlagProduk)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pKodeLayanan Is Nothing, DBNull.Value, pKodeLayanan)
        SqlTransObj.SqlCmd.Parameters.Add("@pNamaLayanan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(19).Value = IIf(pNamaLayanan Is Nothing, DBNull.Value, pNamaLayanan)
        SqlTransObj.SqlCmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(20).Value = IIf(pPaketKonten Is Nothing, DBNull.Value, pPaketKonten)
        SqlTransObj.SqlCmd.Parameters.Add("@pQty", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(21).Value = IIf(pQty Is Nothing, DBNull.Value, pQty)
        SqlTransObj.SqlCmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(22).Value = IIf(pKoliAkhir Is Nothing, DBNull.Value, pKoliAkhir)
        SqlTransObj.SqlCmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(23).Value = IIf(pFlagKoli Is Nothing, DBNull.Value, pFlagKoli)
        SqlTransObj.SqlCmd.Parameters.Add("@pBerat", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(24).Value = IIf(pBerat Is Nothing, DBNull.Value, pBerat)
        SqlTransObj.SqlCmd.Parameters.Add("@pPanjang", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(25).Value = IIf(pPanjang Is Nothing, DBNull.Value, pPanjang)
        SqlTransObj.SqlCmd.Parameters.Add("@pLebar", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(26).Value = IIf(pLebar Is Nothing, DBNull.Value, pLebar)
        SqlTransObj.SqlCmd.Parameters.Add("@pTinggi", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(27).Value = IIf(pTinggi Is Nothing, DBNull.Value, pTinggi)
        SqlTransObj.SqlCmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(28).Value = IIf(pBeratFinal Is Nothing, DBNull.Value, pBeratFinal)
        SqlTransObj.SqlCmd.Parameters.Add("@pAsuransi", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(29).Value = IIf(pAsuransi Is Nothing, DBNull.Value, pAsuransi)
        SqlTransObj.SqlCmd.Parameters.Add("@pNilaiBarang", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(30).Value = IIf(pNilaiBarang Is Nothing, DBNull.Value, pNilaiBarang)
        SqlTransObj.SqlCmd.Parameters.Add("@pBiayaAsuransi", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(31).Value = IIf(pBiayaAsuransi Is Nothing, DBNull.Value, pBiayaAsuransi)
        SqlTransObj.SqlCmd.Parameters.Add("@pBiayaKirimDasar", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(32).Value = IIf(pBiayaKirimDasar Is Nothing, DBNull.Value, pBiayaKirimDasar)
        SqlTransObj.SqlCmd.Parameters.Add("@pPersenDiskon", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(33).Value = IIf(pPersenDiskon Is Nothing, DBNull.Value, pPersenDiskon)
        SqlTransObj.SqlCmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(34).Value = IIf(pDiskon Is Nothing, DBNull.Value, pDiskon)
        SqlTransObj.SqlCmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(35).Value = IIf(pTotalBiayaKirim Is Nothing, DBNull.Value, pTotalBiayaKirim)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(36).Value = IIf(pKodeStatus Is Nothing, DBNull.Value, pKodeStatus)
        SqlTransObj.SqlCmd.Parameters.Add("@pNamaStatus", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(37).Value = IIf(pNamaStatus Is Nothing, DBNull.Value, pNamaStatus)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(38).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
        SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(39).Value = IIf(pNamaAgen Is Nothing, DBNull.Value, pNamaAgen)
        SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(40).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
        SqlTransObj.SqlCmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(41).Value = IIf(pTglSuratJalan Is Nothing, DBNull.Value, pTglSuratJalan)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(42).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
        SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgenPenerima", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(43).Value = IIf(pNamaAgenPenerima Is Nothing, DBNull.Value, pNamaAgenPenerima)
        SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(44).Value = IIf(pNoKonfirmasiKenek Is Nothing, DBNull.Value, pNoKonfirmasiKenek)
        SqlTransObj.SqlCmd.Parameters.Add("@pTglKonfirmasiKenek", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(45).Value = IIf(pTglKonfirmasiKenek Is Nothing, DBNull.Value, pTglKonfirmasiKenek)
        SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(46).Value = IIf(pNoKonfirmasiSuratJalan Is Nothing, DBNull.Value, pNoKonfirmasiSuratJalan)
        SqlTransObj.SqlCmd.Parameters.Add("@pTglKonfirmasi", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(47).Value = IIf(pTglKonfirmasi Is Nothing, DBNull.Value, pTglKonfirmasi)
        SqlTransObj.SqlCmd.Parameters.Add("@pTglStatus", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(48).Value = IIf(pTglStatus Is Nothing, DBNull.Value, pTglStatus)
        SqlTransObj.SqlCmd.Parameters.Add("@pLintang", SqlDbType.Float)
        SqlTransObj.SqlCmd.Parameters(49).Value = IIf(pLintang Is Nothing, DBNull.Value, pLintang)
        SqlTransObj.SqlCmd.Parameters.Add("@pBujur", SqlDbType.Float)
        SqlTransObj.SqlCmd.Parameters(50).Value = IIf(pBujur Is Nothing, DBNull.Value, pBujur)
        SqlTransObj.SqlCmd.Parameters.Add("@pCatatanTracking", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(51).Value = IIf(pCatatanTracking Is Nothing, DBNull.Value, pCatatanTracking)
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      ' IsHasResult reports whether the trailing SELECT returned rows. It does not check the
      ' INSERT itself, whose affected-row count is not read.
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      ' SUCCESS is set whenever no exception occurred, even if the read-back found no rows.
      ' Callers wanting the inserted row should check IsHasResult or RowCount.
      Result.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Runs the D template: the select's rows, if any, go to Rows, then the delete is processed when
  ''' the reader is closed. Returns SUCCESS unless an exception is thrown.
  ''' </summary>
  Public Function DeleteByKey() As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FViewTrackingPengirimanPaketD
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FViewTrackingPengirimanPaketD
    End If

    Try
      If SqlTransObj Is Nothing Then
        ' The delete follows the select in the batch. SqlDataReader.Close consumes the remaining
        ' results, so the delete is carried out at the Close below, and any server error it raises
        ' surfaces there and is caught.
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      Result.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Deletes the rows matching Filter, and first captures them in Rows. For example, Filter "[Qty]
  ''' = 0" leaves every row with Qty 0 in Rows and removes them from the table.
  ''' </summary>
  Public Function DeleteFilter(Filter As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      ' The same Filter text is placed in both the select and the delete, so the rows reported are
      ' exactly the rows the delete condition covers at that moment.
      Cmd.CommandText = String.Format(FViewTrackingPengirimanPaketDF, Filter)
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FViewTrackingPengirimanPaketDF, Filter)
    End If

    Try
      If SqlTransObj Is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      ' SUCCESS means no exception occurred, even when nothing matched. Use IsHasResult to tell
      ' whether any row was selected and therefore deleted.
      Result.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Empties the whole table with TRUNCATE TABLE. When run on the shared SqlCmd, it executes inside
  ''' the caller's transaction.
  ''' </summary>
  Public Function Truncate() As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FViewTrackingPengirimanPaketT
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FViewTrackingPengirimanPaketT
    End If

    Try
      If SqlTransObj Is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      ' TRUNCATE yields no rows, so this always clears Rows and returns False. The SUCCESS set
      ' below is therefore the only success signal here.
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      Result.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Loads the selected row into UpdateRow instead of Rows, ready for the caller to change fields
  ''' and then call Update. Rows is cleared and left empty.
  ''' </summary>
  Public Function BeginUpdate() As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FViewTrackingPengirimanPaketSK
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FViewTrackingPengirimanPaketSK
    End If

    Try
      If SqlTransObj Is Nothing Then
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      ' Rows is cleared even though this method never adds to it, so RowCount reads 0 after
      ' BeginUpdate.
      Rows.Clear()
      ' Each record overwrites the same UpdateRow, so when several rows come back the last one
      ' read wins. When none come back, UpdateRow keeps whatever values it already held.
      While Dr.Read()
        ' Ordinals 0, 7, 12, 14, 16, 17, 19, 29, 37, 39, 40, 43, 44, 46 and 51 are read with no
        ' DBNull check, so this code relies on those columns holding values.
        UpdateRow.NoPengiriman = Dr.Item(0)
        ' IIf returns Object: DBNull becomes Nothing in the field, and any other value is assigned
        ' from the reader's boxed value.
        UpdateRow.TglPengiriman = IIf(Dr.IsDBNull(1), Nothing, Dr.Item(1))
        UpdateRow.TipeCustomer = IIf(Dr.IsDBNull(2), Nothing, Dr.Item(2))
        UpdateRow.KodeCustomer = IIf(Dr.IsDBNull(3), Nothing, Dr.Item(3))
        UpdateRow.NamaCustomer = IIf(Dr.IsDBNull(4), Nothing, Dr.Item(4))
        UpdateRow.AlamatCustomer = IIf(Dr.IsDBNull(5), Nothing, Dr.Item(5))
        UpdateRow.TelpCustomer = IIf(Dr.IsDBNull(6), Nothing, Dr.Item(6))
        UpdateRow.PIC = Dr.Item(7)
        UpdateRow.NamaPenerima = IIf(Dr.IsDBNull(8), Nothing, Dr.Item(8))
        UpdateRow.AlamatPenerima = IIf(Dr.IsDBNull(9), Nothing, Dr.Item(9))
        UpdateRow.TelpPenerima = IIf(Dr.IsDBNull(10), Nothing, Dr.Item(10))
        UpdateRow.KodePickup = IIf(Dr.IsDBNull(11), Nothing, Dr.Item(11))
        UpdateRow.PickupPoint = Dr.Item(12)
        UpdateRow.KodeDestinasi = IIf(Dr.IsDBNull(13), Nothing, Dr.Item(13))
        UpdateRow.DestinationPoint = Dr.Item(14)
        UpdateRow.KodeProduk = IIf(Dr.IsDBNull(15), Nothing, Dr.Item(15))
        UpdateRow.NamaProduk = Dr.Item(16)
        UpdateRow.FlagProduk = Dr.Item(17)
        UpdateRow.KodeLayanan = IIf(Dr.IsDBNull(18), Nothing, Dr.Item(18))
        UpdateRow.NamaLayanan = Dr.Item(19)
        UpdateRow.PaketKonten = IIf(Dr.IsDBNull(20), Nothing, Dr.Item(20))
        ' A NULL Qty becomes 0. For example, a row with NULL Qty loads as 0, and a later Update
        ' sends 0 back, so NULL and zero are not distinguished after a round trip.
        If Dr.IsDBNull(21) Then
          UpdateRow.Qty = 0
        Else
          UpdateRow.Qty = Dr.Item(21)
        End If
        If Dr.IsDBNull(22) Then
          UpdateRow.KoliAkhir = 0
        Else
          UpdateRow.KoliAkhir = Dr.Item(22)
        End If
        UpdateRow.FlagKoli = IIf(Dr.IsDBNull(23), Nothing, Dr.Item(23))
        ' Decimal-like columns become Nothing on NULL, and otherwise pass through CDbl. For
        ' example, a stored 2.50 loads as the Double 2.5.
        If Dr.IsDBNull(24) Then
          UpdateRow.Berat = Nothing
        Else
          UpdateRow.Berat = CDbl(Dr.Item(24))
        End If
        If Dr.IsDBNull(25) Then
          UpdateRow.Panjang = Nothing
        Else
          UpdateRow.Panjang = CDbl(Dr.Item(25))
        End If
        If Dr.IsDBNull(26) Then
          UpdateRow.Lebar = Nothing
        Else
          UpdateRow.Lebar = CDbl(Dr.Item(26))
        End If
        If Dr.IsDBNull(27) Then
          UpdateRow.Tinggi = Nothing
        Else
          UpdateRow.Tinggi = CDbl(Dr.Item(27))
        End If
        If Dr.IsDBNull(28) Then
          UpdateRow.BeratFinal = Nothing
        Else
          UpdateRow.BeratFinal = CDbl(Dr.Item(28))
        End If
        UpdateRow.Asuransi = Dr.Item(29)
        If Dr.IsDBNull(30) Then
          UpdateRow.NilaiBarang = Nothing
        Else
          UpdateRow.NilaiBarang = CDbl(Dr.Item(30))
        End If
        If Dr.IsDBNull(31) Then
          UpdateRow.BiayaAsuransi = Nothing
        Else
          UpdateRow.BiayaAsuransi = CDbl(Dr.Item(31))
        End If
        If Dr.IsDBNull(32) Then
          UpdateRow.BiayaKirimDasar = Nothing
        Else
          UpdateRow.BiayaKirimDasar = CDbl(Dr.Item(32))
        End If
        If Dr.IsDBNull(33) Then
          UpdateRow.PersenDiskon = Nothing
        Else
          UpdateRow.PersenDiskon = CDbl(Dr.Item(33))
        End If
        If Dr.IsDBNull(34) Then
          UpdateRow.Diskon = Nothing
        Else
          UpdateRow.Diskon = CDbl(Dr.Item(34))
        End If
        If Dr.IsDBNull(35) Then
          UpdateRow.TotalBiayaKirim = Nothing
        Else
          UpdateRow.TotalBiayaKirim = CDbl(Dr.Item(35))
        End If
        UpdateRow.KodeStatus = IIf(Dr.IsDBNull(36), Nothing, Dr.Item(36))
        UpdateRow.NamaStatus = Dr.Item(37)
        UpdateRow.KodeAgen = IIf(Dr.IsDBNull(38), Nothing, Dr.Item(38))
        UpdateRow.NamaAgen = Dr.Item(39)
        UpdateRow.NoSuratJalan = Dr.Item(40)
        UpdateRow.TglSuratJalan = IIf(Dr.IsDBNull(41), Nothing, Dr.Item(41))
        UpdateRow.KodeAgenPenerima = IIf(Dr.IsDBNull(42), Nothing, Dr.Item(42))
        UpdateRow.NamaAgenPenerima = Dr.Item(43)
        UpdateRow.NoKonfirmasiKenek = Dr.Item(44)
        UpdateRow.TglKonfirmasiKenek = IIf(Dr.IsDBNull(45), Nothing, Dr.Item(45))
        UpdateRow.NoKonfirmasiSuratJalan = Dr.Item(46)
        UpdateRow.TglKonfirmasi = IIf(Dr.IsDBNull(47), Nothing, Dr.Item(47))
        UpdateRow.TglStatus = IIf(Dr.IsDBNull(48), Nothing, Dr.Item(48))
        ' Lintang and Bujur are copied without CDbl, because SQL float already arrives as a
        ' Double.
        If Dr.IsDBNull(49) Then
          UpdateRow.Lintang = Nothing
        Else
          UpdateRow.Lintang = Dr.Item(49)
        End If
        If Dr.IsDBNull(50) Then
          UpdateRow.Bujur = Nothing
        Else
          UpdateRow.Bujur = Dr.Item(50)
        End If
        UpdateRow.CatatanTracking = Dr.Item(51)
      End While
      Dr.Close()
      Dr = Nothing
      ' SUCCESS is set even when no row was read. IsHasResult is never assigned here, so it keeps
      ' the default that the ExecutionResult class gives it.
      Result.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Writes every field of UpdateRow through the U template, then reads the SELECT output into
  ''' Rows. Call BeginUpdate first so UpdateRow holds current values before fields are changed.
  ''' </summary>
  Public Function Update() As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      Cmd.CommandText = FViewTrackingPengirimanPaketU
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = FViewTrackingPengirimanPaketU
    End If

    Try
      If SqlTransObj Is Nothing Then
        ' In own-connection mode, GetDataByKey runs first on its own separate connection. It
        ' replaces Rows and LastExecutionResult, and its result is not checked before the update
        ' proceeds.
        GetDataByKey()
        Cmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
        ' Fields passed without IIf, such as NoPengiriman, PIC, Qty and Berat, are sent as they
        ' are. If one holds Nothing, SqlClient treats that parameter as not supplied, the server
        ' rejects the batch, and the result is FAILED.
        Cmd.Parameters(0).Value = UpdateRow.NoPengiriman
        Cmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
        ' Fields wrapped in IIf map Nothing to DBNull.Value, so clearing such a field in UpdateRow
        ' writes NULL to the column.
        Cmd.Parameters(1).Value = IIf(UpdateRow.TglPengiriman Is Nothing, DBNull.Value, UpdateRow.TglPengiriman)
        Cmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
        Cmd.Parameters(2).Value = IIf(UpdateRow.TipeCustomer Is Nothing, DBNull.Value, UpdateRow.TipeCustomer)
        Cmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
        Cmd.Parameters(3).Value = IIf(UpdateRow.KodeCustomer Is Nothing, DBNull.Value, UpdateRow.KodeCustomer)
        Cmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
        Cmd.Parameters(4).Value = IIf(UpdateRow.NamaCustomer Is Nothing, DBNull.Value, UpdateRow.NamaCustomer)
        Cmd.Parameters.Add("@pAlamatCustomer", SqlDbType.VarChar)
        Cmd.Parameters(5).Value = IIf(UpdateRow.AlamatCustomer Is Nothing, DBNull.Value, UpdateRow.AlamatCustomer)
        Cmd.Parameters.Add("@pTelpCustomer", SqlDbType.VarChar)
        Cmd.Parameters(6).Value = IIf(UpdateRow.TelpCustomer Is Nothing, DBNull.Value, UpdateRow.TelpCustomer)
        Cmd.Parameters.Add("@pPIC", SqlDbType.VarChar)
        Cmd.Parameters(7).Value = UpdateRow.PIC
        Cmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
        Cmd.Parameters(8).Value = IIf(UpdateRow.NamaPenerima Is Nothing, DBNull.Value, UpdateRow.NamaPenerima)
        Cmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
        Cmd.Parameters(9).Value = IIf(UpdateRow.AlamatPenerima Is Nothing, DBNull.Value, UpdateRow.AlamatPenerima)
        Cmd.Parameters.Add("@pTelpPenerima", SqlDbType.VarChar)
        Cmd.Parameters(10).Value = IIf(UpdateRow.TelpPenerima Is Nothing, DBNull.Value, UpdateRow.TelpPenerima)
        Cmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
        Cmd.Parameters(11).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
        Cmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
        Cmd.Parameters(12).Value = UpdateRow.PickupPoint
        Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
        Cmd.Parameters(13).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
        Cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
        Cmd.Parameters(14).Value = UpdateRow.DestinationPoint
        Cmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
        Cmd.Parameters(15).Value = IIf(UpdateRow.KodeProduk Is Nothing, DBNull.Value, UpdateRow.KodeProduk)
        Cmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
        Cmd.Parameters(16).Value = UpdateRow.NamaProduk
        Cmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
        Cmd.Parameters(17).Value = UpdateRow.FlagProduk
        Cmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
        Cmd.Parameters(18).Value = IIf(UpdateRow.KodeLayanan Is Nothing, DBNull.Value, UpdateRow.KodeLayanan)
        Cmd.Parameters.Add("@pNamaLayanan", SqlDbType.VarChar)
        Cmd.Parameters(19).Value = UpdateRow.NamaLayanan
        Cmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
        Cmd.Parameters(20).Value = IIf(UpdateRow.PaketKonten Is Nothing, DBNull.Value, UpdateRow.PaketKonten)
        Cmd.Parameters.Add("@pQty", SqlDbType.Int)
        ' Qty and KoliAkhir are sent directly, so a 0 that BeginUpdate produced from NULL is
        ' written back as 0.
        Cmd.Parameters(21).Value = UpdateRow.Qty
        Cmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
        Cmd.Parameters(22).Value = UpdateRow.KoliAkhir
        Cmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
        Cmd.Parameters(23).Value = IIf(UpdateRow.FlagKoli Is Nothing, DBNull.Value, UpdateRow.FlagKoli)
        Cmd.Parameters.Add("@pBerat", SqlDbType.Decimal)
        Cmd.Parameters(24).Value = UpdateRow.Berat
        Cmd.Parameters.Add("@pPanjang", SqlDbType.Decimal)
        Cmd.Parameters(25).Value = UpdateRow.Panjang
        Cmd.Parameters.Add("@pLebar", SqlDbType.Decimal)
        Cmd.Parameters(26).Value = UpdateRow.Lebar
        Cmd.Parameters.Add("@pTinggi", SqlDbType.Decimal)
        Cmd.Parameters(27).Value = UpdateRow.Tinggi
        Cmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
        Cmd.Parameters(28).Value = UpdateRow.BeratFinal
        Cmd.Parameters.Add("@pAsuransi", SqlDbType.VarChar)
        Cmd.Parameters(29).Value = UpdateRow.Asuransi
        Cmd.Parameters.Add("@pNilaiBarang", SqlDbType.Decimal)
        Cmd.Parameters(30).Value = UpdateRow.NilaiBarang
        Cmd.Parameters.Add("@pBiayaAsuransi", SqlDbType.Decimal)
        Cmd.Parameters(31).Value = UpdateRow.BiayaAsuransi
        Cmd.Parameters.Add("@pBiayaKirimDasar", SqlDbType.Decimal)
        ' Among the decimal fields, only BiayaKirimDasar and TotalBiayaKirim go through IIf to
        ' DBNull. The other decimal fields are passed through directly.
        Cmd.Parameters(32).Value = IIf(UpdateRow.BiayaKirimDasar Is Nothing, DBNull.Value, UpdateRow.BiayaKirimDasar)
        Cmd.Parameters.Add("@pPersenDiskon", SqlDbType.Decimal)
        Cmd.Parameters(33).Value = UpdateRow.PersenDiskon
        Cmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
        Cmd.Parameters(34).Value = UpdateRow.Diskon
        Cmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
        Cmd.Parameters(35).Value = IIf(UpdateRow.TotalBiayaKirim Is Nothing, DBNull.Value, UpdateRow.TotalBiayaKirim)
        Cmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
        Cmd.Parameters(36).Value = IIf(UpdateRow.KodeStatus Is Nothing, DBNull.Value, UpdateRow.KodeStatus)
        Cmd.Parameters.Add("@pNamaStatus", SqlDbType.VarChar)
        Cmd.Parameters(37).Value = UpdateRow.NamaStatus
        Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
        Cmd.Parameters(38).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
        Cmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
        Cmd.Parameters(39).Value = UpdateRow.NamaAgen
        Cmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
        Cmd.Parameters(40).Value = UpdateRow.NoSuratJalan
        Cmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
        Cmd.Parameters(41).Value = IIf(UpdateRow.TglSuratJalan Is Nothing, DBNull.Value, UpdateRow.TglSuratJalan)
        Cmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
        Cmd.Parameters(42).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerima)
        Cmd.Parameters.Add("@pNamaAgenPenerima", SqlDbType.VarChar)
        Cmd.Parameters(43).Value = UpdateRow.NamaAgenPenerima
        Cmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
        Cmd.Parameters(44).Value = UpdateRow.NoKonfirmasiKenek
        Cmd.Parameters.Add("@pTglKonfirmasiKenek", SqlDbType.DateTime)
        Cmd.Parameters(45).Value = IIf(UpdateRow.TglKonfirmasiKenek Is Nothing, DBNull.Value, UpdateRow.TglKonfirmasiKenek)
        Cmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
        Cmd.Parameters(46).Value = UpdateRow.NoKonfirmasiSuratJalan
        Cmd.Parameters.Add("@pTglKonfirmasi", SqlDbType.DateTime)
        Cmd.Parameters(47).Value = IIf(UpdateRow.TglKonfirmasi Is Nothing, DBNull.Value, UpdateRow.TglKonfirmasi)
        Cmd.Parameters.Add("@pTglStatus", SqlDbType.DateTime)
        Cmd.Parameters(48).Value = IIf(UpdateRow.TglStatus Is Nothing, DBNull.Value, UpdateRow.TglStatus)
        Cmd.Parameters.Add("@pLintang", SqlDbType.Float)
        Cmd.Parameters(49).Value = UpdateRow.Lintang
        Cmd.Parameters.Add("@pBujur", SqlDbType.Float)
        Cmd.Parameters(50).Value = UpdateRow.Bujur
        Cmd.Parameters.Add("@pCatatanTracking", SqlDbType.VarChar)
        Cmd.Parameters(51).Value = UpdateRow.CatatanTracking
        ' The private command runs the UPDATE and then the SELECT in one batch. AssignResult reads
        ' the SELECT, which replaces the rows GetDataByKey loaded just before.
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        ' The transaction branch does not call GetDataByKey. It clears the shared command's
        ' parameters and rebuilds the same 52 in the same order as the private branch.
        SqlTransObj.SqlCmd.Parameters.Clear()
        SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(0).Value = UpdateRow.NoPengiriman
        SqlTransObj.SqlCmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(1).Value = IIf(UpdateRow.TglPengiriman Is Nothing, DBNull.Value, UpdateRow.TglPengiriman)
        SqlTransObj.SqlCmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.TipeCustomer Is Nothing, DBNull.Value, UpdateRow.TipeCustomer)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.KodeCustomer Is Nothing, DBNull.Value, UpdateRow.KodeCustomer)
        SqlTransObj.SqlCmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.NamaCustomer Is Nothing, DBNull.Value, UpdateRow.NamaCustomer)
        SqlTransObj.SqlCmd.Parameters.Add("@pAlamatCustomer", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.AlamatCustomer Is Nothing, DBNull.Value, UpdateRow.AlamatCustomer)
        SqlTransObj.SqlCmd.Parameters.Add("@pTelpCustomer", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.TelpCustomer Is Nothing, DBNull.Value, UpdateRow.TelpCustomer)
        SqlTransObj.SqlCmd.Parameters.Add("@pPIC", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(7).Value = UpdateRow.PIC
        SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.NamaPenerima Is Nothing, DBNull.Value, UpdateRow.NamaPenerima)
        SqlTransObj.SqlCmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.AlamatPenerima Is Nothing, DBNull.Value, UpdateRow.AlamatPenerima)
        SqlTransObj.SqlCmd.Parameters.Add("@pTelpPenerima", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.TelpPenerima Is Nothing, DBNull.Value, UpdateRow.TelpPenerima)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.KodePickup Is Nothing, DBNull.Value, UpdateRow.KodePickup)
        SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(12).Value = UpdateRow.PickupPoint
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
        SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(14).Value = UpdateRow.DestinationPoint
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(15).Value = IIf(UpdateRow.KodeProduk Is Nothing, DBNull.Value, UpdateRow.KodeProduk)
        SqlTransObj.SqlCmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(16).Value = UpdateRow.NamaProduk
        SqlTransObj.SqlCmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(17).Value = UpdateRow.FlagProduk
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(18).Value = IIf(UpdateRow.KodeLayanan Is Nothing, DBNull.Value, UpdateRow.KodeLayanan)
        SqlTransObj.SqlCmd.Parameters.Add("@pNamaLayanan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(19).Value = UpdateRow.NamaLayanan
        SqlTransObj.SqlCmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(20).Value = IIf(UpdateRow.PaketKonten Is Nothing, DBNull.Value, UpdateRow.PaketKonten)
        SqlTransObj.SqlCmd.Parameters.Add("@pQty", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(21).Value = UpdateRow.Qty
        SqlTransObj.SqlCmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
        SqlTransObj.SqlCmd.Parameters(22).Value = UpdateRow.KoliAkhir
        SqlTransObj.SqlCmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(23).Value = IIf(UpdateRow.FlagKoli Is Nothing, DBNull.Value, UpdateRow.FlagKoli)
        SqlTransObj.SqlCmd.Parameters.Add("@pBerat", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(24).Value = UpdateRow.Berat
        SqlTransObj.SqlCmd.Parameters.Add("@pPanjang", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(25).Value = UpdateRow.Panjang
        SqlTransObj.SqlCmd.Parameters.Add("@pLebar", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(26).Value = UpdateRow.Lebar
        SqlTransObj.SqlCmd.Parameters.Add("@pTinggi", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(27).Value = UpdateRow.Tinggi
        SqlTransObj.SqlCmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(28).Value = UpdateRow.BeratFinal
        SqlTransObj.SqlCmd.Parameters.Add("@pAsuransi", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(29).Value = UpdateRow.Asuransi
        SqlTransObj.SqlCmd.Parameters.Add("@pNilaiBarang", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(30).Value = UpdateRow.NilaiBarang
        SqlTransObj.SqlCmd.Parameters.Add("@pBiayaAsuransi", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(31).Value = UpdateRow.BiayaAsuransi
        SqlTransObj.SqlCmd.Parameters.Add("@pBiayaKirimDasar", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(32).Value = IIf(UpdateRow.BiayaKirimDasar Is Nothing, DBNull.Value, UpdateRow.BiayaKirimDasar)
        SqlTransObj.SqlCmd.Parameters.Add("@pPersenDiskon", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(33).Value = UpdateRow.PersenDiskon
        SqlTransObj.SqlCmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(34).Value = UpdateRow.Diskon
        SqlTransObj.SqlCmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
        SqlTransObj.SqlCmd.Parameters(35).Value = IIf(UpdateRow.TotalBiayaKirim Is Nothing, DBNull.Value, UpdateRow.TotalBiayaKirim)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(36).Value = IIf(UpdateRow.KodeStatus Is Nothing, DBNull.Value, UpdateRow.KodeStatus)
        SqlTransObj.SqlCmd.Parameters.Add("@pNamaStatus", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(37).Value = UpdateRow.NamaStatus
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(38).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
        SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgen", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(39).Value = UpdateRow.NamaAgen
        SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(40).Value = UpdateRow.NoSuratJalan
        SqlTransObj.SqlCmd.Parameters.Add("@pTglSuratJalan", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(41).Value = IIf(UpdateRow.TglSuratJalan Is Nothing, DBNull.Value, UpdateRow.TglSuratJalan)
        SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(42).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerima)
        SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgenPenerima", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(43).Value = UpdateRow.NamaAgenPenerima
        SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(44).Value = UpdateRow.NoKonfirmasiKenek
        SqlTransObj.SqlCmd.Parameters.Add("@pTglKonfirmasiKenek", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(45).Value = IIf(UpdateRow.TglKonfirmasiKenek Is Nothing, DBNull.Value, UpdateRow.TglKonfirmasiKenek)
        SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(46).Value = UpdateRow.NoKonfirmasiSuratJalan
        SqlTransObj.SqlCmd.Parameters.Add("@pTglKonfirmasi", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(47).Value = IIf(UpdateRow.TglKonfirmasi Is Nothing, DBNull.Value, UpdateRow.TglKonfirmasi)
        SqlTransObj.SqlCmd.Parameters.Add("@pTglStatus", SqlDbType.DateTime)
        SqlTransObj.SqlCmd.Parameters(48).Value = IIf(UpdateRow.TglStatus Is Nothing, DBNull.Value, UpdateRow.TglStatus)
        SqlTransObj.SqlCmd.Parameters.Add("@pLintang", SqlDbType.Float)
        SqlTransObj.SqlCmd.Parameters(49).Value = UpdateRow.Lintang
        SqlTransObj.SqlCmd.Parameters.Add("@pBujur", SqlDbType.Float)
        SqlTransObj.SqlCmd.Parameters(50).Value = UpdateRow.Bujur
        SqlTransObj.SqlCmd.Parameters.Add("@pCatatanTracking", SqlDbType.VarChar)
        SqlTransObj.SqlCmd.Parameters(51).Value = UpdateRow.CatatanTracking
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      ' SUCCESS means no exception occurred. The number of rows the UPDATE changed is not read, so
      ' an update touching no rows still reports SUCCESS.
      Result.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Applies SetValues to the rows matching Filter in one batch, after selecting those rows into
  ''' Rows. Both strings are inserted as raw SQL, and a blank one makes the batch invalid, which is
  ''' reported as FAILED.
  ''' </summary>
  Public Function UpdateFilter(Filter As String, SetValues As String) As ExecutionResult
    Dim Result As New ExecutionResult
    Dim Cmd As SqlCommand = Nothing
    Dim Dr As SqlDataReader = Nothing

    If SqlTransObj Is Nothing Then
      Cmd = New SqlCommand
      Cmd.Connection = New SqlConnection(ConnectionString)
      Cmd.CommandType = CommandType.Text
      Cmd.CommandTimeout = Common.CommandTimeout
      ' Filter goes into {0} (used twice) and SetValues into {1}. Swapping the two arguments would
      ' put the SET text into the WHERE clauses.
      Cmd.CommandText = String.Format(FViewTrackingPengirimanPaketUF, Filter, SetValues)
      Cmd.Connection.Open()
    Else
      SqlTransObj.SqlCmd.CommandType = CommandType.Text
      SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
      SqlTransObj.SqlCmd.CommandText = String.Format(FViewTrackingPengirimanPaketUF, Filter, SetValues)
    End If

    Try
      If SqlTransObj Is Nothing Then
        ' The select result set is read first. The UPDATE that follows it in the batch is
        ' processed when the reader is closed.
        Dr = Cmd.ExecuteReader(CommandBehaviour)
      Else
        SqlTransObj.SqlCmd.Parameters.Clear()
        Dr = SqlTransObj.SqlCmd.ExecuteReader()
      End If
      Result.IsHasResult = AssignResult(Dr)
      Dr.Close()
      Dr = Nothing
      Result.Result = RESULTTYPE.SUCCESS
    Catch ex As Exception
      If Dr IsNot Nothing Then Dr.Close()
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    If SqlTransObj Is Nothing Then
      Cmd.Connection.Close()
      Cmd.Dispose()
    End If

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Copies every staged InsertRow into the table with SqlBulkCopy in one write. Unlike the other
  ''' methods, the connection opens inside the Try, so even a connection failure is returned as
  ''' FAILED.
  ''' </summary>
  Public Function BulkInsert() As ExecutionResult
    Dim Result As New ExecutionResult
    Try
      Dim Dt As New DataTable("ViewTrackingPengirimanPaket")
      ' Columns added by name only default to String, so the staged values are held as text, and
      ' SqlBulkCopy converts them to the destination column types.
      Dt.Columns.Add("NoPengiriman")
      Dt.Columns.Add("TglPengiriman")
      Dt.Columns.Add("TipeCustomer")
      Dt.Columns.Add("KodeCustomer")
      Dt.Columns.Add("NamaCustomer")
      Dt.Columns.Add("AlamatCustomer")
      Dt.Columns.Add("TelpCustomer")
      Dt.Columns.Add("PIC")
      Dt.Columns.Add("NamaPenerima")
      Dt.Columns.Add("AlamatPenerima")
      Dt.Columns.Add("TelpPenerima")
      Dt.Columns.Add("KodePickup")
      Dt.Columns.Add("PickupPoint")
      Dt.Columns.Add("KodeDestinasi")
      Dt.Columns.Add("DestinationPoint")
      Dt.Columns.Add("KodeProduk")
      Dt.Columns.Add("NamaProduk")
      Dt.Columns.Add("FlagProduk")
      Dt.Columns.Add("KodeLayanan")
      Dt.Columns.Add("NamaLayanan")
      Dt.Columns.Add("PaketKonten")
      Dt.Columns.Add("Qty")
      Dt.Columns.Add("KoliAkhir")
      Dt.Columns.Add("FlagKoli")
      Dt.Columns.Add("Berat")
      Dt.Columns.Add("Panjang")
      Dt.Columns.Add("Lebar")
      Dt.Columns.Add("Tinggi")
      Dt.Columns.Add("BeratFinal")
      Dt.Columns.Add("Asuransi")
      Dt.Columns.Add("NilaiBarang")
      Dt.Columns.Add("BiayaAsuransi")
      Dt.Columns.Add("BiayaKirimDasar")
      Dt.Columns.Add("PersenDiskon")
      Dt.Columns.Add("Diskon")
      Dt.Columns.Add("TotalBiayaKirim")
      Dt.Columns.Add("KodeStatus")
      Dt.Columns.Add("NamaStatus")
      Dt.Columns.Add("KodeAgen")
      Dt.Columns.Add("NamaAgen")
      Dt.Columns.Add("NoSuratJalan")
      Dt.Columns.Add("TglSuratJalan")
      Dt.Columns.Add("KodeAgenPenerima")
      Dt.Columns.Add("NamaAgenPenerima")
      Dt.Columns.Add("NoKonfirmasiKenek")
      Dt.Columns.Add("TglKonfirmasiKenek")
      Dt.Columns.Add("NoKonfirmasiSuratJalan")
      Dt.Columns.Add("TglKonfirmasi")
      Dt.Columns.Add("TglStatus")
      Dt.Columns.Add("Lintang")
      Dt.Columns.Add("Bujur")
      Dt.Columns.Add("CatatanTracking")
      ' RowArray supplies each row's values. Their count and order must match the 52 columns
      ' above. An empty InsertRow adds no rows, so the write sends nothing and still reports
      ' SUCCESS.
      For Each Row As ViewTrackingPengirimanPaketRow In InsertRow
        Dt.Rows.Add(Row.RowArray)
      Next

      If SqlTransObj Is Nothing Then
        Using SqlCon As New SqlConnection(ConnectionString)
          SqlCon.Open()
          ' No column mappings are set, so SqlBulkCopy maps by ordinal. The column order above
          ' must therefore match the destination table's column order.
          Using SqlBulk As New SqlBulkCopy(SqlCon)
            SqlBulk.DestinationTableName = "ViewTrackingPengirimanPaket"
            SqlBulk.WriteToServer(Dt)
          End Using
          Dt.Dispose()
          Result.Result = RESULTTYPE.SUCCESS
        End Using
      Else
        ' Using the caller's SqlCon and SqlTrn makes the bulk rows part of the open transaction,
        ' so they are committed or rolled back with it.
        Using SqlBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
          SqlBulk.DestinationTableName = "ViewTrackingPengirimanPaket"
          SqlBulk.WriteToServer(Dt)
        End Using
        Dt.Dispose()
        Result.Result = RESULTTYPE.SUCCESS
      End If
      ' Reached only after WriteToServer succeeded. On failure, control jumps to the Catch and the
      ' staged rows are kept.
      InsertRow.Clear()
    Catch ex As Exception
      Result.MessageException = ex.Message
      Result.Result = RESULTTYPE.FAILED
    End Try

    LastExecutionResult = Result
    Return Result
  End Function

  ''' <summary>
  ''' Returns True when GetDataByKey finds at least one row. The call also replaces Rows and
  ''' LastExecutionResult. A FAILED select is caught inside GetDataByKey and yields False.
  ''' </summary>
  Public Function IsKeyAvailable() As Boolean
    Dim Result As Boolean
    Try
      If GetDataByKey.IsHasResult Then
        Result = True
      Else
        Result = False
      End If
    Catch ex As Exception
      ' Only exceptions that escape GetDataByKey reach this point, such as a failure to open the
      ' connection, which happens outside its Try. They are rethrown unchanged.
      Throw
    End Try
    Return Result
  End Function

  ''' <summary>
  ''' Converts every record of the reader's current result set into a new row object appended to
  ''' Rows, after first clearing Rows. The caller still owns the reader and must close it.
  ''' </summary>
  Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
    Rows.Clear()
    ' Read advances through the current result set only. Statements after it in the same batch,
    ' such as the delete or update halves of the filter templates, are processed later when the
    ' reader closes.
    While Dr.Read()
      Dim Row As New ViewTrackingPengirimanPaketRow
      ' Columns are read by ordinal, following the SELECT column order. A template whose column
      ' list changed would silently put values into the wrong fields.
      Row.NoPengiriman = Dr.Item(0)
      Row.TglPengiriman = IIf(Dr.IsDBNull(1), Nothing, Dr.Item(1))
      Row.TipeCustomer = IIf(Dr.IsDBNull(2), Nothing, Dr.Item(2))
      Row.KodeCustomer = IIf(Dr.IsDBNull(3), Nothing, Dr.Item(3))
      Row.NamaCustomer = IIf(Dr.IsDBNull(4), Nothing, Dr.Item(4))
      Row.AlamatCustomer = IIf(Dr.IsDBNull(5), Nothing, Dr.Item(5))
      Row.TelpCustomer = IIf(Dr.IsDBNull(6), Nothing, Dr.Item(6))
      Row.PIC = Dr.Item(7)
      Row.NamaPenerima = IIf(Dr.IsDBNull(8), Nothing, Dr.Item(8))
      Row.AlamatPenerima = IIf(Dr.IsDBNull(9), Nothing, Dr.Item(9))
      Row.TelpPenerima = IIf(Dr.IsDBNull(10), Nothing, Dr.Item(10))
      Row.KodePickup = IIf(Dr.IsDBNull(11), Nothing, Dr.Item(11))
      Row.PickupPoint = Dr.Item(12)
      Row.KodeDestinasi = IIf(Dr.IsDBNull(13), Nothing, Dr.Item(13))
      Row.DestinationPoint = Dr.Item(14)
      Row.KodeProduk = IIf(Dr.IsDBNull(15), Nothing, Dr.Item(15))
      Row.NamaProduk = Dr.Item(16)
      Row.FlagProduk = Dr.Item(17)
      Row.KodeLayanan = IIf(Dr.IsDBNull(18), Nothing, Dr.Item(18))
      Row.NamaLayanan = Dr.Item(19)
      Row.PaketKonten = IIf(Dr.IsDBNull(20), Nothing, Dr.Item(20))
      ' A NULL in Qty or KoliAkhir becomes 0, so a caller cannot tell a stored NULL from a stored
      ' zero.
      If Dr.IsDBNull(21) Then
        Row.Qty = 0
      Else
        Row.Qty = Dr.Item(21)
      End If
      If Dr.IsDBNull(22) Then
        Row.KoliAkhir = 0
      Else
        Row.KoliAkhir = Dr.Item(22)
      End If
      Row.FlagKoli = IIf(Dr.IsDBNull(23), Nothing, Dr.Item(23))
      ' Decimal-like columns convert through CDbl. For example, a NilaiBarang of 150000.00 becomes
      ' the Double 150000, and NULL becomes Nothing.
      If Dr.IsDBNull(24) Then
        Row.Berat = Nothing
      Else
        Row.Berat = CDbl(Dr.Item(24))
      End If
      If Dr.IsDBNull(25) Then
        Row.Panjang = Nothing
      Else
        Row.Panjang = CDbl(Dr.Item(25))
      End If
      If Dr.IsDBNull(26) Then
        Row.Lebar = Nothing
      Else
        Row.Lebar = CDbl(Dr.Item(26))
      End If
      If Dr.IsDBNull(27) Then
        Row.Tinggi = Nothing
      Else
        Row.Tinggi = CDbl(Dr.Item(27))
      End If
      If Dr.IsDBNull(28) Then
        Row.BeratFinal = Nothing
      Else
        Row.BeratFinal = CDbl(Dr.Item(28))
      End If
      Row.Asuransi = Dr.Item(29)
      If Dr.IsDBNull(30) Then
        Row.NilaiBarang = Nothing
      Else
        Row.NilaiBarang = CDbl(Dr.Item(30))
      End If
      If Dr.IsDBNull(31) Then
        Row.BiayaAsuransi = Nothing
      Else
        Row.BiayaAsuransi = CDbl(Dr.Item(31))
      End If
      If Dr.IsDBNull(32) Then
        Row.BiayaKirimDasar = Nothing
      Else
        Row.BiayaKirimDasar = CDbl(Dr.Item(32))
      End If
      If Dr.IsDBNull(33) Then
        Row.PersenDiskon = Nothing
      Else
        Row.PersenDiskon = CDbl(Dr.Item(33))
      End If
      If Dr.IsDBNull(34) Then
        Row.Diskon = Nothing
      Else
        Row.Diskon = CDbl(Dr.Item(34))
      End If
      If Dr.IsDBNull(35) Then
        Row.TotalBiayaKirim = Nothing
      Else
        Row.TotalBiayaKirim = CDbl(Dr.Item(35))
      End If
      Row.KodeStatus = IIf(Dr.IsDBNull(36), Nothing, Dr.Item(36))
      Row.NamaStatus = Dr.Item(37)
      Row.KodeAgen = IIf(Dr.IsDBNull(38), Nothing, Dr.Item(38))
      Row.NamaAgen = Dr.Item(39)
      Row.NoSuratJalan = Dr.Item(40)
      Row.TglSuratJalan = IIf(Dr.IsDBNull(41), Nothing, Dr.Item(41))
      Row.KodeAgenPenerima = IIf(Dr.IsDBNull(42), Nothing, Dr.Item(42))
      Row.NamaAgenPenerima = Dr.Item(43)
      Row.NoKonfirmasiKenek = Dr.Item(44)
      Row.TglKonfirmasiKenek = IIf(Dr.IsDBNull(45), Nothing, Dr.Item(45))
      Row.NoKonfirmasiSuratJalan = Dr.Item(46)
      Row.TglKonfirmasi = IIf(Dr.IsDBNull(47), Nothing, Dr.Item(47))
      Row.TglStatus = IIf(Dr.IsDBNull(48), Nothing, Dr.Item(48))
      ' Float coordinates are copied as the reader returns them, and only NULL is replaced by
      ' Nothing.
      If Dr.IsDBNull(49) Then
        Row.Lintang = Nothing
      Else
        Row.Lintang = Dr.Item(49)
      End If
      If Dr.IsDBNull(50) Then
        Row.Bujur = Nothing
      Else
        Row.Bujur = Dr.Item(50)
      End If
      Row.CatatanTracking = Dr.Item(51)
      ' Each record gets a new row object. Unlike BeginUpdate, no instance is shared, so three
      ' records give three separate entries.
      Rows.Add(Row)
    End While
    Dim Result As Boolean
    ' True exactly when at least one record was read. Callers use this as IsHasResult, and
    ' GetData-style methods also derive EMPTY or SUCCESS from the same count.
    If Rows.Count > 0 Then
      Result = True
    Else
      Result = False
    End If
    Return Result
  End Function

End Class
