' Turns the shipment records held in this partial class's Rows collection into a DataTable whose
' headings are readable labels instead of raw field names. Row and RowCount read straight from
' Rows. The table property declares a fixed set of typed columns and copies each record into it by
' position. It then calls PrepareNewColName to rebuild the SubColNameList pairs, and passes the
' table and those pairs to Common.ReplaceColumnName for the returned result. The column schema,
' the per-row value array and the label pairs are three separate lists kept in the same field
' order, so adding, removing or renaming a field means editing all three together.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Data.Common

Partial Public Class Process_PengirimanPaket

	Private SqlTransObj As SqlTrans
	
	Private pkNoPengiriman As String
	
	''' <summary>
	''' Returns the first entry of Rows, so callers should use it only once at least one record is
	''' loaded. It suits single-record lookups; callers that may hold several records should go
	''' through Rows or RowCount instead.
	''' </summary>
	Public ReadOnly Property Row() As Process_PengirimanPaketRow
		Get
			Return Rows(0)
		End Get
	End Property
	
	''' <summary>
	''' Reports how many records Rows currently holds, which lets a caller check for zero before
	''' touching Row.
	''' </summary>
	Public ReadOnly Property RowCount() As Integer
		Get
			Return Rows.Count
		End Get
	End Property

    ''' <summary>
    ''' Builds a fresh DataTable on every read, so changes made to a returned table are not written
    ''' back to Rows. It also costs a full copy of every record each time the property is read.
    ''' </summary>
    Public ReadOnly Property Process_PengirimanPaketDataTable() As DataTable
        Get
            ' Columns are added in a fixed order, and that order is the contract the value array
            ' below relies on: DataRowCollection.Add with an object array assigns values by
            ' position, not by name.
            Dim dt As New DataTable("Process_PengirimanPaket")
            dt.Columns.Add("NoPengiriman", GetType(String))
            dt.Columns.Add("TglPengiriman", GetType(DateTime))
            dt.Columns.Add("TipeCustomer", GetType(String))
            dt.Columns.Add("KodeCustomer", GetType(String))
            dt.Columns.Add("NamaCustomer", GetType(String))
            dt.Columns.Add("AlamatCustomer", GetType(String))
            dt.Columns.Add("TelpCustomer", GetType(String))
            dt.Columns.Add("Email", GetType(String))
            dt.Columns.Add("PIC", GetType(String))
            dt.Columns.Add("NamaPenerima", GetType(String))
            dt.Columns.Add("AlamatPenerima", GetType(String))
            dt.Columns.Add("TelpPenerima", GetType(String))
            dt.Columns.Add("KodePickup", GetType(String))
            dt.Columns.Add("KodeDestinasi", GetType(String))
            dt.Columns.Add("KodeProduk", GetType(String))
            dt.Columns.Add("KodeLayanan", GetType(String))
            dt.Columns.Add("PaketKonten", GetType(String))
            ' Qty and Koli are integer columns, so the matching row fields must convert to Integer
            ' when the row is added. A value that cannot convert makes the Add call throw.
            dt.Columns.Add("Qty", GetType(Integer))
            dt.Columns.Add("Koli", GetType(Integer))
            ' PengaliKoli is the one Double column; the other weights, dimensions, amounts and
            ' percentages below are Decimal.
            dt.Columns.Add("PengaliKoli", GetType(Double))
            dt.Columns.Add("FlagKoli", GetType(String))
            dt.Columns.Add("Berat", GetType(Decimal))
            dt.Columns.Add("Panjang", GetType(Decimal))
            dt.Columns.Add("Lebar", GetType(Decimal))
            dt.Columns.Add("Tinggi", GetType(Decimal))
            dt.Columns.Add("BeratDimensi", GetType(Decimal))
            dt.Columns.Add("BeratFinal", GetType(Decimal))
            dt.Columns.Add("Asuransi", GetType(String))
            dt.Columns.Add("NilaiBarang", GetType(Decimal))
            dt.Columns.Add("BiayaAsuransi", GetType(Decimal))
            dt.Columns.Add("PersenDiskon", GetType(Decimal))
            dt.Columns.Add("Diskon", GetType(Decimal))
            dt.Columns.Add("PersenDiskonSpesial", GetType(Decimal))
            dt.Columns.Add("DiskonSpesial", GetType(Decimal))
            dt.Columns.Add("BiayaKirimDasar", GetType(Decimal))
            dt.Columns.Add("TotalBiayaTanpaAsuransi", GetType(Decimal))
            dt.Columns.Add("TotalBiayaKirim", GetType(Decimal))
            dt.Columns.Add("KodeStatus", GetType(String))
            dt.Columns.Add("KodeAgen", GetType(String))
            dt.Columns.Add("PersenKomisiPengiriman", GetType(Decimal))
            dt.Columns.Add("NilaiKomisiPengiriman", GetType(Decimal))
            ' CB, CO, MB and MO keep their short names here. Only their labels change, through the
            ' pairs set in PrepareNewColName.
            dt.Columns.Add("CB", GetType(String))
            dt.Columns.Add("CO", GetType(DateTime))
            dt.Columns.Add("MB", GetType(String))
            dt.Columns.Add("MO", GetType(DateTime))
            dt.Columns.Add("KodeAgenPenerima", GetType(String))
            dt.Columns.Add("KodeKenek", GetType(String))
            dt.Columns.Add("NoSuratJalan", GetType(String))
            dt.Columns.Add("NoKonfirmasiKenek", GetType(String))
            dt.Columns.Add("NoKonfirmasiSuratJalan", GetType(String))
            dt.Columns.Add("PersenKomisiKenek", GetType(Decimal))
            dt.Columns.Add("NilaiKomisiKenek", GetType(Decimal))
            dt.Columns.Add("PersenKomisiPenerimaan", GetType(Decimal))
            dt.Columns.Add("NilaiKomisiPenerimaan", GetType(Decimal))
            dt.Columns.Add("NoRekapitulasiKenek", GetType(String))
            dt.Columns.Add("FlagRekapitulasiKenek", GetType(String))
            dt.Columns.Add("TutupDataKenek", GetType(String))
            dt.Columns.Add("NoRekapitulasiPengiriman", GetType(String))
            dt.Columns.Add("FlagRekapitulasiPengiriman", GetType(String))
            dt.Columns.Add("TutupDataPengiriman", GetType(String))
            dt.Columns.Add("NoRekapitulasiPenerimaan", GetType(String))
            dt.Columns.Add("FlagRekapitulasiPenerimaan", GetType(String))
            dt.Columns.Add("TutupDataPenerimaan", GetType(String))
            ' Produces one table row per record in Rows. With no records the loop does nothing,
            ' and the result is an empty table that still has every column.
            For Each r As Process_PengirimanPaketRow In Rows
                ' The array must list the row fields in exactly the same order as the
                ' dt.Columns.Add calls above. A swapped pair of same-typed fields would be stored
                ' under the wrong heading without any error. An array longer than the column count
                ' makes Add throw.
                dt.Rows.Add(New Object() { _
                            r.NoPengiriman, _
                            r.TglPengiriman, _
                            r.TipeCustomer, _
                            r.KodeCustomer, _
                            r.NamaCustomer, _
                            r.AlamatCustomer, _
                            r.TelpCustomer, _
                            r.Email, _
                            r.PIC, _
                            r.NamaPenerima, _
                            r.AlamatPenerima, _
                            r.TelpPenerima, _
                            r.KodePickup, _
                            r.KodeDestinasi, _
                            r.KodeProduk, _
                            r.KodeLayanan, _
                            r.PaketKonten, _
                            r.Qty, _
                            r.Koli, _
                            r.PengaliKoli, _
                            r.FlagKoli, _
                            r.Berat, _
                            r.Panjang, _
                            r.Lebar, _
                            r.Tinggi, _
                            r.BeratDimensi, _
                            r.BeratFinal, _
                            r.Asuransi, _
                            r.NilaiBarang, _
                            r.BiayaAsuransi, _
                            r.PersenDiskon, _
                            r.Diskon, _
                            r.PersenDiskonSpesial, _
                            r.DiskonSpesial, _
                            r.BiayaKirimDasar, _
                            r.TotalBiayaTanpaAsuransi, _
                            r.TotalBiayaKirim, _
                            r.KodeStatus, _
                            r.KodeAgen, _
                            r.PersenKomisiPengiriman, _
                            r.NilaiKomisiPengiriman, _
                            r.CB, _
                            r.CO, _
                            r.MB, _
                            r.MO, _
                            r.KodeAgenPenerima, _
                            r.KodeKenek, _
                            r.NoSuratJalan, _
                            r.NoKonfirmasiKenek, _
                            r.NoKonfirmasiSuratJalan, _
                            r.PersenKomisiKenek, _
                            r.NilaiKomisiKenek, _
                            r.PersenKomisiPenerimaan, _
                            r.NilaiKomisiPenerimaan, _
                            r.NoRekapitulasiKenek, _
                            r.FlagRekapitulasiKenek, _
                            r.TutupDataKenek, _
                            r.NoRekapitulasiPengiriman, _
                            r.FlagRekapitulasiPengiriman, _
                            r.TutupDataPengiriman, _
                            r.NoRekapitulasiPenerimaan, _
                            r.FlagRekapitulasiPenerimaan, _
                            r.TutupDataPenerimaan _
                        })
            Next
            ' The label pairs are rebuilt just before the rename so that ReplaceColumnName always
            ' receives a complete list matching this schema. Without this call the list would hold
            ' whatever was last left in it, or nothing.
            PrepareNewColName()
            ' The table handed back is whatever ReplaceColumnName returns for dt and the freshly
            ' built pairs, so callers see the readable labels rather than the field names used in
            ' dt.Columns.Add.
            Return Common.ReplaceColumnName(dt, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Fills SubColNameList with one pair per column, pairing the internal field name with a
    ''' display label. The label is the field name with a space before each capital letter, for
    ''' example TotalBiayaKirim becomes "Total Biaya Kirim". The pairs follow the same order as the
    ''' columns.
    ''' </summary>
    Public Sub PrepareNewColName()

        ' Clearing first keeps repeated reads of the table property from stacking duplicate pairs
        ' in the shared list.
        SubColNameList.Clear()

                SubColNameList.Add(New SubsColName("NoPengiriman", "No Pengiriman"))
            
                SubColNameList.Add(New SubsColName("TglPengiriman", "Tgl Pengiriman"))
            
                SubColNameList.Add(New SubsColName("TipeCustomer", "Tipe Customer"))
            
                SubColNameList.Add(New SubsColName("KodeCustomer", "Kode Customer"))
            
                SubColNameList.Add(New SubsColName("NamaCustomer", "Nama Customer"))
            
                SubColNameList.Add(New SubsColName("AlamatCustomer", "Alamat Customer"))
            
                SubColNameList.Add(New SubsColName("TelpCustomer", "Telp Customer"))
            
                SubColNameList.Add(New SubsColName("Email", "Email"))
            
                ' All-capital names follow the same spacing rule letter by letter, so PIC becomes
                ' "P I C".
                SubColNameList.Add(New SubsColName("PIC", "P I C"))
            
                SubColNameList.Add(New SubsColName("NamaPenerima", "Nama Penerima"))
            
                SubColNameList.Add(New SubsColName("AlamatPenerima", "Alamat Penerima"))
            
                SubColNameList.Add(New SubsColName("TelpPenerima", "Telp Penerima"))
            
                SubColNameList.Add(New SubsColName("KodePickup", "Kode Pickup"))
            
                SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
            
                SubColNameList.Add(New SubsColName("KodeProduk", "Kode Produk"))
            
                SubColNameList.Add(New SubsColName("KodeLayanan", "Kode Layanan"))
            
                SubColNameList.Add(New SubsColName("PaketKonten", "Paket Konten"))
            
                SubColNameList.Add(New SubsColName("Qty", "Qty"))
            
                SubColNameList.Add(New SubsColName("Koli", "Koli"))
            
                SubColNameList.Add(New SubsColName("PengaliKoli", "Pengali Koli"))
            
                SubColNameList.Add(New SubsColName("FlagKoli", "Flag Koli"))
            
                SubColNameList.Add(New SubsColName("Berat", "Berat"))
            
                SubColNameList.Add(New SubsColName("Panjang", "Panjang"))
            
                SubColNameList.Add(New SubsColName("Lebar", "Lebar"))
            
                SubColNameList.Add(New SubsColName("Tinggi", "Tinggi"))
            
                SubColNameList.Add(New SubsColName("BeratDimensi", "Berat Dimensi"))
            
                SubColNameList.Add(New SubsColName("BeratFinal", "Berat Final"))
            
                SubColNameList.Add(New SubsColName("Asuransi", "Asuransi"))
            
                SubColNameList.Add(New SubsColName("NilaiBarang", "Nilai Barang"))
            
                SubColNameList.Add(New SubsColName("BiayaAsuransi", "Biaya Asuransi"))
            
                SubColNameList.Add(New SubsColName("PersenDiskon", "Persen Diskon"))
            
                SubColNameList.Add(New SubsColName("Diskon", "Diskon"))
            
                SubColNameList.Add(New SubsColName("PersenDiskonSpesial", "Persen Diskon Spesial"))
            
                SubColNameList.Add(New SubsColName("DiskonSpesial", "Diskon Spesial"))
            
                SubColNameList.Add(New SubsColName("BiayaKirimDasar", "Biaya Kirim Dasar"))
            
                SubColNameList.Add(New SubsColName("TotalBiayaTanpaAsuransi", "Total Biaya Tanpa Asuransi"))
            
                SubColNameList.Add(New SubsColName("TotalBiayaKirim", "Total Biaya Kirim"))
            
                SubColNameList.Add(New SubsColName("KodeStatus", "Kode Status"))
            
                SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
            
                SubColNameList.Add(New SubsColName("PersenKomisiPengiriman", "Persen Komisi Pengiriman"))
            
                SubColNameList.Add(New SubsColName("NilaiKomisiPengiriman", "Nilai Komisi Pengiriman"))
            
                ' CB, CO, MB and MO are likewise spaced letter by letter, giving "C B", "C O", "M
                ' B" and "M O".
                SubColNameList.Add(New SubsColName("CB", "C B"))
            
                SubColNameList.Add(New SubsColName("CO", "C O"))
            
                SubColNameList.Add(New SubsColName("MB", "M B"))
            
                SubColNameList.Add(New SubsColName("MO", "M O"))
            
                SubColNameList.Add(New SubsColName("KodeAgenPenerima", "Kode Agen Penerima"))
            
                SubColNameList.Add(New SubsColName("KodeKenek", "Kode Kenek"))
            
                SubColNameList.Add(New SubsColName("NoSuratJalan", "No Surat Jalan"))
            
                SubColNameList.Add(New SubsColName("NoKonfirmasiKenek", "No Konfirmasi Kenek"))
            
                SubColNameList.Add(New SubsColName("NoKonfirmasiSuratJalan", "No Konfirmasi Surat Jalan"))
            
                SubColNameList.Add(New SubsColName("PersenKomisiKenek", "Persen Komisi Kenek"))
            
                SubColNameList.Add(New SubsColName("NilaiKomisiKenek", "Nilai Komisi Kenek"))
            
                SubColNameList.Add(New SubsColName("PersenKomisiPenerimaan", "Persen Komisi Penerimaan"))
            
                SubColNameList.Add(New SubsColName("NilaiKomisiPenerimaan", "Nilai Komisi Penerimaan"))
            
                SubColNameList.Add(New SubsColName("NoRekapitulasiKenek", "No Rekapitulasi Kenek"))
            
                SubColNameList.Add(New SubsColName("FlagRekapitulasiKenek", "Flag Rekapitulasi Kenek"))
            
                SubColNameList.Add(New SubsColName("TutupDataKenek", "Tutup Data Kenek"))
            
                SubColNameList.Add(New SubsColName("NoRekapitulasiPengiriman", "No Rekapitulasi Pengiriman"))
            
                SubColNameList.Add(New SubsColName("FlagRekapitulasiPengiriman", "Flag Rekapitulasi Pengiriman"))
            
                SubColNameList.Add(New SubsColName("TutupDataPengiriman", "Tutup Data Pengiriman"))
            
                SubColNameList.Add(New SubsColName("NoRekapitulasiPenerimaan", "No Rekapitulasi Penerimaan"))
            
                SubColNameList.Add(New SubsColName("FlagRekapitulasiPenerimaan", "Flag Rekapitulasi Penerimaan"))
            
                ' The last pair matches the last column added to the table. A new field needs its
                ' pair added here, as well as its column and its value in the row array.
                SubColNameList.Add(New SubsColName("TutupDataPenerimaan", "Tutup Data Penerimaan"))
            
    End Sub

End Class
