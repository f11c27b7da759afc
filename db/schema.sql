-- RensaTix database schema for the SQLite stand-in of SQL Server.
-- Load into a new file:  sqlite3 file.db < db/schema.sql
--
-- One CREATE TABLE per table that a data-access class in src/ names (columns in the order of
-- the class's SELECT list), then the tables that only views need, then the views.
-- Declared types are SQL Server type names so that the stand-in can type values by them:
-- datetime (Date), int (Integer), decimal(18,2) (Decimal), float (Double), varchar(n) (String).
-- varchar columns are COLLATE NOCASE, like SQL Server's default case-insensitive collation.
-- Identity columns (INSERT ...; SELECT ... WHERE [key] = SCOPE_IDENTITY()) are INTEGER PRIMARY KEY.
-- Primary keys are the columns of the class's GetDataByKey.
-- Administration_PriceListRetail.FlagPrice is Boolean in its Row class but bound as VarChar:
-- varchar(5) ('True'/'False').

-- Administration_Agent.vb (key KodeAgen)
CREATE TABLE [Administration_Agent] (
    [KodeAgen] varchar(255) COLLATE NOCASE,
    [NamaAgen] varchar(255) COLLATE NOCASE,
    [LokasiAgen] varchar(255) COLLATE NOCASE,
    [PenanggungJawab] varchar(255) COLLATE NOCASE,
    [NoTlp] varchar(255) COLLATE NOCASE,
    [TglBerlakuSertifikat] datetime,
    [TglBerakhirSertifikat] datetime,
    [FotoSertifikat] varchar(8000) COLLATE NOCASE,
    [WarnaBangku] varchar(255) COLLATE NOCASE,
    [KodePickup] varchar(255) COLLATE NOCASE,
    [Komisi] decimal(18,2),
    [HandlingPassenger] int,
    [PrefixCode] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    [PengirimanPaket] varchar(255) COLLATE NOCASE,
    [PenerimaanPaket] varchar(255) COLLATE NOCASE,
    [PersenPengirimanPaket] decimal(18,2),
    [PersenPenerimaanPaket] decimal(18,2),
    [KodeDestinasi] varchar(255) COLLATE NOCASE,
    [PenjualanTiket] varchar(255) COLLATE NOCASE,
    [Divisi] varchar(255) COLLATE NOCASE,
    [Wilayah] varchar(255) COLLATE NOCASE,
    [OtherFee] decimal(18,2),
    [FoodFee] varchar(255) COLLATE NOCASE,
    [AgentFee] decimal(18,2),
    PRIMARY KEY ([KodeAgen])
);

-- Administration_AgentFee.vb (key KodeAgen, TipeBusHelper)
CREATE TABLE [Administration_AgentFee] (
    [KodeAgen] varchar(255) COLLATE NOCASE,
    [TipeBusHelper] varchar(255) COLLATE NOCASE,
    [Komisi] decimal(18,2),
    [PotonganMakanan] varchar(255) COLLATE NOCASE,
    [Sales] decimal(18,2),
    PRIMARY KEY ([KodeAgen], [TipeBusHelper])
);

-- Administration_AgentRoute.vb (key KodeAgen, KodeRute)
CREATE TABLE [Administration_AgentRoute] (
    [KodeAgen] varchar(255) COLLATE NOCASE,
    [KodeRute] varchar(255) COLLATE NOCASE,
    PRIMARY KEY ([KodeAgen], [KodeRute])
);

-- Administration_Bus.vb (key KodeBus)
CREATE TABLE [Administration_Bus] (
    [KodeBus] varchar(255) COLLATE NOCASE,
    [KodeTipeBus] varchar(255) COLLATE NOCASE,
    [NoPlatKendaraan] varchar(255) COLLATE NOCASE,
    [TanggalBeli] datetime,
    [KapasitasPenumpang] int,
    [KapasitasBagasi] int,
    [Merk] varchar(255) COLLATE NOCASE,
    [HakKepemilikan] varchar(255) COLLATE NOCASE,
    [TanggalSTNK] datetime,
    [Status] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    [KilometerAkhir] int,
    [NamaPT] varchar(255) COLLATE NOCASE,
    [BiayaPerjalananTambahan] int,
    [KomisiKenek] int,
    [SkemaBiayaPerjalanan] varchar(255) COLLATE NOCASE,
    [PPDitambah] int,
    [TipeBus] varchar(255) COLLATE NOCASE,
    PRIMARY KEY ([KodeBus])
);

-- Administration_City.vb (key KodeKota)
CREATE TABLE [Administration_City] (
    [KodeKota] varchar(255) COLLATE NOCASE,
    [NamaKota] varchar(255) COLLATE NOCASE,
    [Region] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeKota])
);

-- Administration_Customer.vb (key NoHP)
CREATE TABLE [Administration_Customer] (
    [NoKTP] varchar(255) COLLATE NOCASE,
    [NamaPenumpang] varchar(255) COLLATE NOCASE,
    [NoHP] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([NoHP])
);

-- Administration_CustomerB2B.vb (key KodeCustomer)
CREATE TABLE [Administration_CustomerB2B] (
    [KodeCustomer] varchar(255) COLLATE NOCASE,
    [Nama] varchar(255) COLLATE NOCASE,
    [Alamat] varchar(8000) COLLATE NOCASE,
    [Telp] varchar(255) COLLATE NOCASE,
    [Email] varchar(255) COLLATE NOCASE,
    [KodeAgen] varchar(255) COLLATE NOCASE,
    [Tag] varchar(255) COLLATE NOCASE,
    [Status] varchar(255) COLLATE NOCASE,
    [PIC] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeCustomer])
);

-- Administration_DestinationPoint.vb (key KodeDestinasi)
CREATE TABLE [Administration_DestinationPoint] (
    [KodeDestinasi] varchar(255) COLLATE NOCASE,
    [DestinationPoint] varchar(255) COLLATE NOCASE,
    [AlamatDestinationPoint] varchar(8000) COLLATE NOCASE,
    [DetailKontak] varchar(255) COLLATE NOCASE,
    [NamaPIC] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeDestinasi])
);

-- Administration_Diskon.vb (key Id, identity Id)
CREATE TABLE [Administration_Diskon] (
    [Id] INTEGER PRIMARY KEY,
    [PersentaseDiskon] decimal(18,2),
    [TglMulai] datetime,
    [TglAkhir] datetime,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime
);

-- Administration_DiskonSpesial.vb (key Id, identity Id)
CREATE TABLE [Administration_DiskonSpesial] (
    [Id] INTEGER PRIMARY KEY,
    [KodeAgen] varchar(255) COLLATE NOCASE,
    [PersentaseDiskon] decimal(18,2),
    [TglMulai] datetime,
    [TglAkhir] datetime,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime
);

-- Administration_Employee.vb (key KodeKaryawan)
CREATE TABLE [Administration_Employee] (
    [KodeKaryawan] varchar(255) COLLATE NOCASE,
    [TipeKaryawan] varchar(255) COLLATE NOCASE,
    [Nama] varchar(255) COLLATE NOCASE,
    [NoKTP] varchar(255) COLLATE NOCASE,
    [TanggalLahir] datetime,
    [JenisKelamin] varchar(255) COLLATE NOCASE,
    [NoTlp] varchar(255) COLLATE NOCASE,
    [NoHP] varchar(255) COLLATE NOCASE,
    [Alamat] varchar(8000) COLLATE NOCASE,
    [Kota] varchar(255) COLLATE NOCASE,
    [KodePos] varchar(255) COLLATE NOCASE,
    [Email] varchar(255) COLLATE NOCASE,
    [Foto] varchar(8000) COLLATE NOCASE,
    [Status] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    [KodeLokasi] varchar(255) COLLATE NOCASE,
    PRIMARY KEY ([KodeKaryawan])
);

-- Administration_MenuMakanan.vb (key KodeMenuId, identity KodeMenuId)
CREATE TABLE [Administration_MenuMakanan] (
    [KodeMenuId] INTEGER PRIMARY KEY,
    [KodeRestoran] varchar(255) COLLATE NOCASE,
    [KodeTipeBus] varchar(255) COLLATE NOCASE,
    [JudulMenu] varchar(255) COLLATE NOCASE,
    [DetailMenu] varchar(8000) COLLATE NOCASE,
    [Status] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime
);

-- Administration_Payment.vb (key PaymentCode)
CREATE TABLE [Administration_Payment] (
    [PaymentCode] varchar(255) COLLATE NOCASE,
    [PaymentDesc] varchar(255) COLLATE NOCASE,
    [PaymentVendor] varchar(255) COLLATE NOCASE,
    [PaymentBank] varchar(255) COLLATE NOCASE,
    [PaymentHtml] varchar(8000) COLLATE NOCASE,
    [Active] varchar(255) COLLATE NOCASE,
    [VACode] varchar(255) COLLATE NOCASE,
    [VAStartNumber] varchar(255) COLLATE NOCASE,
    [VAEndNumber] varchar(255) COLLATE NOCASE,
    PRIMARY KEY ([PaymentCode])
);

