' Writes the values held in UpdateRow back to the database by running the SQL text in
' FProcess_PengirimanPaketU with one parameter per column, addressed by the current value of
' pkNoPengiriman. When SqlTransObj is Nothing, the method builds, opens and later closes its own
' command and connection. Otherwise it reloads the command held by SqlTransObj and runs on
' whatever connection that command already has. Both paths fill the same 64 parameters in the same
' order and hand the resulting reader to AssignResult. On success they move pkNoPengiriman to the
' row's new number, and the outcome is both returned and stored in LastExecutionResult.
Imports System.Data.SqlClient

Partial Public Class Process_PengirimanPaket

#Region "Update"
    ''' <summary>
    ''' Update
    ''' </summary>
    ''' <returns>ExecutionResult</returns>
    ''' <remarks>Execute SQL Update</remarks>
    Function Update() As ExecutionResult
        ' With the = operator, Nothing stands for the default value of the key's type, so if the
        ' key is a String an empty string also takes this exit. The early return skips everything
        ' below, including the LastExecutionResult assignment, so that field keeps the previous
        ' call's result. The caller gets a fresh ExecutionResult with nothing filled in, and no
        ' database work is done.
        If pkNoPengiriman = Nothing Then
            Return New ExecutionResult
        End If

        ' x collects the outcome. SQLcmd and SQLResult are declared before the Try so the cleanup
        ' after it can still close the reader and the owned connection when something inside the
        ' Try throws.
        Dim x As New ExecutionResult
        Dim SQLcmd As SqlCommand = Nothing
        Dim SQLResult As SqlDataReader = Nothing
        ' This branch decides ownership. With no SqlTransObj, this method creates the command and
        ' connection and must release them itself. Otherwise it borrows the caller's command and
        ' never opens, closes or disposes its connection.
        If SqlTransObj Is Nothing Then
            SQLcmd = New SqlCommand
            ' A fresh connection is built from ConnectionString on every standalone call, so
            ' nothing from an earlier call carries over on this path.
            SQLcmd.Connection = New SqlConnection(ConnectionString)
            SQLcmd.CommandType = CommandType.Text
            ' Both paths take the timeout from Common.CommandTimeout, so the update is bounded the
            ' same way whether or not it runs through SqlTransObj.
            SQLcmd.CommandTimeout = Common.CommandTimeout
            ' The command is plain text, and the @ names added below are bound to this SQL by
            ' name; renaming a parameter here or in the SQL text breaks that link for the column.
            SQLcmd.CommandText = FProcess_PengirimanPaketU
            ' The connection is opened before the Try, so a failure to connect leaves Update as an
            ' exception instead of a FAILED result, and neither the cleanup nor the
            ' LastExecutionResult assignment below runs.
            SQLcmd.Connection.Open()
        Else
            ' The borrowed command is reconfigured in place. Its type, timeout and text stay set
            ' to this update after the method returns, so a caller reusing it for another
            ' statement has to set them again.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            ' Nothing here opens or checks the caller's connection; it has to be open already,
            ' because ExecuteReader needs an open connection.
            SqlTransObj.SqlCmd.CommandText = FProcess_PengirimanPaketU
        End If

        ' Every step from loading parameters to reading the result sits inside the Try, so any
        ' error there, including one raised by the database, becomes a FAILED result rather than
        ' an exception.
        Try
            ' Only the standalone path calls GetDataByKey with the current key before building its
            ' parameters; the transactional path goes straight to the parameter list.
            If SqlTransObj Is Nothing Then
                'cek apakah terdapat perubahan data
                GetDataByKey(pkNoPengiriman)

                ' Parameters are filled by position, so each Add must come directly before the
                ' assignment that uses the next index. Inserting a column in the middle means
                ' renumbering every later index, here and in the transactional branch alike.
                SQLcmd.Parameters.Add("@pkNoPengiriman", SqlDbType.VarChar)
                ' The key the row currently has comes from pkNoPengiriman, not from UpdateRow.
                ' This is the number the SQL text receives for locating the row.
                SQLcmd.Parameters(0).Value = pkNoPengiriman
                SQLcmd.Parameters.Add("@ppkNoPengiriman", SqlDbType.VarChar)
                ' The number the row should carry afterwards comes from UpdateRow, so both the old
                ' and new numbers reach the SQL. If pkNoPengiriman holds A and
                ' UpdateRow.NoPengiriman holds B, the statement receives A and B, and after
                ' success pkNoPengiriman becomes B. Unlike the columns below, this value is not
                ' mapped to DBNull when it is Nothing.
                SQLcmd.Parameters(1).Value = UpdateRow.NoPengiriman
                SQLcmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
                ' Is Nothing compiles only for reference or nullable types, so every field tested
                ' this way can be empty. IIf then supplies Convert.DBNull, which reaches the
                ' database as NULL instead of a date value.
                SQLcmd.Parameters(2).Value = IIf(UpdateRow.TglPengiriman Is Nothing, Convert.DBNull, UpdateRow.TglPengiriman)
                SQLcmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
                ' The same rule holds for every column from here to index 63, apart from Qty and
                ' Koli: a Nothing value is sent as DBNull, giving NULL, and any other value is
                ' passed through unchanged.
                SQLcmd.Parameters(3).Value = IIf(UpdateRow.TipeCustomer Is Nothing, Convert.DBNull, UpdateRow.TipeCustomer)
                SQLcmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                ' IIf evaluates both of its arguments before choosing, so the property is read
                ' whether or not it is Nothing. The chosen value reaches the parameter typed as
                ' Object.
                SQLcmd.Parameters(4).Value = IIf(UpdateRow.KodeCustomer Is Nothing, Convert.DBNull, UpdateRow.KodeCustomer)
                SQLcmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
                SQLcmd.Parameters(5).Value = IIf(UpdateRow.NamaCustomer Is Nothing, Convert.DBNull, UpdateRow.NamaCustomer)
                SQLcmd.Parameters.Add("@pAlamatCustomer", SqlDbType.VarChar)
                SQLcmd.Parameters(6).Value = IIf(UpdateRow.AlamatCustomer Is Nothing, Convert.DBNull, UpdateRow.AlamatCustomer)
                SQLcmd.Parameters.Add("@pTelpCustomer", SqlDbType.VarChar)
                SQLcmd.Parameters(7).Value = IIf(UpdateRow.TelpCustomer Is Nothing, Convert.DBNull, UpdateRow.TelpCustomer)
                SQLcmd.Parameters.Add("@pEmail", SqlDbType.VarChar)
                SQLcmd.Parameters(8).Value = IIf(UpdateRow.Email Is Nothing, Convert.DBNull, UpdateRow.Email)
                SQLcmd.Parameters.Add("@pPIC", SqlDbType.VarChar)
                SQLcmd.Parameters(9).Value = IIf(UpdateRow.PIC Is Nothing, Convert.DBNull, UpdateRow.PIC)
                SQLcmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
                ' An empty string is not Nothing, so a blank text field is sent as an empty
                ' VarChar, not as NULL.
                SQLcmd.Parameters(10).Value = IIf(UpdateRow.NamaPenerima Is Nothing, Convert.DBNull, UpdateRow.NamaPenerima)
                SQLcmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
                SQLcmd.Parameters(11).Value = IIf(UpdateRow.AlamatPenerima Is Nothing, Convert.DBNull, UpdateRow.AlamatPenerima)
                SQLcmd.Parameters.Add("@pTelpPenerima", SqlDbType.VarChar)
                SQLcmd.Parameters(12).Value = IIf(UpdateRow.TelpPenerima Is Nothing, Convert.DBNull, UpdateRow.TelpPenerima)
                SQLcmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SQLcmd.Parameters(13).Value = IIf(UpdateRow.KodePickup Is Nothing, Convert.DBNull, UpdateRow.KodePickup)
                SQLcmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SQLcmd.Parameters(14).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, Convert.DBNull, UpdateRow.KodeDestinasi)
                SQLcmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
                SQLcmd.Parameters(15).Value = IIf(UpdateRow.KodeProduk Is Nothing, Convert.DBNull, UpdateRow.KodeProduk)
                SQLcmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
                SQLcmd.Parameters(16).Value = IIf(UpdateRow.KodeLayanan Is Nothing, Convert.DBNull, UpdateRow.KodeLayanan)
                SQLcmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
                ' PaketKonten is the last text value before the numeric block; the Int, Float and
                ' Decimal parameters that follow use the same Nothing test.
                SQLcmd.Parameters(17).Value = IIf(UpdateRow.PaketKonten Is Nothing, Convert.DBNull, UpdateRow.PaketKonten)
                ' Qty and Koli are plain Integers, so the Nothing test never holds: they are always
                ' stored as numbers, 0 when unset.
                SQLcmd.Parameters.Add("@pQty", SqlDbType.Int)
                SQLcmd.Parameters(18).Value = IIf(CObj(UpdateRow.Qty) Is Nothing, Convert.DBNull, UpdateRow.Qty)
                SQLcmd.Parameters.Add("@pKoli", SqlDbType.Int)
                SQLcmd.Parameters(19).Value = IIf(CObj(UpdateRow.Koli) Is Nothing, Convert.DBNull, UpdateRow.Koli)
                SQLcmd.Parameters.Add("@pPengaliKoli", SqlDbType.Float)
                ' PengaliKoli is the only Float parameter, so a value such as 1.5 travels as a
                ' double-precision number, while the neighbouring amounts go as Decimal.
                SQLcmd.Parameters(20).Value = IIf(UpdateRow.PengaliKoli Is Nothing, Convert.DBNull, UpdateRow.PengaliKoli)
                SQLcmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
                SQLcmd.Parameters(21).Value = IIf(UpdateRow.FlagKoli Is Nothing, Convert.DBNull, UpdateRow.FlagKoli)
                SQLcmd.Parameters.Add("@pBerat", SqlDbType.Decimal)
                ' With Berat set to 2.5 the parameter receives 2.5; with Berat empty it receives
                ' DBNull, and the column is written as NULL rather than 0.
                SQLcmd.Parameters(22).Value = IIf(UpdateRow.Berat Is Nothing, Convert.DBNull, UpdateRow.Berat)
                SQLcmd.Parameters.Add("@pPanjang", SqlDbType.Decimal)
                SQLcmd.Parameters(23).Value = IIf(UpdateRow.Panjang Is Nothing, Convert.DBNull, UpdateRow.Panjang)
                SQLcmd.Parameters.Add("@pLebar", SqlDbType.Decimal)
                SQLcmd.Parameters(24).Value = IIf(UpdateRow.Lebar Is Nothing, Convert.DBNull, UpdateRow.Lebar)
                SQLcmd.Parameters.Add("@pTinggi", SqlDbType.Decimal)
                SQLcmd.Parameters(25).Value = IIf(UpdateRow.Tinggi Is Nothing, Convert.DBNull, UpdateRow.Tinggi)
                SQLcmd.Parameters.Add("@pBeratDimensi", SqlDbType.Decimal)
                SQLcmd.Parameters(26).Value = IIf(UpdateRow.BeratDimensi Is Nothing, Convert.DBNull, UpdateRow.BeratDimensi)
                SQLcmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
                SQLcmd.Parameters(27).Value = IIf(UpdateRow.BeratFinal Is Nothing, Convert.DBNull, UpdateRow.BeratFinal)
                SQLcmd.Parameters.Add("@pAsuransi", SqlDbType.VarChar)
                SQLcmd.Parameters(28).Value = IIf(UpdateRow.Asuransi Is Nothing, Convert.DBNull, UpdateRow.Asuransi)
                SQLcmd.Parameters.Add("@pNilaiBarang", SqlDbType.Decimal)
                SQLcmd.Parameters(29).Value = IIf(UpdateRow.NilaiBarang Is Nothing, Convert.DBNull, UpdateRow.NilaiBarang)
                SQLcmd.Parameters.Add("@pBiayaAsuransi", SqlDbType.Decimal)
                ' Amounts such as this one are passed exactly as UpdateRow holds them; nothing in
                ' this method computes or checks totals, discounts or commissions before they are
                ' written.
                SQLcmd.Parameters(30).Value = IIf(UpdateRow.BiayaAsuransi Is Nothing, Convert.DBNull, UpdateRow.BiayaAsuransi)
                SQLcmd.Parameters.Add("@pPersenDiskon", SqlDbType.Decimal)
                SQLcmd.Parameters(31).Value = IIf(UpdateRow.PersenDiskon Is Nothing, Convert.DBNull, UpdateRow.PersenDiskon)
                SQLcmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
                SQLcmd.Parameters(32).Value = IIf(UpdateRow.Diskon Is Nothing, Convert.DBNull, UpdateRow.Diskon)
                SQLcmd.Parameters.Add("@pPersenDiskonSpesial", SqlDbType.Decimal)
                SQLcmd.Parameters(33).Value = IIf(UpdateRow.PersenDiskonSpesial Is Nothing, Convert.DBNull, UpdateRow.PersenDiskonSpesial)
                SQLcmd.Parameters.Add("@pDiskonSpesial", SqlDbType.Decimal)
                SQLcmd.Parameters(34).Value = IIf(UpdateRow.DiskonSpesial Is Nothing, Convert.DBNull, UpdateRow.DiskonSpesial)
                SQLcmd.Parameters.Add("@pBiayaKirimDasar", SqlDbType.Decimal)
                SQLcmd.Parameters(35).Value = IIf(UpdateRow.BiayaKirimDasar Is Nothing, Convert.DBNull, UpdateRow.BiayaKirimDasar)
                SQLcmd.Parameters.Add("@pTotalBiayaTanpaAsuransi", SqlDbType.Decimal)
                SQLcmd.Parameters(36).Value = IIf(UpdateRow.TotalBiayaTanpaAsuransi Is Nothing, Convert.DBNull, UpdateRow.TotalBiayaTanpaAsuransi)
                SQLcmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
                SQLcmd.Parameters(37).Value = IIf(UpdateRow.TotalBiayaKirim Is Nothing, Convert.DBNull, UpdateRow.TotalBiayaKirim)
                SQLcmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
                SQLcmd.Parameters(38).Value = IIf(UpdateRow.KodeStatus Is Nothing, Convert.DBNull, UpdateRow.KodeStatus)
                SQLcmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SQLcmd.Parameters(39).Value = IIf(UpdateRow.KodeAgen Is Nothing, Convert.DBNull, UpdateRow.KodeAgen)
                SQLcmd.Parameters.Add("@pPersenKomisiPengiriman", SqlDbType.Decimal)
                SQLcmd.Parameters(40).Value = IIf(UpdateRow.PersenKomisiPengiriman Is Nothing, Convert.DBNull, UpdateRow.PersenKomisiPengiriman)
                SQLcmd.Parameters.Add("@pNilaiKomisiPengiriman", SqlDbType.Decimal)
                SQLcmd.Parameters(41).Value = IIf(UpdateRow.NilaiKomisiPengiriman Is Nothing, Convert.DBNull, UpdateRow.NilaiKomisiPengiriman)
                SQLcmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SQLcmd.Parameters(42).Value = IIf(UpdateRow.CB Is Nothing, Convert.DBNull, UpdateRow.CB)
                SQLcmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                ' Like TglPengiriman, these DateTime parameters are written as NULL when the field
                ' is empty.
                SQLcmd.Parameters(43).Value = IIf(UpdateRow.CO Is Nothing, Convert.DBNull, UpdateRow.CO)
                SQLcmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SQLcmd.Parameters(44).Value = IIf(UpdateRow.MB Is Nothing, Convert.DBNull, UpdateRow.MB)
                SQLcmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SQLcmd.Parameters(45).Value = IIf(UpdateRow.MO Is Nothing, Convert.DBNull, UpdateRow.MO)
                SQLcmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                SQLcmd.Parameters(46).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, Convert.DBNull, UpdateRow.KodeAgenPenerima)
                SQLcmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                SQLcmd.Parameters(47).Value = IIf(UpdateRow.KodeKenek Is Nothing, Convert.DBNull, UpdateRow.KodeKenek)
                SQLcmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SQLcmd.Parameters(48).Value = IIf(UpdateRow.NoSuratJalan Is Nothing, Convert.DBNull, UpdateRow.NoSuratJalan)
                SQLcmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                SQLcmd.Parameters(49).Value = IIf(UpdateRow.NoKonfirmasiKenek Is Nothing, Convert.DBNull, UpdateRow.NoKonfirmasiKenek)
                SQLcmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                ' Text and decimal parameters keep alternating in the order the SQL text and the
                ' transactional branch expect; the index, not the name, is what links each
                ' assignment to its Add.
                SQLcmd.Parameters(50).Value = IIf(UpdateRow.NoKonfirmasiSuratJalan Is Nothing, Convert.DBNull, UpdateRow.NoKonfirmasiSuratJalan)
                SQLcmd.Parameters.Add("@pPersenKomisiKenek", SqlDbType.Decimal)
                SQLcmd.Parameters(51).Value = IIf(UpdateRow.PersenKomisiKenek Is Nothing, Convert.DBNull, UpdateRow.PersenKomisiKenek)
                SQLcmd.Parameters.Add("@pNilaiKomisiKenek", SqlDbType.Decimal)
                SQLcmd.Parameters(52).Value = IIf(UpdateRow.NilaiKomisiKenek Is Nothing, Convert.DBNull, UpdateRow.NilaiKomisiKenek)
                SQLcmd.Parameters.Add("@pPersenKomisiPenerimaan", SqlDbType.Decimal)
                SQLcmd.Parameters(53).Value = IIf(UpdateRow.PersenKomisiPenerimaan Is Nothing, Convert.DBNull, UpdateRow.PersenKomisiPenerimaan)
                SQLcmd.Parameters.Add("@pNilaiKomisiPenerimaan", SqlDbType.Decimal)
                SQLcmd.Parameters(54).Value = IIf(UpdateRow.NilaiKomisiPenerimaan Is Nothing, Convert.DBNull, UpdateRow.NilaiKomisiPenerimaan)
                SQLcmd.Parameters.Add("@pNoRekapitulasiKenek", SqlDbType.VarChar)
                SQLcmd.Parameters(55).Value = IIf(UpdateRow.NoRekapitulasiKenek Is Nothing, Convert.DBNull, UpdateRow.NoRekapitulasiKenek)
                SQLcmd.Parameters.Add("@pFlagRekapitulasiKenek", SqlDbType.VarChar)
                SQLcmd.Parameters(56).Value = IIf(UpdateRow.FlagRekapitulasiKenek Is Nothing, Convert.DBNull, UpdateRow.FlagRekapitulasiKenek)
                SQLcmd.Parameters.Add("@pTutupDataKenek", SqlDbType.VarChar)
                SQLcmd.Parameters(57).Value = IIf(UpdateRow.TutupDataKenek Is Nothing, Convert.DBNull, UpdateRow.TutupDataKenek)
                SQLcmd.Parameters.Add("@pNoRekapitulasiPengiriman", SqlDbType.VarChar)
                SQLcmd.Parameters(58).Value = IIf(UpdateRow.NoRekapitulasiPengiriman Is Nothing, Convert.DBNull, UpdateRow.NoRekapitulasiPengiriman)
                SQLcmd.Parameters.Add("@pFlagRekapitulasiPengiriman", SqlDbType.VarChar)
                SQLcmd.Parameters(59).Value = IIf(UpdateRow.FlagRekapitulasiPengiriman Is Nothing, Convert.DBNull, UpdateRow.FlagRekapitulasiPengiriman)
                SQLcmd.Parameters.Add("@pTutupDataPengiriman", SqlDbType.VarChar)
                SQLcmd.Parameters(60).Value = IIf(UpdateRow.TutupDataPengiriman Is Nothing, Convert.DBNull, UpdateRow.TutupDataPengiriman)
                SQLcmd.Parameters.Add("@pNoRekapitulasiPenerimaan", SqlDbType.VarChar)
                SQLcmd.Parameters(61).Value = IIf(UpdateRow.NoRekapitulasiPenerimaan Is Nothing, Convert.DBNull, UpdateRow.NoRekapitulasiPenerimaan)
                SQLcmd.Parameters.Add("@pFlagRekapitulasiPenerimaan", SqlDbType.VarChar)
                SQLcmd.Parameters(62).Value = IIf(UpdateRow.FlagRekapitulasiPenerimaan Is Nothing, Convert.DBNull, UpdateRow.FlagRekapitulasiPenerimaan)
                SQLcmd.Parameters.Add("@pTutupDataPenerimaan", SqlDbType.VarChar)
                ' Index 63 is the last parameter, making 64 in all, and the transactional branch
                ' must end on the same parameter at the same index.
                SQLcmd.Parameters(63).Value = IIf(UpdateRow.TutupDataPenerimaan Is Nothing, Convert.DBNull, UpdateRow.TutupDataPenerimaan)

                ' The update runs through ExecuteReader with CommandBehaviour, so any rows the SQL
                ' text returns can be handed to AssignResult below. The transactional path calls
                ' ExecuteReader without that argument.
                SQLResult = SQLcmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command may still hold parameters from an earlier statement. Without
                ' Clear, the new ones would be appended after the old ones, names would repeat,
                ' and Parameters(0) would point at an old parameter instead of @pkNoPengiriman.
                SqlTransObj.SqlCmd.Parameters.Clear()
                ' From here the list mirrors the standalone branch index for index, so an edit to
                ' one list has to be copied to the other.
                SqlTransObj.SqlCmd.Parameters.Add("@pkNoPengiriman", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkNoPengiriman
                SqlTransObj.SqlCmd.Parameters.Add("@ppkNoPengiriman", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.NoPengiriman
                SqlTransObj.SqlCmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.TglPengiriman Is Nothing, Convert.DBNull, UpdateRow.TglPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.TipeCustomer Is Nothing, Convert.DBNull, UpdateRow.TipeCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.KodeCustomer Is Nothing, Convert.DBNull, UpdateRow.KodeCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.NamaCustomer Is Nothing, Convert.DBNull, UpdateRow.NamaCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pAlamatCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.AlamatCustomer Is Nothing, Convert.DBNull, UpdateRow.AlamatCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pTelpCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.TelpCustomer Is Nothing, Convert.DBNull, UpdateRow.TelpCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pEmail", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.Email Is Nothing, Convert.DBNull, UpdateRow.Email)
                SqlTransObj.SqlCmd.Parameters.Add("@pPIC", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.PIC Is Nothing, Convert.DBNull, UpdateRow.PIC)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.NamaPenerima Is Nothing, Convert.DBNull, UpdateRow.NamaPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.AlamatPenerima Is Nothing, Convert.DBNull, UpdateRow.AlamatPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pTelpPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.TelpPenerima Is Nothing, Convert.DBNull, UpdateRow.TelpPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.KodePickup Is Nothing, Convert.DBNull, UpdateRow.KodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, Convert.DBNull, UpdateRow.KodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(UpdateRow.KodeProduk Is Nothing, Convert.DBNull, UpdateRow.KodeProduk)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.KodeLayanan Is Nothing, Convert.DBNull, UpdateRow.KodeLayanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(UpdateRow.PaketKonten Is Nothing, Convert.DBNull, UpdateRow.PaketKonten)
                SqlTransObj.SqlCmd.Parameters.Add("@pQty", SqlDbType.Int)
                ' Qty and Koli are boxed by CObj here just as in the standalone branch, so they
                ' are always sent as numbers.
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(CObj(UpdateRow.Qty) Is Nothing, Convert.DBNull, UpdateRow.Qty)
                SqlTransObj.SqlCmd.Parameters.Add("@pKoli", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(CObj(UpdateRow.Koli) Is Nothing, Convert.DBNull, UpdateRow.Koli)
                SqlTransObj.SqlCmd.Parameters.Add("@pPengaliKoli", SqlDbType.Float)
                SqlTransObj.SqlCmd.Parameters(20).Value = IIf(UpdateRow.PengaliKoli Is Nothing, Convert.DBNull, UpdateRow.PengaliKoli)
                SqlTransObj.SqlCmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(21).Value = IIf(UpdateRow.FlagKoli Is Nothing, Convert.DBNull, UpdateRow.FlagKoli)
                SqlTransObj.SqlCmd.Parameters.Add("@pBerat", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(22).Value = IIf(UpdateRow.Berat Is Nothing, Convert.DBNull, UpdateRow.Berat)
                SqlTransObj.SqlCmd.Parameters.Add("@pPanjang", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(23).Value = IIf(UpdateRow.Panjang Is Nothing, Convert.DBNull, UpdateRow.Panjang)
                SqlTransObj.SqlCmd.Parameters.Add("@pLebar", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(24).Value = IIf(UpdateRow.Lebar Is Nothing, Convert.DBNull, UpdateRow.Lebar)
                SqlTransObj.SqlCmd.Parameters.Add("@pTinggi", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(25).Value = IIf(UpdateRow.Tinggi Is Nothing, Convert.DBNull, UpdateRow.Tinggi)
                SqlTransObj.SqlCmd.Parameters.Add("@pBeratDimensi", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(26).Value = IIf(UpdateRow.BeratDimensi Is Nothing, Convert.DBNull, UpdateRow.BeratDimensi)
                SqlTransObj.SqlCmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(27).Value = IIf(UpdateRow.BeratFinal Is Nothing, Convert.DBNull, UpdateRow.BeratFinal)
                SqlTransObj.SqlCmd.Parameters.Add("@pAsuransi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(28).Value = IIf(UpdateRow.Asuransi Is Nothing, Convert.DBNull, UpdateRow.Asuransi)
                SqlTransObj.SqlCmd.Parameters.Add("@pNilaiBarang", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(29).Value = IIf(UpdateRow.NilaiBarang Is Nothing, Convert.DBNull, UpdateRow.NilaiBarang)
                SqlTransObj.SqlCmd.Parameters.Add("@pBiayaAsuransi", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(30).Value = IIf(UpdateRow.BiayaAsuransi Is Nothing, Convert.DBNull, UpdateRow.BiayaAsuransi)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenDiskon", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(31).Value = IIf(UpdateRow.PersenDiskon Is Nothing, Convert.DBNull, UpdateRow.PersenDiskon)
                SqlTransObj.SqlCmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(32).Value = IIf(UpdateRow.Diskon Is Nothing, Convert.DBNull, UpdateRow.Diskon)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenDiskonSpesial", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(33).Value = IIf(UpdateRow.PersenDiskonSpesial Is Nothing, Convert.DBNull, UpdateRow.PersenDiskonSpesial)
                SqlTransObj.SqlCmd.Parameters.Add("@pDiskonSpesial", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(34).Value = IIf(UpdateRow.DiskonSpesial Is Nothing, Convert.DBNull, UpdateRow.DiskonSpesial)
                SqlTransObj.SqlCmd.Parameters.Add("@pBiayaKirimDasar", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(35).Value = IIf(UpdateRow.BiayaKirimDasar Is Nothing, Convert.DBNull, UpdateRow.BiayaKirimDasar)
                SqlTransObj.SqlCmd.Parameters.Add("@pTotalBiayaTanpaAsuransi", SqlDbType.Decimal)
                ' The transactional list sends the same values as the standalone one, so a row
                ' updated inside SqlTransObj ends up identical to one updated on its own
                ' connection.
                SqlTransObj.SqlCmd.Parameters(36).Value = IIf(UpdateRow.TotalBiayaTanpaAsuransi Is Nothing, Convert.DBNull, UpdateRow.TotalBiayaTanpaAsuransi)
                SqlTransObj.SqlCmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(37).Value = IIf(UpdateRow.TotalBiayaKirim Is Nothing, Convert.DBNull, UpdateRow.TotalBiayaKirim)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(38).Value = IIf(UpdateRow.KodeStatus Is Nothing, Convert.DBNull, UpdateRow.KodeStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(39).Value = IIf(UpdateRow.KodeAgen Is Nothing, Convert.DBNull, UpdateRow.KodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenKomisiPengiriman", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(40).Value = IIf(UpdateRow.PersenKomisiPengiriman Is Nothing, Convert.DBNull, UpdateRow.PersenKomisiPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pNilaiKomisiPengiriman", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(41).Value = IIf(UpdateRow.NilaiKomisiPengiriman Is Nothing, Convert.DBNull, UpdateRow.NilaiKomisiPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(42).Value = IIf(UpdateRow.CB Is Nothing, Convert.DBNull, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(43).Value = IIf(UpdateRow.CO Is Nothing, Convert.DBNull, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(44).Value = IIf(UpdateRow.MB Is Nothing, Convert.DBNull, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(45).Value = IIf(UpdateRow.MO Is Nothing, Convert.DBNull, UpdateRow.MO)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(46).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, Convert.DBNull, UpdateRow.KodeAgenPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(47).Value = IIf(UpdateRow.KodeKenek Is Nothing, Convert.DBNull, UpdateRow.KodeKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(48).Value = IIf(UpdateRow.NoSuratJalan Is Nothing, Convert.DBNull, UpdateRow.NoSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(49).Value = IIf(UpdateRow.NoKonfirmasiKenek Is Nothing, Convert.DBNull, UpdateRow.NoKonfirmasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(50).Value = IIf(UpdateRow.NoKonfirmasiSuratJalan Is Nothing, Convert.DBNull, UpdateRow.NoKonfirmasiSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenKomisiKenek", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(51).Value = IIf(UpdateRow.PersenKomisiKenek Is Nothing, Convert.DBNull, UpdateRow.PersenKomisiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNilaiKomisiKenek", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(52).Value = IIf(UpdateRow.NilaiKomisiKenek Is Nothing, Convert.DBNull, UpdateRow.NilaiKomisiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenKomisiPenerimaan", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(53).Value = IIf(UpdateRow.PersenKomisiPenerimaan Is Nothing, Convert.DBNull, UpdateRow.PersenKomisiPenerimaan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNilaiKomisiPenerimaan", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(54).Value = IIf(UpdateRow.NilaiKomisiPenerimaan Is Nothing, Convert.DBNull, UpdateRow.NilaiKomisiPenerimaan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoRekapitulasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(55).Value = IIf(UpdateRow.NoRekapitulasiKenek Is Nothing, Convert.DBNull, UpdateRow.NoRekapitulasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pFlagRekapitulasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(56).Value = IIf(UpdateRow.FlagRekapitulasiKenek Is Nothing, Convert.DBNull, UpdateRow.FlagRekapitulasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pTutupDataKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(57).Value = IIf(UpdateRow.TutupDataKenek Is Nothing, Convert.DBNull, UpdateRow.TutupDataKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoRekapitulasiPengiriman", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(58).Value = IIf(UpdateRow.NoRekapitulasiPengiriman Is Nothing, Convert.DBNull, UpdateRow.NoRekapitulasiPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pFlagRekapitulasiPengiriman", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(59).Value = IIf(UpdateRow.FlagRekapitulasiPengiriman Is Nothing, Convert.DBNull, UpdateRow.FlagRekapitulasiPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pTutupDataPengiriman", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(60).Value = IIf(UpdateRow.TutupDataPengiriman Is Nothing, Convert.DBNull, UpdateRow.TutupDataPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoRekapitulasiPenerimaan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(61).Value = IIf(UpdateRow.NoRekapitulasiPenerimaan Is Nothing, Convert.DBNull, UpdateRow.NoRekapitulasiPenerimaan)
                SqlTransObj.SqlCmd.Parameters.Add("@pFlagRekapitulasiPenerimaan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(62).Value = IIf(UpdateRow.FlagRekapitulasiPenerimaan Is Nothing, Convert.DBNull, UpdateRow.FlagRekapitulasiPenerimaan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTutupDataPenerimaan", SqlDbType.VarChar)
                ' This assignment at index 63 completes the same 64-parameter set that the
                ' standalone branch builds.
                SqlTransObj.SqlCmd.Parameters(63).Value = IIf(UpdateRow.TutupDataPenerimaan Is Nothing, Convert.DBNull, UpdateRow.TutupDataPenerimaan)

                ' No CommandBehaviour is passed here, so the reader uses the default behaviour,
                ' and closing it does not close the caller's connection.
                SQLResult = SqlTransObj.SqlCmd.ExecuteReader()
            End If

            ' AssignResult reads from the open reader, and its return value becomes IsHasResult,
            ' so the reader has to stay open until that call finishes. Closing it right after
            ' frees the connection, which cannot run another command while a reader is open unless
            ' multiple active result sets are enabled.
            x.IsHasResult = AssignResult(SQLResult)
            SQLResult.Close()
            ' Setting SQLResult to Nothing tells the check after the Try that the reader is
            ' already closed, so it is not closed twice on success.
            SQLResult = Nothing
            ' The key moves only after the statement and AssignResult succeed. If anything above
            ' threw, pkNoPengiriman still holds the old number, and a repeated call addresses the
            ' same row as before.
            pkNoPengiriman = UpdateRow.NoPengiriman
            ' SUCCESS is set last, so it marks only a call in which every step above completed.
            x.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            ' Only the message is kept; the exception object and its stack trace are dropped. The
            ' caller learns of the error through Result and MessageException alone.
            x.MessageException = ex.Message
            x.Result = RESULTTYPE.FAILED
        End Try

        ' This is reached with an open reader only when AssignResult threw after ExecuteReader
        ' succeeded. When ExecuteReader itself failed, SQLResult is still Nothing and there is
        ' nothing to close.
        If SQLResult IsNot Nothing Then
            SQLResult.Close()
        End If

        ' Only the command and connection this method created are closed and disposed. The
        ' caller's command is left for the caller.
        If SqlTransObj Is Nothing Then
            ' The connection is closed explicitly because disposing the command does not close it.
            ' Both calls sit outside the Try, so they also run after a failure, as long as the
            ' connection was opened.
            SQLcmd.Connection.Close()
            SQLcmd.Dispose()
        End If

        ' LastExecutionResult is set on both the success and failure paths, so it always equals
        ' the returned value from any call that got past the empty-key check.
        LastExecutionResult = x
        Return x
    End Function
#End Region

End Class
