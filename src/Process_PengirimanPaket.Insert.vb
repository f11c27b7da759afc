' Runs the command text held in FProcess_PengirimanPaketI with sixty-three typed parameters, and
' turns each argument that is Nothing into a database null. Insert either builds its own command
' on a new connection from ConnectionString, or, when SqlTransObj is set, reuses
' SqlTransObj.SqlCmd and leaves that command's connection open. After execution the reader goes to
' AssignResult. The outcome is packed into an ExecutionResult, which is both returned and kept in
' LastExecutionResult. Errors raised while binding parameters or executing are caught and reported
' through that result instead of being thrown.
Imports System
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class Process_PengirimanPaket

    ''' <summary>
    ''' Every parameter is typed Object so that callers can pass Nothing for any field. The
    ''' arguments are bound in the order they are declared here. A failure during execution shows up
    ''' as RESULTTYPE.FAILED with MessageException set, not as an exception. A failure while opening
    ''' the own connection, however, happens outside the Try and reaches the caller directly.
    ''' </summary>
    Public Function Insert(ByVal pNoPengiriman As Object, ByVal pTglPengiriman As Object, ByVal pTipeCustomer As Object, ByVal pKodeCustomer As Object, ByVal pNamaCustomer As Object, ByVal pAlamatCustomer As Object, ByVal pTelpCustomer As Object, ByVal pEmail As Object, ByVal pPIC As Object, ByVal pNamaPenerima As Object, ByVal pAlamatPenerima As Object, ByVal pTelpPenerima As Object, ByVal pKodePickup As Object, ByVal pKodeDestinasi As Object, ByVal pKodeProduk As Object, ByVal pKodeLayanan As Object, ByVal pPaketKonten As Object, ByVal pQty As Object, ByVal pKoli As Object, ByVal pPengaliKoli As Object, ByVal pFlagKoli As Object, ByVal pBerat As Object, ByVal pPanjang As Object, ByVal pLebar As Object, ByVal pTinggi As Object, ByVal pBeratDimensi As Object, ByVal pBeratFinal As Object, ByVal pAsuransi As Object, ByVal pNilaiBarang As Object, ByVal pBiayaAsuransi As Object, ByVal pPersenDiskon As Object, ByVal pDiskon As Object, ByVal pPersenDiskonSpesial As Object, ByVal pDiskonSpesial As Object, ByVal pBiayaKirimDasar As Object, ByVal pTotalBiayaTanpaAsuransi As Object, ByVal pTotalBiayaKirim As Object, ByVal pKodeStatus As Object, ByVal pKodeAgen As Object, ByVal pPersenKomisiPengiriman As Object, ByVal pNilaiKomisiPengiriman As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object, ByVal pKodeAgenPenerima As Object, ByVal pKodeKenek As Object, ByVal pNoSuratJalan As Object, ByVal pNoKonfirmasiKenek As Object, ByVal pNoKonfirmasiSuratJalan As Object, ByVal pPersenKomisiKenek As Object, ByVal pNilaiKomisiKenek As Object, ByVal pPersenKomisiPenerimaan As Object, ByVal pNilaiKomisiPenerimaan As Object, ByVal pNoRekapitulasiKenek As Object, ByVal pFlagRekapitulasiKenek As Object, ByVal pTutupDataKenek As Object, ByVal pNoRekapitulasiPengiriman As Object, ByVal pFlagRekapitulasiPengiriman As Object, ByVal pTutupDataPengiriman As Object, ByVal pNoRekapitulasiPenerimaan As Object, ByVal pFlagRekapitulasiPenerimaan As Object, ByVal pTutupDataPenerimaan As Object) As ExecutionResult
        ' Both paths of the Try fill this in. IsHasResult is set only when execution and
        ' AssignResult succeed, so after a failure it keeps whatever default ExecutionResult gives
        ' it.
        Dim oRes As New ExecutionResult
        ' This stays Nothing when SqlTransObj is set. Every later use of sCmd is guarded by the
        ' same SqlTransObj Is Nothing test, so the three checks in this method must keep matching
        ' conditions.
        Dim sCmd As SqlClient.SqlCommand = Nothing
        ' Declared outside the Try so that the Catch can close a reader that was already opened
        ' when the failure happened.
        Dim oReader As SqlClient.SqlDataReader = Nothing

        '/ Make sure what kind of process to handle
        If (SqlTransObj Is Nothing) Then
            ' Own-connection mode. A freshly created command starts with an empty parameter
            ' collection, so this path needs no Parameters.Clear, unlike the shared branch.
            sCmd = New SqlClient.SqlCommand
            ' This connection belongs to this call alone. It is closed and the command disposed
            ' after the Try, whatever the outcome.
            sCmd.Connection = New SqlConnection(ConnectionString)
            sCmd.CommandType = CommandType.Text
            ' The same Common.CommandTimeout value is applied on both branches, so changing it
            ' affects this insert whether or not a shared command is used.
            sCmd.CommandTimeout = Common.CommandTimeout
            ' The command type is Text, and SqlClient matches parameters by name. The text in
            ' FProcess_PengirimanPaketI must therefore use the same sixty-three @p names that are
            ' bound below.
            sCmd.CommandText = FProcess_PengirimanPaketI
            ' Open runs before the Try. A bad connection string or an unreachable server therefore
            ' throws straight to the caller instead of producing a FAILED result, and
            ' LastExecutionResult is not updated.
            sCmd.Connection.Open()
        Else
            ' Shared-command mode. The command object and its connection come from SqlTransObj;
            ' only the type, timeout and text are overwritten here.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            ' Type, timeout and text are set again on every call, because an earlier call through
            ' the same shared command may have left other values on it.
            SqlTransObj.SqlCmd.CommandText = FProcess_PengirimanPaketI
        End If

        ' Everything from parameter binding through reading the result is guarded. An exception
        ' anywhere in this block becomes a FAILED ExecutionResult instead of propagating.
        Try

            ' Both branches bind the identical list, @pNoPengiriman through @pTutupDataPenerimaan,
            ' at indexes 0 to 62. Adding or removing a field means changing the signature and both
            ' lists in step.
            If (SqlTransObj Is Nothing) Then
                ' Each pair of lines adds a typed parameter and then sets its value by position,
                ' so the index on the second line must equal the number of Adds before it. IIf
                ' maps only Nothing to DBNull.Value and passes every other value unchanged, so an
                ' empty string is sent as an empty string, not as NULL. No Size is given, so
                ' SqlClient takes each length from the value itself.
                sCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                sCmd.Parameters(0).Value = IIf(pNoPengiriman Is Nothing, DBNull.Value, pNoPengiriman)
                sCmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
                ' The value is not converted here. An object that cannot become a DateTime fails
                ' only when the command executes, and the Catch then turns it into a FAILED
                ' result.
                sCmd.Parameters(1).Value = IIf(pTglPengiriman Is Nothing, DBNull.Value, pTglPengiriman)
                sCmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
                sCmd.Parameters(2).Value = IIf(pTipeCustomer Is Nothing, DBNull.Value, pTipeCustomer)
                sCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                sCmd.Parameters(3).Value = IIf(pKodeCustomer Is Nothing, DBNull.Value, pKodeCustomer)
                sCmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
                sCmd.Parameters(4).Value = IIf(pNamaCustomer Is Nothing, DBNull.Value, pNamaCustomer)
                sCmd.Parameters.Add("@pAlamatCustomer", SqlDbType.VarChar)
                sCmd.Parameters(5).Value = IIf(pAlamatCustomer Is Nothing, DBNull.Value, pAlamatCustomer)
                sCmd.Parameters.Add("@pTelpCustomer", SqlDbType.VarChar)
                sCmd.Parameters(6).Value = IIf(pTelpCustomer Is Nothing, DBNull.Value, pTelpCustomer)
                sCmd.Parameters.Add("@pEmail", SqlDbType.VarChar)
                sCmd.Parameters(7).Value = IIf(pEmail Is Nothing, DBNull.Value, pEmail)
                sCmd.Parameters.Add("@pPIC", SqlDbType.VarChar)
                sCmd.Parameters(8).Value = IIf(pPIC Is Nothing, DBNull.Value, pPIC)
                sCmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
                sCmd.Parameters(9).Value = IIf(pNamaPenerima Is Nothing, DBNull.Value, pNamaPenerima)
                sCmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
                sCmd.Parameters(10).Value = IIf(pAlamatPenerima Is Nothing, DBNull.Value, pAlamatPenerima)
                sCmd.Parameters.Add("@pTelpPenerima", SqlDbType.VarChar)
                sCmd.Parameters(11).Value = IIf(pTelpPenerima Is Nothing, DBNull.Value, pTelpPenerima)
                sCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                sCmd.Parameters(12).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                sCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                sCmd.Parameters(13).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                sCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
                sCmd.Parameters(14).Value = IIf(pKodeProduk Is Nothing, DBNull.Value, pKodeProduk)
                sCmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
                sCmd.Parameters(15).Value = IIf(pKodeLayanan Is Nothing, DBNull.Value, pKodeLayanan)
                sCmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
                sCmd.Parameters(16).Value = IIf(pPaketKonten Is Nothing, DBNull.Value, pPaketKonten)
                ' For example, pQty = 3 binds 3 as Int, while pQty = Nothing binds DBNull.Value,
                ' which the command text receives as NULL.
                sCmd.Parameters.Add("@pQty", SqlDbType.Int)
                sCmd.Parameters(17).Value = IIf(pQty Is Nothing, DBNull.Value, pQty)
                sCmd.Parameters.Add("@pKoli", SqlDbType.Int)
                sCmd.Parameters(18).Value = IIf(pKoli Is Nothing, DBNull.Value, pKoli)
                ' @pPengaliKoli is the only Float parameter; the neighbouring numeric fields use
                ' Int or Decimal, so whatever is passed here is sent as a double.
                sCmd.Parameters.Add("@pPengaliKoli", SqlDbType.Float)
                sCmd.Parameters(19).Value = IIf(pPengaliKoli Is Nothing, DBNull.Value, pPengaliKoli)
                sCmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
                sCmd.Parameters(20).Value = IIf(pFlagKoli Is Nothing, DBNull.Value, pFlagKoli)
                ' The Decimal parameters from here onward set no Precision or Scale, so SqlClient
                ' derives them from each value passed in rather than from a fixed column
                ' definition.
                sCmd.Parameters.Add("@pBerat", SqlDbType.Decimal)
                sCmd.Parameters(21).Value = IIf(pBerat Is Nothing, DBNull.Value, pBerat)
                sCmd.Parameters.Add("@pPanjang", SqlDbType.Decimal)
                sCmd.Parameters(22).Value = IIf(pPanjang Is Nothing, DBNull.Value, pPanjang)
                sCmd.Parameters.Add("@pLebar", SqlDbType.Decimal)
                sCmd.Parameters(23).Value = IIf(pLebar Is Nothing, DBNull.Value, pLebar)
                sCmd.Parameters.Add("@pTinggi", SqlDbType.Decimal)
                sCmd.Parameters(24).Value = IIf(pTinggi Is Nothing, DBNull.Value, pTinggi)
                sCmd.Parameters.Add("@pBeratDimensi", SqlDbType.Decimal)
                sCmd.Parameters(25).Value = IIf(pBeratDimensi Is Nothing, DBNull.Value, pBeratDimensi)
                sCmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
                sCmd.Parameters(26).Value = IIf(pBeratFinal Is Nothing, DBNull.Value, pBeratFinal)
                sCmd.Parameters.Add("@pAsuransi", SqlDbType.VarChar)
                sCmd.Parameters(27).Value = IIf(pAsuransi Is Nothing, DBNull.Value, pAsuransi)
                sCmd.Parameters.Add("@pNilaiBarang", SqlDbType.Decimal)
                sCmd.Parameters(28).Value = IIf(pNilaiBarang Is Nothing, DBNull.Value, pNilaiBarang)
                sCmd.Parameters.Add("@pBiayaAsuransi", SqlDbType.Decimal)
                sCmd.Parameters(29).Value = IIf(pBiayaAsuransi Is Nothing, DBNull.Value, pBiayaAsuransi)
                sCmd.Parameters.Add("@pPersenDiskon", SqlDbType.Decimal)
                sCmd.Parameters(30).Value = IIf(pPersenDiskon Is Nothing, DBNull.Value, pPersenDiskon)
                sCmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
                sCmd.Parameters(31).Value = IIf(pDiskon Is Nothing, DBNull.Value, pDiskon)
                sCmd.Parameters.Add("@pPersenDiskonSpesial", SqlDbType.Decimal)
                sCmd.Parameters(32).Value = IIf(pPersenDiskonSpesial Is Nothing, DBNull.Value, pPersenDiskonSpesial)
                sCmd.Parameters.Add("@pDiskonSpesial", SqlDbType.Decimal)
                sCmd.Parameters(33).Value = IIf(pDiskonSpesial Is Nothing, DBNull.Value, pDiskonSpesial)
                sCmd.Parameters.Add("@pBiayaKirimDasar", SqlDbType.Decimal)
                sCmd.Parameters(34).Value = IIf(pBiayaKirimDasar Is Nothing, DBNull.Value, pBiayaKirimDasar)
                sCmd.Parameters.Add("@pTotalBiayaTanpaAsuransi", SqlDbType.Decimal)
                sCmd.Parameters(35).Value = IIf(pTotalBiayaTanpaAsuransi Is Nothing, DBNull.Value, pTotalBiayaTanpaAsuransi)
                sCmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
                sCmd.Parameters(36).Value = IIf(pTotalBiayaKirim Is Nothing, DBNull.Value, pTotalBiayaKirim)
                sCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
                sCmd.Parameters(37).Value = IIf(pKodeStatus Is Nothing, DBNull.Value, pKodeStatus)
                sCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                sCmd.Parameters(38).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                sCmd.Parameters.Add("@pPersenKomisiPengiriman", SqlDbType.Decimal)
                sCmd.Parameters(39).Value = IIf(pPersenKomisiPengiriman Is Nothing, DBNull.Value, pPersenKomisiPengiriman)
                sCmd.Parameters.Add("@pNilaiKomisiPengiriman", SqlDbType.Decimal)
                sCmd.Parameters(40).Value = IIf(pNilaiKomisiPengiriman Is Nothing, DBNull.Value, pNilaiKomisiPengiriman)
                ' @pCB and @pMB are VarChar, while @pCO and @pMO are DateTime. Like every other
                ' field, they are bound exactly as the caller supplies them, so nothing here fills
                ' them in automatically.
                sCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                sCmd.Parameters(41).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                sCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                sCmd.Parameters(42).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                sCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                sCmd.Parameters(43).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                sCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                sCmd.Parameters(44).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                sCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                sCmd.Parameters(45).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
                sCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                sCmd.Parameters(46).Value = IIf(pKodeKenek Is Nothing, DBNull.Value, pKodeKenek)
                sCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                sCmd.Parameters(47).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
                sCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                sCmd.Parameters(48).Value = IIf(pNoKonfirmasiKenek Is Nothing, DBNull.Value, pNoKonfirmasiKenek)
                sCmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                sCmd.Parameters(49).Value = IIf(pNoKonfirmasiSuratJalan Is Nothing, DBNull.Value, pNoKonfirmasiSuratJalan)
                sCmd.Parameters.Add("@pPersenKomisiKenek", SqlDbType.Decimal)
                sCmd.Parameters(50).Value = IIf(pPersenKomisiKenek Is Nothing, DBNull.Value, pPersenKomisiKenek)
                sCmd.Parameters.Add("@pNilaiKomisiKenek", SqlDbType.Decimal)
                sCmd.Parameters(51).Value = IIf(pNilaiKomisiKenek Is Nothing, DBNull.Value, pNilaiKomisiKenek)
                sCmd.Parameters.Add("@pPersenKomisiPenerimaan", SqlDbType.Decimal)
                sCmd.Parameters(52).Value = IIf(pPersenKomisiPenerimaan Is Nothing, DBNull.Value, pPersenKomisiPenerimaan)
                sCmd.Parameters.Add("@pNilaiKomisiPenerimaan", SqlDbType.Decimal)
                sCmd.Parameters(53).Value = IIf(pNilaiKomisiPenerimaan Is Nothing, DBNull.Value, pNilaiKomisiPenerimaan)
                sCmd.Parameters.Add("@pNoRekapitulasiKenek", SqlDbType.VarChar)
                sCmd.Parameters(54).Value = IIf(pNoRekapitulasiKenek Is Nothing, DBNull.Value, pNoRekapitulasiKenek)
                sCmd.Parameters.Add("@pFlagRekapitulasiKenek", SqlDbType.VarChar)
                sCmd.Parameters(55).Value = IIf(pFlagRekapitulasiKenek Is Nothing, DBNull.Value, pFlagRekapitulasiKenek)
                sCmd.Parameters.Add("@pTutupDataKenek", SqlDbType.VarChar)
                sCmd.Parameters(56).Value = IIf(pTutupDataKenek Is Nothing, DBNull.Value, pTutupDataKenek)
                sCmd.Parameters.Add("@pNoRekapitulasiPengiriman", SqlDbType.VarChar)
                sCmd.Parameters(57).Value = IIf(pNoRekapitulasiPengiriman Is Nothing, DBNull.Value, pNoRekapitulasiPengiriman)
                sCmd.Parameters.Add("@pFlagRekapitulasiPengiriman", SqlDbType.VarChar)
                sCmd.Parameters(58).Value = IIf(pFlagRekapitulasiPengiriman Is Nothing, DBNull.Value, pFlagRekapitulasiPengiriman)
                sCmd.Parameters.Add("@pTutupDataPengiriman", SqlDbType.VarChar)
                sCmd.Parameters(59).Value = IIf(pTutupDataPengiriman Is Nothing, DBNull.Value, pTutupDataPengiriman)
                sCmd.Parameters.Add("@pNoRekapitulasiPenerimaan", SqlDbType.VarChar)
                sCmd.Parameters(60).Value = IIf(pNoRekapitulasiPenerimaan Is Nothing, DBNull.Value, pNoRekapitulasiPenerimaan)
                sCmd.Parameters.Add("@pFlagRekapitulasiPenerimaan", SqlDbType.VarChar)
                sCmd.Parameters(61).Value = IIf(pFlagRekapitulasiPenerimaan Is Nothing, DBNull.Value, pFlagRekapitulasiPenerimaan)
                sCmd.Parameters.Add("@pTutupDataPenerimaan", SqlDbType.VarChar)
                ' Index 62 is the sixty-third and last parameter. A new field would take index 63
                ' in both branches.
                sCmd.Parameters(62).Value = IIf(pTutupDataPenerimaan Is Nothing, DBNull.Value, pTutupDataPenerimaan)
                ' ExecuteReader is used rather than a non-query call so that AssignResult can read
                ' whatever the command text returns. CommandBehaviour comes from the class and is
                ' passed only on this path; the shared branch calls ExecuteReader with no
                ' argument.
                oReader = sCmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command may still hold parameters from an earlier call. Clearing them
                ' first keeps the positional indexes 0 to 62 below pointing at this call's
                ' parameters. Without the Clear, each Add would append after the old entries, and
                ' the indexed assignments would overwrite stale parameters instead of the new
                ' ones.
                SqlTransObj.SqlCmd.Parameters.Clear()
                ' From here on the list repeats the own-connection branch exactly, parameter for
                ' parameter and type for type.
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
                SqlTransObj.SqlCmd.Parameters.Add("@pEmail", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pEmail Is Nothing, DBNull.Value, pEmail)
                SqlTransObj.SqlCmd.Parameters.Add("@pPIC", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pPIC Is Nothing, DBNull.Value, pPIC)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pNamaPenerima Is Nothing, DBNull.Value, pNamaPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pAlamatPenerima Is Nothing, DBNull.Value, pAlamatPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pTelpPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pTelpPenerima Is Nothing, DBNull.Value, pTelpPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePickup", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pKodePickup Is Nothing, DBNull.Value, pKodePickup)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeProduk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pKodeProduk Is Nothing, DBNull.Value, pKodeProduk)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeLayanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pKodeLayanan Is Nothing, DBNull.Value, pKodeLayanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pPaketKonten Is Nothing, DBNull.Value, pPaketKonten)
                SqlTransObj.SqlCmd.Parameters.Add("@pQty", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pQty Is Nothing, DBNull.Value, pQty)
                SqlTransObj.SqlCmd.Parameters.Add("@pKoli", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pKoli Is Nothing, DBNull.Value, pKoli)
                SqlTransObj.SqlCmd.Parameters.Add("@pPengaliKoli", SqlDbType.Float)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(pPengaliKoli Is Nothing, DBNull.Value, pPengaliKoli)
                SqlTransObj.SqlCmd.Parameters.Add("@pFlagKoli", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(20).Value = IIf(pFlagKoli Is Nothing, DBNull.Value, pFlagKoli)
                SqlTransObj.SqlCmd.Parameters.Add("@pBerat", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(21).Value = IIf(pBerat Is Nothing, DBNull.Value, pBerat)
                SqlTransObj.SqlCmd.Parameters.Add("@pPanjang", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(22).Value = IIf(pPanjang Is Nothing, DBNull.Value, pPanjang)
                SqlTransObj.SqlCmd.Parameters.Add("@pLebar", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(23).Value = IIf(pLebar Is Nothing, DBNull.Value, pLebar)
                SqlTransObj.SqlCmd.Parameters.Add("@pTinggi", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(24).Value = IIf(pTinggi Is Nothing, DBNull.Value, pTinggi)
                SqlTransObj.SqlCmd.Parameters.Add("@pBeratDimensi", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(25).Value = IIf(pBeratDimensi Is Nothing, DBNull.Value, pBeratDimensi)
                SqlTransObj.SqlCmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(26).Value = IIf(pBeratFinal Is Nothing, DBNull.Value, pBeratFinal)
                SqlTransObj.SqlCmd.Parameters.Add("@pAsuransi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(27).Value = IIf(pAsuransi Is Nothing, DBNull.Value, pAsuransi)
                SqlTransObj.SqlCmd.Parameters.Add("@pNilaiBarang", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(28).Value = IIf(pNilaiBarang Is Nothing, DBNull.Value, pNilaiBarang)
                SqlTransObj.SqlCmd.Parameters.Add("@pBiayaAsuransi", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(29).Value = IIf(pBiayaAsuransi Is Nothing, DBNull.Value, pBiayaAsuransi)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenDiskon", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(30).Value = IIf(pPersenDiskon Is Nothing, DBNull.Value, pPersenDiskon)
                SqlTransObj.SqlCmd.Parameters.Add("@pDiskon", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(31).Value = IIf(pDiskon Is Nothing, DBNull.Value, pDiskon)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenDiskonSpesial", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(32).Value = IIf(pPersenDiskonSpesial Is Nothing, DBNull.Value, pPersenDiskonSpesial)
                SqlTransObj.SqlCmd.Parameters.Add("@pDiskonSpesial", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(33).Value = IIf(pDiskonSpesial Is Nothing, DBNull.Value, pDiskonSpesial)
                SqlTransObj.SqlCmd.Parameters.Add("@pBiayaKirimDasar", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(34).Value = IIf(pBiayaKirimDasar Is Nothing, DBNull.Value, pBiayaKirimDasar)
                SqlTransObj.SqlCmd.Parameters.Add("@pTotalBiayaTanpaAsuransi", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(35).Value = IIf(pTotalBiayaTanpaAsuransi Is Nothing, DBNull.Value, pTotalBiayaTanpaAsuransi)
                SqlTransObj.SqlCmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(36).Value = IIf(pTotalBiayaKirim Is Nothing, DBNull.Value, pTotalBiayaKirim)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(37).Value = IIf(pKodeStatus Is Nothing, DBNull.Value, pKodeStatus)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(38).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenKomisiPengiriman", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(39).Value = IIf(pPersenKomisiPengiriman Is Nothing, DBNull.Value, pPersenKomisiPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pNilaiKomisiPengiriman", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(40).Value = IIf(pNilaiKomisiPengiriman Is Nothing, DBNull.Value, pNilaiKomisiPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(41).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(42).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(43).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(44).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(45).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(46).Value = IIf(pKodeKenek Is Nothing, DBNull.Value, pKodeKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(47).Value = IIf(pNoSuratJalan Is Nothing, DBNull.Value, pNoSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(48).Value = IIf(pNoKonfirmasiKenek Is Nothing, DBNull.Value, pNoKonfirmasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoKonfirmasiSuratJalan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(49).Value = IIf(pNoKonfirmasiSuratJalan Is Nothing, DBNull.Value, pNoKonfirmasiSuratJalan)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenKomisiKenek", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(50).Value = IIf(pPersenKomisiKenek Is Nothing, DBNull.Value, pPersenKomisiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNilaiKomisiKenek", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(51).Value = IIf(pNilaiKomisiKenek Is Nothing, DBNull.Value, pNilaiKomisiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pPersenKomisiPenerimaan", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(52).Value = IIf(pPersenKomisiPenerimaan Is Nothing, DBNull.Value, pPersenKomisiPenerimaan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNilaiKomisiPenerimaan", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(53).Value = IIf(pNilaiKomisiPenerimaan Is Nothing, DBNull.Value, pNilaiKomisiPenerimaan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoRekapitulasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(54).Value = IIf(pNoRekapitulasiKenek Is Nothing, DBNull.Value, pNoRekapitulasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pFlagRekapitulasiKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(55).Value = IIf(pFlagRekapitulasiKenek Is Nothing, DBNull.Value, pFlagRekapitulasiKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pTutupDataKenek", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(56).Value = IIf(pTutupDataKenek Is Nothing, DBNull.Value, pTutupDataKenek)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoRekapitulasiPengiriman", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(57).Value = IIf(pNoRekapitulasiPengiriman Is Nothing, DBNull.Value, pNoRekapitulasiPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pFlagRekapitulasiPengiriman", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(58).Value = IIf(pFlagRekapitulasiPengiriman Is Nothing, DBNull.Value, pFlagRekapitulasiPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pTutupDataPengiriman", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(59).Value = IIf(pTutupDataPengiriman Is Nothing, DBNull.Value, pTutupDataPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pNoRekapitulasiPenerimaan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(60).Value = IIf(pNoRekapitulasiPenerimaan Is Nothing, DBNull.Value, pNoRekapitulasiPenerimaan)
                SqlTransObj.SqlCmd.Parameters.Add("@pFlagRekapitulasiPenerimaan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(61).Value = IIf(pFlagRekapitulasiPenerimaan Is Nothing, DBNull.Value, pFlagRekapitulasiPenerimaan)
                SqlTransObj.SqlCmd.Parameters.Add("@pTutupDataPenerimaan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(62).Value = IIf(pTutupDataPenerimaan Is Nothing, DBNull.Value, pTutupDataPenerimaan)
                ' The reader runs on the shared connection, which this method neither opens nor
                ' closes.
                oReader = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' AssignResult reads from the open reader, so it must run before Close. Its return
            ' value alone decides IsHasResult.
            oRes.IsHasResult = AssignResult(oReader)
            ' Closing the reader here frees the connection for the next command. Unless multiple
            ' active result sets are enabled, a reader left open would block any further command
            ' on a shared connection.
            oReader.Close()
            ' Clearing the reference stops the Catch from closing the reader a second time if
            ' anything after this line throws.
            oReader = Nothing
            ' SUCCESS is set only after the reader has been read and closed, so an exception
            ' inside AssignResult leaves the result FAILED.
            oRes.Result = RESULTTYPE.SUCCESS

        Catch ex As Exception
            ' The reader is non-Nothing here only if ExecuteReader returned before the failure,
            ' for example when AssignResult throws. It is closed so that a shared connection is
            ' not left with an open reader.
            If (oReader IsNot Nothing) Then oReader.Close()
            ' Only the message text is kept; the exception object and its stack trace are not
            ' stored. Because nothing is rethrown, callers must check Result to detect the
            ' failure.
            oRes.MessageException = ex.Message
            oRes.Result = RESULTTYPE.FAILED
        End Try

        ' This runs after success and failure alike, because the Catch does not rethrow.
        If (SqlTransObj Is Nothing) Then
            ' Only a connection that this call opened is closed. In shared mode, SqlTransObj's
            ' connection and command stay open for the caller's later commands.
            sCmd.Connection.Close()
            sCmd.Dispose()
        End If

        ' The result is kept on the instance so the outcome can be read after the call. Each call
        ' overwrites the previous value.
        LastExecutionResult = oRes
        Return oRes
    End Function

End Class