-- Administration_PickupPoint.vb (key KodePickup)
CREATE TABLE [Administration_PickupPoint] (
    [KodePickup] varchar(255) COLLATE NOCASE,
    [PickupPoint] varchar(255) COLLATE NOCASE,
    [AlamatPickupPoint] varchar(8000) COLLATE NOCASE,
    [DetailKontak] varchar(255) COLLATE NOCASE,
    [NamaPIC] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    [TargetPenumpang] int,
    [TargetOccRate] decimal(18,2),
    [HandlerFee] varchar(255) COLLATE NOCASE,
    PRIMARY KEY ([KodePickup])
);

-- Administration_PriceListB2B.vb (key Id, identity Id)
CREATE TABLE [Administration_PriceListB2B] (
    [Id] INTEGER PRIMARY KEY,
    [KodePickup] varchar(255) COLLATE NOCASE,
    [KodeDestinasi] varchar(255) COLLATE NOCASE,
    [KodeLayanan] varchar(255) COLLATE NOCASE,
    [KodeCustomer] varchar(255) COLLATE NOCASE,
    [HargaPerKoli] decimal(18,2),
    [MaxKgPerKoli] decimal(18,2),
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime
);

-- Administration_PriceListPengirimanMotor.vb (key Id, identity Id)
CREATE TABLE [Administration_PriceListPengirimanMotor] (
    [Id] INTEGER PRIMARY KEY,
    [KodePickup] varchar(255) COLLATE NOCASE,
    [KodeDestinasi] varchar(255) COLLATE NOCASE,
    [KodeProduk] varchar(255) COLLATE NOCASE,
    [KodeLayanan] varchar(255) COLLATE NOCASE,
    [HargaPengiriman] decimal(18,2),
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime
);

-- Administration_PriceListRetail.vb (key Id, identity Id)
CREATE TABLE [Administration_PriceListRetail] (
    [Id] INTEGER PRIMARY KEY,
    [KodePickup] varchar(255) COLLATE NOCASE,
    [KodeDestinasi] varchar(255) COLLATE NOCASE,
    [KodeProduk] varchar(255) COLLATE NOCASE,
    [KodeLayanan] varchar(255) COLLATE NOCASE,
    [BeratMin] decimal(18,2),
    [BeratMax] decimal(18,2),
    [TarifMinDokumen] decimal(18,2),
    [HargaPerKg] decimal(18,2),
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    [HargaPer5Kg] decimal(18,2),
    [FlagPrice] varchar(5)
);

-- Administration_Produk.vb (key KodeProduk)
CREATE TABLE [Administration_Produk] (
    [KodeProduk] varchar(255) COLLATE NOCASE,
    [NamaProduk] varchar(255) COLLATE NOCASE,
    [Flag] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeProduk])
);

-- Administration_RuteLayanan.vb (key KodeRute)
CREATE TABLE [Administration_RuteLayanan] (
    [KodeRute] varchar(255) COLLATE NOCASE,
    [KodeTipeBus] varchar(255) COLLATE NOCASE,
    [Origin] varchar(255) COLLATE NOCASE,
    [Destination] varchar(255) COLLATE NOCASE,
    [HargaRekomendasi] decimal(18,2),
    [PotonganHarga] decimal(18,2),
    [Catatan] varchar(8000) COLLATE NOCASE,
    [Catatan2] varchar(8000) COLLATE NOCASE,
    [LamaPerjalanan] datetime,
    [UangMakan] decimal(18,2),
    [UangBekal] decimal(18,2),
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    [ShortTrip] varchar(255) COLLATE NOCASE,
    PRIMARY KEY ([KodeRute])
);

-- Administration_RuteLayanan_Destination.vb (key KodeRuteDestinasi)
CREATE TABLE [Administration_RuteLayanan_Destination] (
    [KodeRuteDestinasi] varchar(255) COLLATE NOCASE,
    [KodeRute] varchar(255) COLLATE NOCASE,
    [KodeDestinasi] varchar(255) COLLATE NOCASE,
    [NoUrutan] int,
    [PotonganHarga] decimal(18,2),
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    [OpenAPI] varchar(255) COLLATE NOCASE,
    PRIMARY KEY ([KodeRuteDestinasi])
);

-- Administration_RuteLayanan_Pickup.vb (key KodeRutePickup)
CREATE TABLE [Administration_RuteLayanan_Pickup] (
    [KodeRutePickup] varchar(255) COLLATE NOCASE,
    [KodeRute] varchar(255) COLLATE NOCASE,
    [KodePickup] varchar(255) COLLATE NOCASE,
    [NoUrutan] int,
    [PotonganHarga] decimal(18,2),
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    [OpenAPI] varchar(255) COLLATE NOCASE,
    PRIMARY KEY ([KodeRutePickup])
);

-- Administration_Status.vb (key KodeStatus)
CREATE TABLE [Administration_Status] (
    [KodeStatus] varchar(255) COLLATE NOCASE,
    [NamaStatus] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeStatus])
);

-- Helper_KodeBangkuBus.vb (key KodeTipeBus)
CREATE TABLE [Helper_KodeBangkuBus] (
    [KodeTipeBus] varchar(255) COLLATE NOCASE,
    [KodeBangku] varchar(255) COLLATE NOCASE,
    PRIMARY KEY ([KodeTipeBus])
);

-- Helper_NoBangkuBus.vb (key KodeTipeBus, NoUrut; the class has no by-key SELECT)
CREATE TABLE [Helper_NoBangkuBus] (
    [NoUrut] int,
    [KodeTipeBus] varchar(255) COLLATE NOCASE,
    [NoBangku] varchar(255) COLLATE NOCASE,
    PRIMARY KEY ([KodeTipeBus], [NoUrut])
);

-- Helper_SPJ.vb (key KodeJalan)
CREATE TABLE [Helper_SPJ] (
    [KodeJalan] varchar(255) COLLATE NOCASE,
    [KodePerjalanan] varchar(255) COLLATE NOCASE,
    [JumlahPenumpang] int,
    [TotalPenjualan] decimal(18,2),
    [TitipanUangJKT] decimal(18,2),
    [Catatan] varchar(8000) COLLATE NOCASE,
    [UangBekal] decimal(18,2),
    [NoPlatKendaraan] varchar(255) COLLATE NOCASE,
    [Asal] varchar(255) COLLATE NOCASE,
    [Tujuan] varchar(255) COLLATE NOCASE,
    [Rute] varchar(255) COLLATE NOCASE,
    [TanggalJalan] datetime,
    [Supir] varchar(255) COLLATE NOCASE,
    [Kenek] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeJalan])
);

-- Process_ClaimBon.vb (key Idx, identity Idx)
CREATE TABLE [Process_ClaimBon] (
    [Idx] INTEGER PRIMARY KEY,
    [CreatedBy] varchar(255) COLLATE NOCASE,
    [CreatedOn] datetime,
    [ModifiedBy] varchar(255) COLLATE NOCASE,
    [ModifiedOn] datetime,
    [UserId] varchar(255) COLLATE NOCASE,
    [Tanggal] datetime,
    [Latitude] varchar(255) COLLATE NOCASE,
    [Longitude] varchar(255) COLLATE NOCASE,
    [Status] varchar(255) COLLATE NOCASE,
    [Photo] varchar(8000) COLLATE NOCASE,
    [TanggalBayar] datetime,
    [Nominal] decimal(18,2),
    [Keterangan] varchar(8000) COLLATE NOCASE
);

-- Process_DailyWork.vb (key KodeKerjaHarian)
CREATE TABLE [Process_DailyWork] (
    [KodeKerjaHarian] varchar(255) COLLATE NOCASE,
    [TanggalKerja] datetime,
    [KodeMekanik] varchar(255) COLLATE NOCASE,
    [KodeBus] varchar(255) COLLATE NOCASE,
    [Kilometer] decimal(18,2),
    [JamMulai] datetime,
    [JamSelesai] datetime,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeKerjaHarian])
);

-- Process_DailyWork_Desc.vb (key KodePekerjaan)
CREATE TABLE [Process_DailyWork_Desc] (
    [KodePekerjaan] varchar(255) COLLATE NOCASE,
    [KodeKerjaHarian] varchar(255) COLLATE NOCASE,
    [UraianPekerjaan] varchar(8000) COLLATE NOCASE,
    [Sparepart] varchar(255) COLLATE NOCASE,
    [Durasi] datetime,
    [Keterangan] varchar(8000) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodePekerjaan])
);

-- Process_DriverReport.vb (key KodeLaporan)
CREATE TABLE [Process_DriverReport] (
    [KodeLaporan] varchar(255) COLLATE NOCASE,
    [TanggalLaporan] datetime,
    [KodeKaryawan] varchar(255) COLLATE NOCASE,
    [KodePerjalanan] varchar(255) COLLATE NOCASE,
    [UraianLaporan] varchar(8000) COLLATE NOCASE,
    [Lintang] varchar(255) COLLATE NOCASE,
    [Bujur] varchar(255) COLLATE NOCASE,
    [AlamatByGps] varchar(8000) COLLATE NOCASE,
    [StatusLaporan] varchar(255) COLLATE NOCASE,
    [Teratasi] varchar(255) COLLATE NOCASE,
    [TipeMasalah] varchar(255) COLLATE NOCASE,
    [Image1] varchar(8000) COLLATE NOCASE,
    [Image2] varchar(8000) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeLaporan])
);

-- Process_DriverReportResponse.vb (key KodeRespon)
CREATE TABLE [Process_DriverReportResponse] (
    [KodeRespon] varchar(255) COLLATE NOCASE,
    [TanggalRespon] datetime,
    [KodeLaporan] varchar(255) COLLATE NOCASE,
    [UraianRespon] varchar(8000) COLLATE NOCASE,
    [Biaya] decimal(18,2),
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeRespon])
);

-- Process_Jadwal.vb (key KodePerjalanan; the class has no by-key SELECT)
CREATE TABLE [Process_Jadwal] (
    [KodePerjalanan] varchar(255) COLLATE NOCASE,
    [KodeRute] varchar(255) COLLATE NOCASE,
    [KodeBus] varchar(255) COLLATE NOCASE,
    [KodeDriver] varchar(255) COLLATE NOCASE,
    [KodeKenek] varchar(255) COLLATE NOCASE,
    [WaktuKeberangkatan] datetime,
    [WaktuSampai] datetime,
    [Catatan] varchar(8000) COLLATE NOCASE,
    [KodeDriver2] varchar(255) COLLATE NOCASE,
    [Status] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    [OpenAPI] varchar(255) COLLATE NOCASE,
    [KodeJadwalRute] varchar(255) COLLATE NOCASE,
    [Tripcode] varchar(255) COLLATE NOCASE,
    [KodeRestoran] varchar(255) COLLATE NOCASE,
    [WaktuTibaRestoran] datetime,
    PRIMARY KEY ([KodePerjalanan])
);

-- Process_KilometerTerakhir_History.vb (key Id, identity Id)
CREATE TABLE [Process_KilometerTerakhir_History] (
    [Id] INTEGER PRIMARY KEY,
    [KodeDriver] varchar(255) COLLATE NOCASE,
    [KodeBus] varchar(255) COLLATE NOCASE,
    [KilometerInput] int,
    [KilometerTerakhir] int,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime
);

-- Process_KonfirmasiSuratJalan.vb (key NoKonfirmasiSuratJalan)
CREATE TABLE [Process_KonfirmasiSuratJalan] (
    [NoKonfirmasiSuratJalan] varchar(255) COLLATE NOCASE,
    [TglKonfirmasi] datetime,
    [NoSuratJalan] varchar(255) COLLATE NOCASE,
    [QtyPaket] int,
    [Catatan] varchar(8000) COLLATE NOCASE,
    [KodeAgenPenerima] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([NoKonfirmasiSuratJalan])
);

-- Process_KonfirmasiSuratJalan_Kenek.vb (key NoKonfirmasiKenek)
CREATE TABLE [Process_KonfirmasiSuratJalan_Kenek] (
    [NoKonfirmasiKenek] varchar(255) COLLATE NOCASE,
    [TglKonfirmasiKenek] datetime,
    [NoSuratJalan] varchar(255) COLLATE NOCASE,
    [QtyPaket] int,
    [Catatan] varchar(8000) COLLATE NOCASE,
    [KodeKenek] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([NoKonfirmasiKenek])
);

-- Process_LogPenumpang.vb (key KodeLog)
CREATE TABLE [Process_LogPenumpang] (
    [KodeLog] varchar(255) COLLATE NOCASE,
    [TanggalLog] datetime,
    [KodeAgen] varchar(255) COLLATE NOCASE,
    [KodeBus] varchar(255) COLLATE NOCASE,
    [KodePerjalanan] varchar(255) COLLATE NOCASE,
    [JumlahPenumpang] int,
    [Asal] varchar(255) COLLATE NOCASE,
    [Tujuan] varchar(255) COLLATE NOCASE,
    [Note] varchar(8000) COLLATE NOCASE,
    [Lintang] varchar(255) COLLATE NOCASE,
    [Bujur] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeLog])
);

-- Process_PengirimanPaket.Fields.vb (key NoPengiriman)
CREATE TABLE [Process_PengirimanPaket] (
    [NoPengiriman] varchar(255) COLLATE NOCASE,
    [TglPengiriman] datetime,
    [TipeCustomer] varchar(255) COLLATE NOCASE,
    [KodeCustomer] varchar(255) COLLATE NOCASE,
    [NamaCustomer] varchar(255) COLLATE NOCASE,
    [AlamatCustomer] varchar(8000) COLLATE NOCASE,
    [TelpCustomer] varchar(255) COLLATE NOCASE,
    [Email] varchar(255) COLLATE NOCASE,
    [PIC] varchar(255) COLLATE NOCASE,
    [NamaPenerima] varchar(255) COLLATE NOCASE,
    [AlamatPenerima] varchar(8000) COLLATE NOCASE,
    [TelpPenerima] varchar(255) COLLATE NOCASE,
    [KodePickup] varchar(255) COLLATE NOCASE,
    [KodeDestinasi] varchar(255) COLLATE NOCASE,
    [KodeProduk] varchar(255) COLLATE NOCASE,
    [KodeLayanan] varchar(255) COLLATE NOCASE,
    [PaketKonten] varchar(8000) COLLATE NOCASE,
    [Qty] int,
    [Koli] int,
    [PengaliKoli] float,
    [FlagKoli] varchar(255) COLLATE NOCASE,
    [Berat] decimal(18,2),
    [Panjang] decimal(18,2),
    [Lebar] decimal(18,2),
    [Tinggi] decimal(18,2),
    [BeratDimensi] decimal(18,2),
    [BeratFinal] decimal(18,2),
    [Asuransi] varchar(255) COLLATE NOCASE,
    [NilaiBarang] decimal(18,2),
    [BiayaAsuransi] decimal(18,2),
    [PersenDiskon] decimal(18,2),
    [Diskon] decimal(18,2),
    [PersenDiskonSpesial] decimal(18,2),
    [DiskonSpesial] decimal(18,2),
    [BiayaKirimDasar] decimal(18,2),
    [TotalBiayaTanpaAsuransi] decimal(18,2),
    [TotalBiayaKirim] decimal(18,2),
    [KodeStatus] varchar(255) COLLATE NOCASE,
    [KodeAgen] varchar(255) COLLATE NOCASE,
    [PersenKomisiPengiriman] decimal(18,2),
    [NilaiKomisiPengiriman] decimal(18,2),
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    [KodeAgenPenerima] varchar(255) COLLATE NOCASE,
    [KodeKenek] varchar(255) COLLATE NOCASE,
    [NoSuratJalan] varchar(255) COLLATE NOCASE,
    [NoKonfirmasiKenek] varchar(255) COLLATE NOCASE,
    [NoKonfirmasiSuratJalan] varchar(255) COLLATE NOCASE,
    [PersenKomisiKenek] decimal(18,2),
    [NilaiKomisiKenek] decimal(18,2),
    [PersenKomisiPenerimaan] decimal(18,2),
    [NilaiKomisiPenerimaan] decimal(18,2),
    [NoRekapitulasiKenek] varchar(255) COLLATE NOCASE,
    [FlagRekapitulasiKenek] varchar(255) COLLATE NOCASE,
    [TutupDataKenek] varchar(255) COLLATE NOCASE,
    [NoRekapitulasiPengiriman] varchar(255) COLLATE NOCASE,
    [FlagRekapitulasiPengiriman] varchar(255) COLLATE NOCASE,
    [TutupDataPengiriman] varchar(255) COLLATE NOCASE,
    [NoRekapitulasiPenerimaan] varchar(255) COLLATE NOCASE,
    [FlagRekapitulasiPenerimaan] varchar(255) COLLATE NOCASE,
    [TutupDataPenerimaan] varchar(255) COLLATE NOCASE,
    PRIMARY KEY ([NoPengiriman])
);

-- Process_Plotting.vb (key KodePlotting; the class has no by-key SELECT)
CREATE TABLE [Process_Plotting] (
    [KodePlotting] varchar(255) COLLATE NOCASE,
    [KodeAgen] varchar(255) COLLATE NOCASE,
    [KodeJadwal] varchar(255) COLLATE NOCASE,
    [TanggalMulai] datetime,
    [TanggalBerakhir] datetime,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodePlotting])
);

-- Process_PlottingKuota.vb (key KodePlottingKuota)
CREATE TABLE [Process_PlottingKuota] (
    [KodePlottingKuota] varchar(255) COLLATE NOCASE,
    [KodeAgen] varchar(255) COLLATE NOCASE,
    [KodeJadwal] varchar(255) COLLATE NOCASE,
    [TanggalMulai] datetime,
    [TanggalBerakhir] datetime,
    [JumlahTiketMax] int,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodePlottingKuota])
);

-- Process_PlottingSeat.vb (key KodePlotting, NoBangku; the class has no by-key SELECT)
CREATE TABLE [Process_PlottingSeat] (
    [KodePlotting] varchar(255) COLLATE NOCASE,
    [NoBangku] varchar(255) COLLATE NOCASE,
    PRIMARY KEY ([KodePlotting], [NoBangku])
);

-- Process_Refund.vb (key KodeRefund; the class has no by-key SELECT)
CREATE TABLE [Process_Refund] (
    [KodeRefund] varchar(255) COLLATE NOCASE,
    [KodePerjalanan] varchar(255) COLLATE NOCASE,
    [NomorBangku] varchar(255) COLLATE NOCASE,
    [NamaPenumpang] varchar(255) COLLATE NOCASE,
    [NoHP] varchar(255) COLLATE NOCASE,
    [KodeAgen] varchar(255) COLLATE NOCASE,
    [RefundValue] decimal(18,2),
    [Confirmed] varchar(255) COLLATE NOCASE,
    [ConfirmedBy] varchar(255) COLLATE NOCASE,
    [ConfirmedOn] datetime,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeRefund])
);

-- Process_Rekapitulasi.vb (key NoRekapitulasi)
CREATE TABLE [Process_Rekapitulasi] (
    [NoRekapitulasi] varchar(255) COLLATE NOCASE,
    [TglRekapitulasi] datetime,
    [KodeAgen] varchar(255) COLLATE NOCASE,
    [Catatan] varchar(8000) COLLATE NOCASE,
    [QtyPengiriman] int,
    [QtyPenerimaan] int,
    [TotalTagihanPengiriman] decimal(18,2),
    [TotalKomisiPenerimaan] decimal(18,2),
    [TotalAkhir] decimal(18,2),
    [TipeTransaksi] varchar(255) COLLATE NOCASE,
    [Status] varchar(255) COLLATE NOCASE,
    [Bukti] varchar(8000) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([NoRekapitulasi])
);

-- Process_Rekapitulasi_DetailTemp.vb (key TempId, identity TempId)
CREATE TABLE [Process_Rekapitulasi_DetailTemp] (
    [TempId] INTEGER PRIMARY KEY,
    [TempGuid] varchar(255) COLLATE NOCASE,
    [TempStatus] varchar(255) COLLATE NOCASE,
    [NoPengiriman] varchar(255) COLLATE NOCASE,
    [FlagRekapitulasi] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime
);

-- Process_RuteDestination.vb (key KodeRuteDestinasi)
CREATE TABLE [Process_RuteDestination] (
    [KodeRuteDestinasi] varchar(255) COLLATE NOCASE,
    [KodeJadwalRute] varchar(255) COLLATE NOCASE,
    [KodeDestinasi] varchar(255) COLLATE NOCASE,
    [WaktuSampai] varchar(255) COLLATE NOCASE,
    [NextDay] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeRuteDestinasi])
);

-- Process_Service.vb (key KodeService)
CREATE TABLE [Process_Service] (
    [KodeService] varchar(255) COLLATE NOCASE,
    [KodePerintahKerja] varchar(255) COLLATE NOCASE,
    [KodeBus] varchar(255) COLLATE NOCASE,
    [KodeKaryawan] varchar(255) COLLATE NOCASE,
    [KodeLokasi] varchar(255) COLLATE NOCASE,
    [TipeService] varchar(255) COLLATE NOCASE,
    [Kilometer] int,
    [TanggalJamInspeksiMulai] datetime,
    [TanggalJamInspeksiSelesai] datetime,
    [TanggalJamGudangMulai] datetime,
    [TanggalJamGudangSelesai] datetime,
    [TanggalServis] datetime,
    [TanggalJamServiceMulai] datetime,
    [TanggalJamServiceSelesai] datetime,
    [TipeServisBerkala] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeService])
);

-- Process_SuratJalan.vb (key NoSuratJalan)
CREATE TABLE [Process_SuratJalan] (
    [NoSuratJalan] varchar(255) COLLATE NOCASE,
    [TglSuratJalan] datetime,
    [KodeDestinasi] varchar(255) COLLATE NOCASE,
    [KodePerjalanan] varchar(255) COLLATE NOCASE,
    [KodeAgenPembuat] varchar(255) COLLATE NOCASE,
    [KodeAgenPenerima] varchar(255) COLLATE NOCASE,
    [Catatan] varchar(8000) COLLATE NOCASE,
    [StatusKonfirmasiKenek] varchar(255) COLLATE NOCASE,
    [StatusKonfirmasi] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([NoSuratJalan])
);

-- Process_Test.vb (key CreatedOn); no PRIMARY KEY: CreatedOn (Date.Now) is the key, and SQLite keeps whole seconds only
CREATE TABLE [Process_Test] (
    [CreatedOn] datetime,
    [TestString] varchar(8000) COLLATE NOCASE
);

-- Process_Tiket.vb (key KodePerjalanan, NomorBangku)
CREATE TABLE [Process_Tiket] (
    [KodeTiket] varchar(255) COLLATE NOCASE,
    [KodePerjalanan] varchar(255) COLLATE NOCASE,
    [NomorBangku] varchar(255) COLLATE NOCASE,
    [NamaPenumpang] varchar(255) COLLATE NOCASE,
    [NoHP] varchar(255) COLLATE NOCASE,
    [Harga] decimal(18,2),
    [ScanTiket] varchar(255) COLLATE NOCASE,
    [TanggalScan] datetime,
    [ScanTiketBy] varchar(255) COLLATE NOCASE,
    [KodePickup] varchar(255) COLLATE NOCASE,
    [KodeDestinasi] varchar(255) COLLATE NOCASE,
    [KodeAgen] varchar(255) COLLATE NOCASE,
    [ScanCheckPoint] varchar(255) COLLATE NOCASE,
    [TanggalScanCP] datetime,
    [ScanCheckPointBy] varchar(255) COLLATE NOCASE,
    [ScanKuponMakan] varchar(255) COLLATE NOCASE,
    [TanggalScanKM] datetime,
    [ScanKuponMakanBy] varchar(255) COLLATE NOCASE,
    [Refund] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    [BookingId] varchar(255) COLLATE NOCASE,
    [BookingStatus] varchar(255) COLLATE NOCASE,
    [IdentityNo] varchar(255) COLLATE NOCASE,
    [IdentityType] varchar(255) COLLATE NOCASE,
    [IdMenuMakanan] int,
    [PaymentNo] varchar(255) COLLATE NOCASE,
    [PaymentDate] datetime,
    PRIMARY KEY ([KodePerjalanan], [NomorBangku])
);

-- Process_TitipUang.vb (key KodeTitip)
CREATE TABLE [Process_TitipUang] (
    [KodeTitip] varchar(255) COLLATE NOCASE,
    [TanggalTitip] datetime,
    [KodePenitip] varchar(255) COLLATE NOCASE,
    [KodePerjalanan] varchar(255) COLLATE NOCASE,
    [NominalTitip] decimal(18,2),
    [Note] varchar(8000) COLLATE NOCASE,
    [KodePenerima] varchar(255) COLLATE NOCASE,
    [KodeReferensiTitip] varchar(255) COLLATE NOCASE,
    [Lintang] varchar(255) COLLATE NOCASE,
    [Bujur] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeTitip])
);

-- Process_Tracking.vb (key Id, identity Id)
CREATE TABLE [Process_Tracking] (
    [Id] INTEGER PRIMARY KEY,
    [NoPengiriman] varchar(255) COLLATE NOCASE,
    [KodeStatus] varchar(255) COLLATE NOCASE,
    [Lintang] float,
    [Bujur] float,
    [Catatan] varchar(8000) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime
);

-- Process_VirtualAccount.vb (key VACode, Bank, VAStatus)
CREATE TABLE [Process_VirtualAccount] (
    [VACode] varchar(255) COLLATE NOCASE,
    [Bank] varchar(255) COLLATE NOCASE,
    [VAStatus] varchar(255) COLLATE NOCASE,
    [VACompany] varchar(255) COLLATE NOCASE,
    [ExpiredDate] datetime,
    [KodeBooking] varchar(255) COLLATE NOCASE,
    PRIMARY KEY ([VACode], [Bank], [VAStatus])
);

-- Process_WorkOrder.vb (key KodePerintahKerja)
CREATE TABLE [Process_WorkOrder] (
    [KodePerintahKerja] varchar(255) COLLATE NOCASE,
    [TanggalJam] datetime,
    [KodeBus] varchar(255) COLLATE NOCASE,
    [Kilometer] decimal(18,2),
    [KodeMekanik] varchar(255) COLLATE NOCASE,
    [JenisPekerjaan] varchar(255) COLLATE NOCASE,
    [PemberiOrder] varchar(255) COLLATE NOCASE,
    [PenerimaOrder] varchar(255) COLLATE NOCASE,
    [TanggalJamTunda1] datetime,
    [TanggalJamTunda2] datetime,
    [CatatanTunda] varchar(8000) COLLATE NOCASE,
    [TanggalJamSelesai] datetime,
    [CatatanSelesai] varchar(8000) COLLATE NOCASE,
    [Status] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    [KodeLaporan] varchar(255) COLLATE NOCASE,
    PRIMARY KEY ([KodePerintahKerja])
);

-- Security_AbsensiDriver.vb (key KodeAbsen)
CREATE TABLE [Security_AbsensiDriver] (
    [KodeAbsen] varchar(255) COLLATE NOCASE,
    [UserId] varchar(255) COLLATE NOCASE,
    [AbsenDate] datetime,
    [ImageFileName] varchar(8000) COLLATE NOCASE,
    [Latitude] varchar(255) COLLATE NOCASE,
    [Longitude] varchar(255) COLLATE NOCASE,
    [Address] varchar(8000) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    PRIMARY KEY ([KodeAbsen])
);

-- Security_ApiKey.vb (key ApiKey; the class has no by-key SELECT)
CREATE TABLE [Security_ApiKey] (
    [ApiKey] varchar(255) COLLATE NOCASE,
    [Description] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([ApiKey])
);

-- Security_Api_Commercial_Request.vb (key Id, identity Id)
CREATE TABLE [Security_Api_Commercial_Request] (
    [Id] INTEGER PRIMARY KEY,
    [ApiKey] varchar(255) COLLATE NOCASE,
    [RequestDateTime] datetime,
    [Counter] int
);

-- Security_AppConfig.vb (key ConfigKey)
CREATE TABLE [Security_AppConfig] (
    [ConfigKey] varchar(255) COLLATE NOCASE,
    [ConfigValue] varchar(8000) COLLATE NOCASE,
    [AvailableValue] varchar(8000) COLLATE NOCASE,
    PRIMARY KEY ([ConfigKey])
);

-- Security_Branch.vb (key BranchCode)
CREATE TABLE [Security_Branch] (
    [BranchCode] varchar(255) COLLATE NOCASE,
    [BranchName] varchar(255) COLLATE NOCASE,
    [CompanyCode] varchar(255) COLLATE NOCASE,
    [Address1] varchar(8000) COLLATE NOCASE,
    [Address2] varchar(8000) COLLATE NOCASE,
    [Phone1] varchar(255) COLLATE NOCASE,
    [Phone2] varchar(255) COLLATE NOCASE,
    [Info1] varchar(255) COLLATE NOCASE,
    [Info2] varchar(255) COLLATE NOCASE,
    [HeadOffice] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([BranchCode])
);

-- Security_Company.vb (key CompanyCode)
CREATE TABLE [Security_Company] (
    [CompanyCode] varchar(255) COLLATE NOCASE,
    [CompanyName] varchar(255) COLLATE NOCASE,
    [Address1] varchar(8000) COLLATE NOCASE,
    [Address2] varchar(8000) COLLATE NOCASE,
    [Phone1] varchar(255) COLLATE NOCASE,
    [Phone2] varchar(255) COLLATE NOCASE,
    [Info1] varchar(255) COLLATE NOCASE,
    [Info2] varchar(255) COLLATE NOCASE,
    [HoldingCompany] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([CompanyCode])
);

-- Security_Functions.vb (key FunctionId)
CREATE TABLE [Security_Functions] (
    [FunctionId] varchar(255) COLLATE NOCASE,
    [Description] varchar(255) COLLATE NOCASE,
    [ParentFunctionId] varchar(255) COLLATE NOCASE,
    [Active] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([FunctionId])
);

-- Security_Logs.vb (key Id, identity Id)
CREATE TABLE [Security_Logs] (
    [Id] INTEGER PRIMARY KEY,
    [LogTime] datetime,
    [IdUser] varchar(255) COLLATE NOCASE,
    [Logs] varchar(8000) COLLATE NOCASE
);

-- Security_MobileLogin.vb (key Id, identity Id)
CREATE TABLE [Security_MobileLogin] (
    [Id] INTEGER PRIMARY KEY,
    [UserId] varchar(255) COLLATE NOCASE,
    [UserProfileId] varchar(255) COLLATE NOCASE,
    [LoginDate] datetime,
    [Latitude] varchar(255) COLLATE NOCASE,
    [Longitude] varchar(255) COLLATE NOCASE
);

-- Security_MobileUser.vb (key UserId)
CREATE TABLE [Security_MobileUser] (
    [UserId] varchar(255) COLLATE NOCASE,
    [DeviceId] varchar(255) COLLATE NOCASE,
    [DeviceName] varchar(255) COLLATE NOCASE,
    [LastStatus] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([UserId])
);

-- Security_OnlineUser.vb (key UserId)
CREATE TABLE [Security_OnlineUser] (
    [UserId] varchar(255) COLLATE NOCASE,
    [Password] varchar(255) COLLATE NOCASE,
    [Email] varchar(255) COLLATE NOCASE,
    [HP] varchar(255) COLLATE NOCASE,
    [UserFullName] varchar(255) COLLATE NOCASE,
    [Birthdate] datetime,
    [IDNumber] varchar(255) COLLATE NOCASE,
    [Biometric] varchar(8000) COLLATE NOCASE,
    [ForgotPassword] varchar(255) COLLATE NOCASE,
    [ForgotPasswordToken] varchar(255) COLLATE NOCASE,
    [Suspended] varchar(255) COLLATE NOCASE,
    [Active] varchar(255) COLLATE NOCASE,
    [LastLogin] datetime,
    [CurrentFailedLoginAttempt] int,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([UserId])
);

-- Security_RealTimePosition.vb (key Id, identity Id)
CREATE TABLE [Security_RealTimePosition] (
    [Id] INTEGER PRIMARY KEY,
    [UserId] varchar(255) COLLATE NOCASE,
    [RealTimeDateTime] datetime,
    [Latitude] varchar(255) COLLATE NOCASE,
    [Longitude] varchar(255) COLLATE NOCASE,
    [CO] datetime
);

-- Security_WebUser.vb (key UserId)
CREATE TABLE [Security_WebUser] (
    [UserId] varchar(255) COLLATE NOCASE,
    [Password] varchar(255) COLLATE NOCASE,
    [UserFullName] varchar(255) COLLATE NOCASE,
    [EmployeeCode] varchar(255) COLLATE NOCASE,
    [UserProfileId] varchar(255) COLLATE NOCASE,
    [BranchCode] varchar(255) COLLATE NOCASE,
    [Suspended] varchar(255) COLLATE NOCASE,
    [Active] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([UserId])
);

-- ===========================================================================================
-- Tables that no data-access class selects from but the views need.
-- ===========================================================================================

-- Bus types. The class Administration_BusType is constructed only (no SQL); ViewTicket
-- reads NamaTipeBus from here (KodeTipeBus = Administration_RuteLayanan.KodeTipeBus).
CREATE TABLE [Administration_BusType] (
    [KodeTipeBus] varchar(255) COLLATE NOCASE,
    [NamaTipeBus] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeTipeBus])
);

-- Service kinds of a shipment (Process_PengirimanPaket.KodeLayanan); gives
-- ViewTrackingPengirimanPaket.NamaLayanan (which falls back to KodeLayanan).
CREATE TABLE [Administration_Layanan] (
    [KodeLayanan] varchar(255) COLLATE NOCASE,
    [NamaLayanan] varchar(255) COLLATE NOCASE,
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodeLayanan])
);

-- Price of a trip per seat class (TipeBangku 'REGULER' / 'EXECUTIVE' / 'SLEEPER');
-- the source of ViewSchedulePrice.
CREATE TABLE [Process_JadwalHarga] (
    [KodePerjalanan] varchar(255) COLLATE NOCASE,
    [TipeBangku] varchar(255) COLLATE NOCASE,
    [Harga] decimal(18,2),
    [CB] varchar(255) COLLATE NOCASE,
    [CO] datetime,
    [MB] varchar(255) COLLATE NOCASE,
    [MO] datetime,
    PRIMARY KEY ([KodePerjalanan], [TipeBangku])
);
-- ===========================================================================================
-- Views. Each returns exactly the columns (same order) of its class's SELECT list.
-- Conventions:
--  * Columns taken straight from a table keep that table's declared type (SQLite passes the
--    declared type through a view only for plain column references), so dates and numbers
--    are plain references wherever possible.
--  * Columns that the class reads with Dr(i) and no IsDBNull test are wrapped in
--    COALESCE(x, '') when they come through a LEFT JOIN or may be empty, as the code expects
--    '' there (e.g. ViewTrackingPengirimanPaket.NoKonfirmasiSuratJalan = String.Empty).
--  * Only LEFT JOIN, CASE, COALESCE, sub-queries and '||' are used. '||' (SQLite string
--    concatenation) appears only in ServiceRoute (ViewTrip, ViewTicket); SQL Server would
--    need '+' there. ViewPengirimanPaketHariIni uses SQLite's date() for "today".
-- ===========================================================================================

-- Trip schedule with the route's prices. One row per trip.
-- Harga/PotonganHarga = the route's HargaRekomendasi/PotonganHarga (JadwalPerjalananSettings
-- returns Harga as HargaRekomendasi). TipeBangku, IdJadwal, BasedPrice have no source
-- table: NULL. RN is read without an IsDBNull test: constant '1'.
CREATE VIEW [View_Jadwal] AS
SELECT j.[KodePerjalanan], j.[KodeRute], j.[KodeBus], j.[KodeDriver], j.[KodeKenek],
       j.[WaktuKeberangkatan], j.[WaktuSampai], j.[Catatan], j.[KodeDriver2], j.[Status],
       j.[CB], j.[CO], j.[MB], j.[MO], j.[OpenAPI], j.[KodeJadwalRute], j.[Tripcode],
       j.[KodeRestoran], j.[WaktuTibaRestoran],
       r.[HargaRekomendasi] AS [Harga],
       r.[PotonganHarga] AS [PotonganHarga],
       NULL AS [TipeBangku],
       NULL AS [IdJadwal],
       '1' AS [RN],
       NULL AS [BasedPrice]
FROM [Process_Jadwal] j
LEFT JOIN [Administration_RuteLayanan] r ON r.[KodeRute] = j.[KodeRute];

-- Price per trip, seat class, pickup and destination of the trip's route:
-- the seat-class price of the trip (Process_JadwalHarga) less the pickup's and the
-- destination's PotonganHarga (Administration_RuteLayanan_Pickup/_Destination).
CREATE VIEW [ViewSchedulePrice] AS
SELECT h.[KodePerjalanan],
       h.[TipeBangku],
       j.[KodeRute],
       rp.[KodePickup],
       rd.[KodeDestinasi],
       h.[Harga] - COALESCE(rp.[PotonganHarga], 0) - COALESCE(rd.[PotonganHarga], 0) AS [Harga]
FROM [Process_JadwalHarga] h
INNER JOIN [Process_Jadwal] j ON j.[KodePerjalanan] = h.[KodePerjalanan]
INNER JOIN [Administration_RuteLayanan_Pickup] rp ON rp.[KodeRute] = j.[KodeRute]
INNER JOIN [Administration_RuteLayanan_Destination] rd ON rd.[KodeRute] = j.[KodeRute];

-- Trip with driver/kenek names, route text, prices, bus plate, cities and the Cirebon
-- restaurant stop (Process_RuteDestination row of the trip's KodeJadwalRute with
-- KodeDestinasi 'DP0001', the code ListBusRestoran tests).
CREATE VIEW [ViewTrip] AS
SELECT vj.[KodePerjalanan],
       vj.[KodeRute],
       COALESCE(vj.[KodeBus], '') AS [KodeBus],
       COALESCE(vj.[KodeDriver], '') AS [KodeDriver],
       COALESCE(vj.[KodeDriver2], '') AS [KodeDriver2],
       COALESCE(vj.[KodeKenek], '') AS [KodeKenek],
       vj.[WaktuKeberangkatan], vj.[WaktuSampai], vj.[Catatan],
       vj.[CB], vj.[CO], vj.[MB], vj.[MO],
       sp.[Nama] AS [NamaSupir],
       kn.[Nama] AS [NamaKenek],
       COALESCE(co.[NamaKota], r.[Origin], '') || ' - ' || COALESCE(cd.[NamaKota], r.[Destination], '') AS [ServiceRoute],
       vj.[Harga],
       vj.[PotonganHarga] AS [Diskon],
       b.[NoPlatKendaraan],
       vj.[Status], vj.[KodeRestoran], vj.[WaktuTibaRestoran], vj.[KodeJadwalRute],
       COALESCE(r.[Origin], '') AS [Origin],
       co.[Region] AS [OriginRegion],
       COALESCE(r.[Destination], '') AS [Destination],
       cd.[Region] AS [DestinationRegion],
       rdc.[KodeDestinasi],
       rdc.[WaktuSampai] AS [WaktuSampaiRestoranCirebon],
       rdc.[NextDay],
       vj.[TipeBangku]
FROM [View_Jadwal] vj
LEFT JOIN [Administration_RuteLayanan] r ON r.[KodeRute] = vj.[KodeRute]
LEFT JOIN [Administration_City] co ON co.[KodeKota] = r.[Origin]
LEFT JOIN [Administration_City] cd ON cd.[KodeKota] = r.[Destination]
LEFT JOIN [Administration_Employee] sp ON sp.[KodeKaryawan] = vj.[KodeDriver]
LEFT JOIN [Administration_Employee] kn ON kn.[KodeKaryawan] = vj.[KodeKenek]
LEFT JOIN [Administration_Bus] b ON b.[KodeBus] = vj.[KodeBus]
LEFT JOIN [Process_RuteDestination] rdc ON rdc.[KodeRuteDestinasi] =
    (SELECT MIN(x.[KodeRuteDestinasi]) FROM [Process_RuteDestination] x
     WHERE x.[KodeJadwalRute] = vj.[KodeJadwalRute] AND x.[KodeDestinasi] = 'DP0001');

-- Same as ViewTrip without TipeBangku.
CREATE VIEW [ViewPerjalanan] AS
SELECT [KodePerjalanan], [KodeRute], [KodeBus], [KodeDriver], [KodeDriver2], [KodeKenek],
       [WaktuKeberangkatan], [WaktuSampai], [Catatan], [CB], [CO], [MB], [MO],
       [NamaSupir], [NamaKenek], [ServiceRoute], [Harga], [Diskon], [NoPlatKendaraan],
       [Status], [KodeRestoran], [WaktuTibaRestoran], [KodeJadwalRute], [Origin],
       [OriginRegion], [Destination], [DestinationRegion], [KodeDestinasi],
       [WaktuSampaiRestoranCirebon], [NextDay]
FROM [ViewTrip];

-- Ticket with trip times, pickup/destination names (a pickup may be a destination point,
-- 'DP…'), agent, route, bus type, plate and meal.
CREATE VIEW [ViewTicket] AS
SELECT t.[KodeTiket], t.[KodePerjalanan], t.[NomorBangku], t.[NamaPenumpang], t.[NoHP],
       t.[Harga], t.[ScanTiket], t.[TanggalScan], t.[KodePickup], t.[KodeDestinasi],
       t.[KodeAgen], t.[CB], t.[CO], t.[MB], t.[MO],
       j.[WaktuKeberangkatan],
       COALESCE(pp.[PickupPoint], pd.[DestinationPoint], '') AS [PickupPoint],
       COALESCE(dp.[DestinationPoint], '') AS [DestinationPoint],
       a.[NamaAgen],
       COALESCE(co.[NamaKota], r.[Origin], '') || ' - ' || COALESCE(cd.[NamaKota], r.[Destination], '') AS [ServiceRoute],
       COALESCE(j.[KodeRute], '') AS [KodeRute],
       COALESCE(r.[KodeTipeBus], '') AS [KodeTipeBus],
       bt.[NamaTipeBus],
       r.[Catatan] AS [Route],
       j.[Catatan],
       b.[NoPlatKendaraan],
       m.[JudulMenu],
       t.[BookingId],
       j.[WaktuSampai]
FROM [Process_Tiket] t
LEFT JOIN [Process_Jadwal] j ON j.[KodePerjalanan] = t.[KodePerjalanan]
LEFT JOIN [Administration_RuteLayanan] r ON r.[KodeRute] = j.[KodeRute]
LEFT JOIN [Administration_City] co ON co.[KodeKota] = r.[Origin]
LEFT JOIN [Administration_City] cd ON cd.[KodeKota] = r.[Destination]
LEFT JOIN [Administration_PickupPoint] pp ON pp.[KodePickup] = t.[KodePickup]
LEFT JOIN [Administration_DestinationPoint] pd ON pd.[KodeDestinasi] = t.[KodePickup]
LEFT JOIN [Administration_DestinationPoint] dp ON dp.[KodeDestinasi] = t.[KodeDestinasi]
LEFT JOIN [Administration_Agent] a ON a.[KodeAgen] = t.[KodeAgen]
LEFT JOIN [Administration_BusType] bt ON bt.[KodeTipeBus] = r.[KodeTipeBus]
LEFT JOIN [Administration_Bus] b ON b.[KodeBus] = j.[KodeBus]
LEFT JOIN [Administration_MenuMakanan] m ON m.[KodeMenuId] = t.[IdMenuMakanan];

-- Shipments created today (local date of TglPengiriman), with names.
-- KoliAkhir = Koli when given (B2B), else Qty (retail).
CREATE VIEW [ViewPengirimanPaketHariIni] AS
SELECT p.[NoPengiriman], p.[TglPengiriman], p.[TipeCustomer], p.[NamaCustomer],
       p.[NamaPenerima], p.[AlamatPenerima], p.[KodePickup],
       COALESCE(pp.[PickupPoint], '') AS [PickupPoint],
       p.[KodeDestinasi],
       COALESCE(dp.[DestinationPoint], '') AS [DestinationPoint],
       p.[KodeProduk],
       COALESCE(pr.[NamaProduk], '') AS [NamaProduk],
       COALESCE(pr.[Flag], '') AS [FlagProduk],
       p.[Qty], COALESCE(p.[BeratFinal], 0) AS [BeratFinal],
       COALESCE(p.[PaketKonten], '') AS [PaketKonten],
       p.[TotalBiayaKirim], p.[KodeAgen],
       COALESCE(ap.[NamaAgen], '') AS [NamaAgenPembuat],
       p.[KodeAgenPenerima],
       COALESCE(ar.[NamaAgen], '') AS [NamaAgenPenerima],
       p.[FlagKoli],
       CASE WHEN p.[Koli] IS NULL OR p.[Koli] = 0 THEN p.[Qty] ELSE p.[Koli] END AS [KoliAkhir]
FROM [Process_PengirimanPaket] p
LEFT JOIN [Administration_PickupPoint] pp ON pp.[KodePickup] = p.[KodePickup]
LEFT JOIN [Administration_DestinationPoint] dp ON dp.[KodeDestinasi] = p.[KodeDestinasi]
LEFT JOIN [Administration_Produk] pr ON pr.[KodeProduk] = p.[KodeProduk]
LEFT JOIN [Administration_Agent] ap ON ap.[KodeAgen] = p.[KodeAgen]
LEFT JOIN [Administration_Agent] ar ON ar.[KodeAgen] = p.[KodeAgenPenerima]
WHERE date(p.[TglPengiriman]) = date('now', 'localtime');

-- All shipments (the service filters by date range and agent).
CREATE VIEW [ViewPengirimanPaketRiwayat] AS
SELECT p.[NoPengiriman], p.[TglPengiriman], p.[TipeCustomer], p.[NamaCustomer],
       p.[NamaPenerima], p.[AlamatPenerima], p.[KodePickup],
       COALESCE(pp.[PickupPoint], '') AS [PickupPoint],
       p.[KodeDestinasi],
       COALESCE(dp.[DestinationPoint], '') AS [DestinationPoint],
       p.[KodeProduk],
       COALESCE(pr.[NamaProduk], '') AS [NamaProduk],
       COALESCE(pr.[Flag], '') AS [FlagProduk],
       p.[Qty], COALESCE(p.[BeratFinal], 0) AS [BeratFinal],
       COALESCE(p.[PaketKonten], '') AS [PaketKonten],
       p.[TotalBiayaKirim], p.[KodeAgen],
       COALESCE(ap.[NamaAgen], '') AS [NamaAgenPembuat],
       p.[KodeAgenPenerima],
       COALESCE(ar.[NamaAgen], '') AS [NamaAgenPenerima],
       p.[FlagKoli],
       CASE WHEN p.[Koli] IS NULL OR p.[Koli] = 0 THEN p.[Qty] ELSE p.[Koli] END AS [KoliAkhir]
FROM [Process_PengirimanPaket] p
LEFT JOIN [Administration_PickupPoint] pp ON pp.[KodePickup] = p.[KodePickup]
LEFT JOIN [Administration_DestinationPoint] dp ON dp.[KodeDestinasi] = p.[KodeDestinasi]
LEFT JOIN [Administration_Produk] pr ON pr.[KodeProduk] = p.[KodeProduk]
LEFT JOIN [Administration_Agent] ap ON ap.[KodeAgen] = p.[KodeAgen]
LEFT JOIN [Administration_Agent] ar ON ar.[KodeAgen] = p.[KodeAgenPenerima];

-- Shipments not yet put on a surat jalan (NoSuratJalan empty).
CREATE VIEW [ViewPengirimanPaketTersedia] AS
SELECT p.[NoPengiriman], p.[TglPengiriman], p.[TipeCustomer], p.[NamaCustomer],
       p.[NamaPenerima], p.[AlamatPenerima], p.[TelpPenerima],
       COALESCE(pp.[PickupPoint], '') AS [PickupPoint],
       p.[KodeDestinasi],
       COALESCE(dp.[DestinationPoint], '') AS [DestinationPoint],
       COALESCE(pr.[NamaProduk], '') AS [NamaProduk],
       COALESCE(pr.[Flag], '') AS [FlagProduk],
       p.[Qty], COALESCE(p.[BeratFinal], 0) AS [BeratFinal],
       COALESCE(p.[PaketKonten], '') AS [PaketKonten],
       COALESCE(p.[Asuransi], '') AS [Asuransi],
       p.[TotalBiayaKirim], p.[KodeAgen],
       COALESCE(ap.[NamaAgen], '') AS [NamaAgenPembuat],
       p.[KodeAgenPenerima],
       CASE WHEN p.[Koli] IS NULL OR p.[Koli] = 0 THEN p.[Qty] ELSE p.[Koli] END AS [KoliAkhir]
FROM [Process_PengirimanPaket] p
LEFT JOIN [Administration_PickupPoint] pp ON pp.[KodePickup] = p.[KodePickup]
LEFT JOIN [Administration_DestinationPoint] dp ON dp.[KodeDestinasi] = p.[KodeDestinasi]
LEFT JOIN [Administration_Produk] pr ON pr.[KodeProduk] = p.[KodeProduk]
LEFT JOIN [Administration_Agent] ap ON ap.[KodeAgen] = p.[KodeAgen]
WHERE p.[NoSuratJalan] IS NULL OR p.[NoSuratJalan] = '';

-- Shipment with all names, its surat jalan / confirmations and its latest tracking row
-- (highest Process_Tracking.Id): TglStatus = that row's CO.
CREATE VIEW [ViewTrackingPengirimanPaket] AS
SELECT p.[NoPengiriman], p.[TglPengiriman], p.[TipeCustomer], p.[KodeCustomer],
       p.[NamaCustomer], p.[AlamatCustomer], p.[TelpCustomer],
       COALESCE(p.[PIC], '') AS [PIC],
       p.[NamaPenerima], p.[AlamatPenerima], p.[TelpPenerima], p.[KodePickup],
       COALESCE(pp.[PickupPoint], '') AS [PickupPoint],
       p.[KodeDestinasi],
       COALESCE(dp.[DestinationPoint], '') AS [DestinationPoint],
       p.[KodeProduk],
       COALESCE(pr.[NamaProduk], '') AS [NamaProduk],
       COALESCE(pr.[Flag], '') AS [FlagProduk],
       p.[KodeLayanan],
       COALESCE(l.[NamaLayanan], p.[KodeLayanan], '') AS [NamaLayanan],
       p.[PaketKonten], p.[Qty],
       CASE WHEN p.[Koli] IS NULL OR p.[Koli] = 0 THEN p.[Qty] ELSE p.[Koli] END AS [KoliAkhir],
       p.[FlagKoli], p.[Berat], p.[Panjang], p.[Lebar], p.[Tinggi], COALESCE(p.[BeratFinal], 0) AS [BeratFinal],
       COALESCE(p.[Asuransi], '') AS [Asuransi],
       p.[NilaiBarang], p.[BiayaAsuransi], p.[BiayaKirimDasar], p.[PersenDiskon], p.[Diskon],
       p.[TotalBiayaKirim], p.[KodeStatus],
       COALESCE(st.[NamaStatus], '') AS [NamaStatus],
       p.[KodeAgen],
       COALESCE(a.[NamaAgen], '') AS [NamaAgen],
       COALESCE(p.[NoSuratJalan], '') AS [NoSuratJalan],
       sj.[TglSuratJalan],
       p.[KodeAgenPenerima],
       COALESCE(ar.[NamaAgen], '') AS [NamaAgenPenerima],
       COALESCE(p.[NoKonfirmasiKenek], '') AS [NoKonfirmasiKenek],
       kk.[TglKonfirmasiKenek],
       COALESCE(p.[NoKonfirmasiSuratJalan], '') AS [NoKonfirmasiSuratJalan],
       ks.[TglKonfirmasi],
       tr.[CO] AS [TglStatus],
       tr.[Lintang], tr.[Bujur],
       COALESCE(tr.[Catatan], '') AS [CatatanTracking]
FROM [Process_PengirimanPaket] p
LEFT JOIN [Administration_PickupPoint] pp ON pp.[KodePickup] = p.[KodePickup]
LEFT JOIN [Administration_DestinationPoint] dp ON dp.[KodeDestinasi] = p.[KodeDestinasi]
LEFT JOIN [Administration_Produk] pr ON pr.[KodeProduk] = p.[KodeProduk]
LEFT JOIN [Administration_Layanan] l ON l.[KodeLayanan] = p.[KodeLayanan]
LEFT JOIN [Administration_Status] st ON st.[KodeStatus] = p.[KodeStatus]
LEFT JOIN [Administration_Agent] a ON a.[KodeAgen] = p.[KodeAgen]
LEFT JOIN [Administration_Agent] ar ON ar.[KodeAgen] = p.[KodeAgenPenerima]
LEFT JOIN [Process_SuratJalan] sj ON sj.[NoSuratJalan] = p.[NoSuratJalan]
LEFT JOIN [Process_KonfirmasiSuratJalan_Kenek] kk ON kk.[NoKonfirmasiKenek] = p.[NoKonfirmasiKenek]
LEFT JOIN [Process_KonfirmasiSuratJalan] ks ON ks.[NoKonfirmasiSuratJalan] = p.[NoKonfirmasiSuratJalan]
LEFT JOIN [Process_Tracking] tr ON tr.[Id] =
    (SELECT MAX(x.[Id]) FROM [Process_Tracking] x WHERE x.[NoPengiriman] = p.[NoPengiriman]);

-- Surat jalan with destination, trip departure/note, bus, agents, number of shipments on it
-- and its kenek / agent confirmation numbers (NULL while unconfirmed).
CREATE VIEW [ViewSuratJalan] AS
SELECT sj.[NoSuratJalan], sj.[TglSuratJalan],
       COALESCE(dp.[DestinationPoint], '') AS [DestinationPoint],
       sj.[KodePerjalanan],
       j.[WaktuKeberangkatan],
       COALESCE(b.[TipeBus], '') AS [TipeBus],
       COALESCE(b.[NoPlatKendaraan], '') AS [NoPlatKendaraan],
       COALESCE(j.[Catatan], '') AS [CatatanJadwal],
       sj.[KodeAgenPembuat],
       COALESCE(ap.[NamaAgen], '') AS [AgenPembuat],
       sj.[KodeAgenPenerima],
       COALESCE(ar.[NamaAgen], '') AS [AgenPenerima],
       COALESCE(sj.[Catatan], '') AS [CatatanSuratJalan],
       sj.[StatusKonfirmasi],
       (SELECT COUNT(*) FROM [Process_PengirimanPaket] x WHERE x.[NoSuratJalan] = sj.[NoSuratJalan]) AS [JumlahSTT],
       (SELECT MAX(k.[NoKonfirmasiKenek]) FROM [Process_KonfirmasiSuratJalan_Kenek] k WHERE k.[NoSuratJalan] = sj.[NoSuratJalan]) AS [NoKonfirmasiKenek],
       (SELECT MAX(k.[NoKonfirmasiSuratJalan]) FROM [Process_KonfirmasiSuratJalan] k WHERE k.[NoSuratJalan] = sj.[NoSuratJalan]) AS [NoKonfirmasiSuratJalan]
FROM [Process_SuratJalan] sj
LEFT JOIN [Administration_DestinationPoint] dp ON dp.[KodeDestinasi] = sj.[KodeDestinasi]
LEFT JOIN [Process_Jadwal] j ON j.[KodePerjalanan] = sj.[KodePerjalanan]
LEFT JOIN [Administration_Bus] b ON b.[KodeBus] = j.[KodeBus]
LEFT JOIN [Administration_Agent] ap ON ap.[KodeAgen] = sj.[KodeAgenPembuat]
LEFT JOIN [Administration_Agent] ar ON ar.[KodeAgen] = sj.[KodeAgenPenerima];

-- Agent's confirmation of a surat jalan: KodeAgen/NamaAgen = the confirming agent
-- (KodeAgenPenerima of the confirmation), plus the surat jalan's maker and addressee.
CREATE VIEW [ViewKonfirmasiSuratJalanAgen] AS
SELECT k.[NoKonfirmasiSuratJalan], k.[TglKonfirmasi], k.[NoSuratJalan], sj.[TglSuratJalan],
       k.[QtyPaket], k.[Catatan],
       COALESCE(dp.[DestinationPoint], '') AS [DestinationPoint],
       COALESCE(sj.[KodePerjalanan], '') AS [KodePerjalanan],
       COALESCE(b.[NoPlatKendaraan], '') AS [NoPlatKendaraan],
       k.[KodeAgenPenerima] AS [KodeAgen],
       COALESCE(a.[NamaAgen], '') AS [NamaAgen],
       sj.[KodeAgenPembuat] AS [KodeAgenPembuatSJ],
       COALESCE(ap.[NamaAgen], '') AS [AgenPembuatSJ],
       sj.[KodeAgenPenerima] AS [KodeAgenPenerimaSJ],
       COALESCE(ar.[NamaAgen], '') AS [AgenPenerimaSJ]
FROM [Process_KonfirmasiSuratJalan] k
LEFT JOIN [Process_SuratJalan] sj ON sj.[NoSuratJalan] = k.[NoSuratJalan]
LEFT JOIN [Administration_DestinationPoint] dp ON dp.[KodeDestinasi] = sj.[KodeDestinasi]
LEFT JOIN [Process_Jadwal] j ON j.[KodePerjalanan] = sj.[KodePerjalanan]
LEFT JOIN [Administration_Bus] b ON b.[KodeBus] = j.[KodeBus]
LEFT JOIN [Administration_Agent] a ON a.[KodeAgen] = k.[KodeAgenPenerima]
LEFT JOIN [Administration_Agent] ap ON ap.[KodeAgen] = sj.[KodeAgenPembuat]
LEFT JOIN [Administration_Agent] ar ON ar.[KodeAgen] = sj.[KodeAgenPenerima];

-- Kenek's confirmation of a surat jalan, with the kenek's name (Administration_Employee).
CREATE VIEW [ViewKonfirmasiSuratJalanKenek] AS
SELECT k.[NoKonfirmasiKenek], k.[TglKonfirmasiKenek], k.[NoSuratJalan], sj.[TglSuratJalan],
       k.[QtyPaket], k.[Catatan],
       COALESCE(dp.[DestinationPoint], '') AS [DestinationPoint],
       COALESCE(sj.[KodePerjalanan], '') AS [KodePerjalanan],
       COALESCE(b.[NoPlatKendaraan], '') AS [NoPlatKendaraan],
       k.[KodeKenek],
       COALESCE(e.[Nama], '') AS [NamaKenek],
       sj.[KodeAgenPembuat] AS [KodeAgenPembuatSJ],
       COALESCE(ap.[NamaAgen], '') AS [AgenPembuatSJ],
       sj.[KodeAgenPenerima] AS [KodeAgenPenerimaSJ],
       COALESCE(ar.[NamaAgen], '') AS [AgenPenerimaSJ]
FROM [Process_KonfirmasiSuratJalan_Kenek] k
LEFT JOIN [Process_SuratJalan] sj ON sj.[NoSuratJalan] = k.[NoSuratJalan]
LEFT JOIN [Administration_DestinationPoint] dp ON dp.[KodeDestinasi] = sj.[KodeDestinasi]
LEFT JOIN [Process_Jadwal] j ON j.[KodePerjalanan] = sj.[KodePerjalanan]
LEFT JOIN [Administration_Bus] b ON b.[KodeBus] = j.[KodeBus]
LEFT JOIN [Administration_Employee] e ON e.[KodeKaryawan] = k.[KodeKenek]
LEFT JOIN [Administration_Agent] ap ON ap.[KodeAgen] = sj.[KodeAgenPembuat]
LEFT JOIN [Administration_Agent] ar ON ar.[KodeAgen] = sj.[KodeAgenPenerima];
