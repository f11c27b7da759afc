Imports System.Data.SqlClient

Partial Public Class Process_PengirimanPaket
#Region "CRUD Process"

#End Region
#Region "Function-Function"


#Region "Filters Form"
#Region "Update By Filter"

    ''' <summary>
    ''' Runs a caller-supplied statement and loads whatever rows it returns into Rows through
    ''' AssignResult. The outcome is stored in LastExecutionResult and also returned. The command
    ''' text is the FProcess_PengirimanPaketUF format string, with Filter substituted for {0} and
    ''' SetValues for {1}. Both strings are inserted as raw SQL text with no parameters, so callers
    ''' must pass well-formed SQL fragments in that order.
    ''' </summary>
    Public Function UpdateFilter(Filter As String, SetValues As String) As ExecutionResult
        Dim Hasil As New ExecutionResult
        Dim SqlCom As SqlClient.SqlCommand = Nothing
        ' The reader is declared outside the Try so the Catch block can still close it when
        ' reading fails partway.
        Dim drProcess_PengirimanPaket As SqlClient.SqlDataReader = Nothing
        ' With no shared transaction object, a fresh connection is opened for this one call and
        ' closed at the end. Otherwise the transaction's existing command is reused, and it runs
        ' inside that transaction.
        If SqlTransObj Is Nothing = True Then
            SqlCom = New SqlClient.SqlCommand
            With SqlCom
                .Connection = New SqlClient.SqlConnection(ConnectionString)
                .CommandType = CommandType.Text
                .CommandTimeout = CommandTimeout
                ' The statement must return a result set whose columns match the ordinal layout
                ' AssignResult expects, from 0 to 62. Otherwise reading fails or values land in
                ' the wrong properties.
                .CommandText = String.Format(FProcess_PengirimanPaketUF, Filter, SetValues)
                .Connection.Open()
            End With
        Else
            ' No connection is opened here, because the transaction's command already carries its
            ' open connection and transaction.
            With SqlTransObj.SqlCmd
                .CommandType = CommandType.Text
                .CommandTimeout = CommandTimeout
                .CommandText = String.Format(FProcess_PengirimanPaketUF, Filter, SetValues)
            End With
        End If

        Try
            If SqlTransObj Is Nothing = True Then
                ' CommandBehaviour is applied only on this standalone path; the transaction path
                ' below uses the default reader behaviour.
                drProcess_PengirimanPaket = SqlCom.ExecuteReader(CommandBehaviour)
            Else
                ' The shared command may still hold parameters from an earlier call in the same
                ' transaction. They are cleared because this text-only statement declares none.
                SqlTransObj.SqlCmd.Parameters.Clear()
                drProcess_PengirimanPaket = SqlTransObj.SqlCmd.ExecuteReader
            End If
            ' AssignResult clears Rows before reading, so a successful call replaces the previous
            ' contents entirely. IsHasResult is True only when at least one row came back.
            Hasil.IsHasResult = AssignResult(drProcess_PengirimanPaket)
            ' The reader must be closed before the shared transaction command can run another
            ' statement on the same connection.
            drProcess_PengirimanPaket.Close()
            drProcess_PengirimanPaket = Nothing
            Hasil.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            ' On failure only the message is kept. Rows may hold a partial set, because
            ' AssignResult had already cleared the list and may have added some rows before the
            ' error.
            Hasil.MessageException = ex.Message
            If drProcess_PengirimanPaket IsNot Nothing Then drProcess_PengirimanPaket.Close()
            Hasil.Result = RESULTTYPE.FAILED
        End Try
        ' The connection is closed only when this method opened it. A transaction's connection
        ' stays open for its owner to commit or roll back.
        If SqlTransObj Is Nothing = True Then
            SqlCom.Connection.Close()
            SqlCom.Dispose()
        End If
        ' Recording the result lets callers inspect the last outcome without keeping the return
        ' value.
        LastExecutionResult = Hasil
        Return Hasil
    End Function
#End Region
#End Region

    ''' <summary>
    ''' Sends every queued row in InsertRow to the Process_PengirimanPaket table in one SqlBulkCopy
    ''' operation, then empties the queue. Errors are caught and reported as FAILED in the returned
    ''' result and in LastExecutionResult.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Return_Value As New ExecutionResult
        Try
            Dim newTableName As String = "Process_PengirimanPaket"
            ' Columns are added by name only, so each one has the default String type. The values
            ' from RowArray are stored as strings and converted by the server into the destination
            ' column types during the copy.
            Dim newTable As New DataTable(newTableName)
            ' These 63 columns are in the same order as the reader ordinals in AssignResult.
            ' Rows.Add fills them by position from RowArray, so RowArray must produce values in
            ' exactly this order.
            newTable.Columns.Add("NoPengiriman")
            newTable.Columns.Add("TglPengiriman")
            newTable.Columns.Add("TipeCustomer")
            newTable.Columns.Add("KodeCustomer")
            newTable.Columns.Add("NamaCustomer")
            newTable.Columns.Add("AlamatCustomer")
            newTable.Columns.Add("TelpCustomer")
            newTable.Columns.Add("Email")
            newTable.Columns.Add("PIC")
            newTable.Columns.Add("NamaPenerima")
            newTable.Columns.Add("AlamatPenerima")
            newTable.Columns.Add("TelpPenerima")
            newTable.Columns.Add("KodePickup")
            newTable.Columns.Add("KodeDestinasi")
            newTable.Columns.Add("KodeProduk")
            newTable.Columns.Add("KodeLayanan")
            newTable.Columns.Add("PaketKonten")
            newTable.Columns.Add("Qty")
            newTable.Columns.Add("Koli")
            newTable.Columns.Add("PengaliKoli")
            newTable.Columns.Add("FlagKoli")
            newTable.Columns.Add("Berat")
            newTable.Columns.Add("Panjang")
            newTable.Columns.Add("Lebar")
            newTable.Columns.Add("Tinggi")
            newTable.Columns.Add("BeratDimensi")
            newTable.Columns.Add("BeratFinal")
            newTable.Columns.Add("Asuransi")
            newTable.Columns.Add("NilaiBarang")
            newTable.Columns.Add("BiayaAsuransi")
            newTable.Columns.Add("PersenDiskon")
            newTable.Columns.Add("Diskon")
            newTable.Columns.Add("PersenDiskonSpesial")
            newTable.Columns.Add("DiskonSpesial")
            newTable.Columns.Add("BiayaKirimDasar")
            newTable.Columns.Add("TotalBiayaTanpaAsuransi")
            newTable.Columns.Add("TotalBiayaKirim")
            newTable.Columns.Add("KodeStatus")
            newTable.Columns.Add("KodeAgen")
            newTable.Columns.Add("PersenKomisiPengiriman")
            newTable.Columns.Add("NilaiKomisiPengiriman")
            newTable.Columns.Add("CB")
            newTable.Columns.Add("CO")
            newTable.Columns.Add("MB")
            newTable.Columns.Add("MO")
            newTable.Columns.Add("KodeAgenPenerima")
            newTable.Columns.Add("KodeKenek")
            newTable.Columns.Add("NoSuratJalan")
            newTable.Columns.Add("NoKonfirmasiKenek")
            newTable.Columns.Add("NoKonfirmasiSuratJalan")
            newTable.Columns.Add("PersenKomisiKenek")
            newTable.Columns.Add("NilaiKomisiKenek")
            newTable.Columns.Add("PersenKomisiPenerimaan")
            newTable.Columns.Add("NilaiKomisiPenerimaan")
            newTable.Columns.Add("NoRekapitulasiKenek")
            newTable.Columns.Add("FlagRekapitulasiKenek")
            newTable.Columns.Add("TutupDataKenek")
            newTable.Columns.Add("NoRekapitulasiPengiriman")
            newTable.Columns.Add("FlagRekapitulasiPengiriman")
            newTable.Columns.Add("TutupDataPengiriman")
            newTable.Columns.Add("NoRekapitulasiPenerimaan")
            newTable.Columns.Add("FlagRekapitulasiPenerimaan")
            newTable.Columns.Add("TutupDataPenerimaan")
            ' Each queued row becomes one DataTable row. With an empty queue the copy sends
            ' nothing and still reports SUCCESS.
            For Each row As Process_PengirimanPaketRow In Me.InsertRow
                newTable.Rows.Add(row.RowArray)
            Next
            If SqlTransObj Is Nothing = True Then
                ' Without a shared transaction, a dedicated connection is opened. Each batch is
                ' then committed by the server on its own, outside any caller transaction.
                Using con As New SqlClient.SqlConnection(ConnectionString)
                    con.Open()
                    ' No ColumnMappings are set, so SqlBulkCopy maps source columns to destination
                    ' columns by ordinal. The destination table's column order must therefore
                    ' match the DataTable order above.
                    Using bulkCopy As SqlBulkCopy = New SqlBulkCopy(con)
                        bulkCopy.DestinationTableName = "Process_PengirimanPaket"
                        bulkCopy.WriteToServer(newTable)
                    End Using
                    newTable.Dispose()
                    Return_Value.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' Inside a transaction, the copy must use both the transaction's connection and
                ' its SqlTransaction object. The inserted rows are then committed or rolled back
                ' together with the caller's other work.
                Using bulkCopy As SqlBulkCopy = New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    bulkCopy.DestinationTableName = "Process_PengirimanPaket"
                    bulkCopy.WriteToServer(newTable)
                End Using
                newTable.Dispose()
                Return_Value.Result = RESULTTYPE.SUCCESS
            End If
            ' The queue is cleared only after a successful copy. If an exception occurs, the rows
            ' stay in InsertRow, so a later call sends them again.
            InsertRow.Clear()

        Catch ex As Exception
            ' The exception is not rethrown. Callers must check Result to detect a failed insert.
            Return_Value.MessageException = ex.Message
            Return_Value.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = Return_Value
        Return Return_Value
    End Function

    ''' <summary>
    ''' Returns True when GetDataByKey reports at least one row for the given NoPengiriman, and
    ''' False when it finds none.
    ''' </summary>
    Public Function IsKeyAvailable(pNoPengiriman As String) As Boolean
        Try
            ' The result depends only on IsHasResult from GetDataByKey; no other field of the
            ' lookup result is examined here.
            If Not GetDataByKey(pNoPengiriman).IsHasResult = True Then Return False
        Catch ex As Exception
            ' Any exception from the lookup is passed unchanged to the caller instead of being
            ' turned into a False result.
            Throw
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Replaces Rows with one Process_PengirimanPaketRow per record in the reader, reading columns
    ''' by fixed ordinal from 0 to 62. Returns True if any row was read.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlClient.SqlDataReader) As Boolean
        ' Clearing first means an empty result set leaves Rows empty and makes the function return
        ' False.
        Rows.Clear()
        While Dr.Read
            Dim nProcess_PengirimanPaket As New Process_PengirimanPaketRow
                ' The first column is copied without a DBNull check, unlike every other column.
                nProcess_PengirimanPaket.NoPengiriman = Dr(0)
                ' IIf is a function, so both branches are evaluated and the result is an Object.
                ' That Object is converted late-bound to the property's type, and for a null
                ' column the property receives Nothing.
                nProcess_PengirimanPaket.TglPengiriman = IIf(Dr.IsDBNull(1) = True, Nothing, Dr(1))
                nProcess_PengirimanPaket.TipeCustomer = IIf(Dr.IsDBNull(2) = True, Nothing, Dr(2))
                nProcess_PengirimanPaket.KodeCustomer = IIf(Dr.IsDBNull(3) = True, Nothing, Dr(3))
                nProcess_PengirimanPaket.NamaCustomer = IIf(Dr.IsDBNull(4) = True, Nothing, Dr(4))
                nProcess_PengirimanPaket.AlamatCustomer = IIf(Dr.IsDBNull(5) = True, Nothing, Dr(5))
                nProcess_PengirimanPaket.TelpCustomer = IIf(Dr.IsDBNull(6) = True, Nothing, Dr(6))
                nProcess_PengirimanPaket.Email = IIf(Dr.IsDBNull(7) = True, Nothing, Dr(7))
                nProcess_PengirimanPaket.PIC = IIf(Dr.IsDBNull(8) = True, Nothing, Dr(8))
                nProcess_PengirimanPaket.NamaPenerima = IIf(Dr.IsDBNull(9) = True, Nothing, Dr(9))
                nProcess_PengirimanPaket.AlamatPenerima = IIf(Dr.IsDBNull(10) = True, Nothing, Dr(10))
                nProcess_PengirimanPaket.TelpPenerima = IIf(Dr.IsDBNull(11) = True, Nothing, Dr(11))
                nProcess_PengirimanPaket.KodePickup = IIf(Dr.IsDBNull(12) = True, Nothing, Dr(12))
                nProcess_PengirimanPaket.KodeDestinasi = IIf(Dr.IsDBNull(13) = True, Nothing, Dr(13))
                nProcess_PengirimanPaket.KodeProduk = IIf(Dr.IsDBNull(14) = True, Nothing, Dr(14))
                nProcess_PengirimanPaket.KodeLayanan = IIf(Dr.IsDBNull(15) = True, Nothing, Dr(15))
                nProcess_PengirimanPaket.PaketKonten = IIf(Dr.IsDBNull(16) = True, Nothing, Dr(16))
                ' Qty and Koli become 0 for a null column, while the other numeric columns receive
                ' Nothing.
                If Dr.IsDBNull(17) = True Then
                    nProcess_PengirimanPaket.Qty = 0
                Else
                    ' CInt rounds to the nearest even integer on a tie, so a stored 2.5 becomes 2
                    ' and 3.5 becomes 4, while fractions below one half are truncated. For
                    ' example, 2.4 becomes 2.
                    nProcess_PengirimanPaket.Qty = CInt(Dr(17))
                End If
                If Dr.IsDBNull(18) = True Then
                    nProcess_PengirimanPaket.Koli = 0
                Else
                    nProcess_PengirimanPaket.Koli = CInt(Dr(18))
                End If
                ' The measurement, cost, discount and commission columns from here to ordinal 53
                ' follow the same pattern. A DBNull value yields Nothing, and any other value is
                ' converted with CDbl.
                If Dr.IsDBNull(19) = True Then
                    nProcess_PengirimanPaket.PengaliKoli = Nothing
                Else
                    nProcess_PengirimanPaket.PengaliKoli = CDbl(Dr(19))
                End If
                ' Flag and code columns are assigned as they come from the reader, apart from the
                ' DBNull check, with no explicit numeric conversion.
                nProcess_PengirimanPaket.FlagKoli = IIf(Dr.IsDBNull(20) = True, Nothing, Dr(20))
                If Dr.IsDBNull(21) = True Then
                    nProcess_PengirimanPaket.Berat = Nothing
                Else
                    nProcess_PengirimanPaket.Berat = CDbl(Dr(21))
                End If
                If Dr.IsDBNull(22) = True Then
                    nProcess_PengirimanPaket.Panjang = Nothing
                Else
                    nProcess_PengirimanPaket.Panjang = CDbl(Dr(22))
                End If
                If Dr.IsDBNull(23) = True Then
                    nProcess_PengirimanPaket.Lebar = Nothing
                Else
                    nProcess_PengirimanPaket.Lebar = CDbl(Dr(23))
                End If
                If Dr.IsDBNull(24) = True Then
                    nProcess_PengirimanPaket.Tinggi = Nothing
                Else
                    nProcess_PengirimanPaket.Tinggi = CDbl(Dr(24))
                End If
                If Dr.IsDBNull(25) = True Then
                    nProcess_PengirimanPaket.BeratDimensi = Nothing
                Else
                    nProcess_PengirimanPaket.BeratDimensi = CDbl(Dr(25))
                End If
                If Dr.IsDBNull(26) = True Then
                    nProcess_PengirimanPaket.BeratFinal = Nothing
                Else
                    nProcess_PengirimanPaket.BeratFinal = CDbl(Dr(26))
                End If
                ' Ordinal 27 sits between the weight columns and the value/insurance amounts.
                ' Reordering the SELECT would shift every later ordinal.
                nProcess_PengirimanPaket.Asuransi = IIf(Dr.IsDBNull(27) = True, Nothing, Dr(27))
                If Dr.IsDBNull(28) = True Then
                    nProcess_PengirimanPaket.NilaiBarang = Nothing
                Else
                    nProcess_PengirimanPaket.NilaiBarang = CDbl(Dr(28))
                End If
                If Dr.IsDBNull(29) = True Then
                    nProcess_PengirimanPaket.BiayaAsuransi = Nothing
                Else
                    nProcess_PengirimanPaket.BiayaAsuransi = CDbl(Dr(29))
                End If
                If Dr.IsDBNull(30) = True Then
                    nProcess_PengirimanPaket.PersenDiskon = Nothing
                Else
                    nProcess_PengirimanPaket.PersenDiskon = CDbl(Dr(30))
                End If
                If Dr.IsDBNull(31) = True Then
                    nProcess_PengirimanPaket.Diskon = Nothing
                Else
                    nProcess_PengirimanPaket.Diskon = CDbl(Dr(31))
                End If
                If Dr.IsDBNull(32) = True Then
                    nProcess_PengirimanPaket.PersenDiskonSpesial = Nothing
                Else
                    nProcess_PengirimanPaket.PersenDiskonSpesial = CDbl(Dr(32))
                End If
                If Dr.IsDBNull(33) = True Then
                    nProcess_PengirimanPaket.DiskonSpesial = Nothing
                Else
                    nProcess_PengirimanPaket.DiskonSpesial = CDbl(Dr(33))
                End If
                If Dr.IsDBNull(34) = True Then
                    nProcess_PengirimanPaket.BiayaKirimDasar = Nothing
                Else
                    nProcess_PengirimanPaket.BiayaKirimDasar = CDbl(Dr(34))
                End If
                If Dr.IsDBNull(35) = True Then
                    nProcess_PengirimanPaket.TotalBiayaTanpaAsuransi = Nothing
                Else
                    nProcess_PengirimanPaket.TotalBiayaTanpaAsuransi = CDbl(Dr(35))
                End If
                If Dr.IsDBNull(36) = True Then
                    nProcess_PengirimanPaket.TotalBiayaKirim = Nothing
                Else
                    nProcess_PengirimanPaket.TotalBiayaKirim = CDbl(Dr(36))
                End If
                ' Status and agent codes use the same null-to-Nothing rule as the text fields.
                nProcess_PengirimanPaket.KodeStatus = IIf(Dr.IsDBNull(37) = True, Nothing, Dr(37))
                nProcess_PengirimanPaket.KodeAgen = IIf(Dr.IsDBNull(38) = True, Nothing, Dr(38))
                If Dr.IsDBNull(39) = True Then
                    nProcess_PengirimanPaket.PersenKomisiPengiriman = Nothing
                Else
                    nProcess_PengirimanPaket.PersenKomisiPengiriman = CDbl(Dr(39))
                End If
                If Dr.IsDBNull(40) = True Then
                    nProcess_PengirimanPaket.NilaiKomisiPengiriman = Nothing
                Else
                    nProcess_PengirimanPaket.NilaiKomisiPengiriman = CDbl(Dr(40))
                End If
                ' Ordinals 41 to 44 are read as plain values, with no type conversion beyond the
                ' late-bound assignment.
                nProcess_PengirimanPaket.CB = IIf(Dr.IsDBNull(41) = True, Nothing, Dr(41))
                nProcess_PengirimanPaket.CO = IIf(Dr.IsDBNull(42) = True, Nothing, Dr(42))
                nProcess_PengirimanPaket.MB = IIf(Dr.IsDBNull(43) = True, Nothing, Dr(43))
                nProcess_PengirimanPaket.MO = IIf(Dr.IsDBNull(44) = True, Nothing, Dr(44))
                nProcess_PengirimanPaket.KodeAgenPenerima = IIf(Dr.IsDBNull(45) = True, Nothing, Dr(45))
                nProcess_PengirimanPaket.KodeKenek = IIf(Dr.IsDBNull(46) = True, Nothing, Dr(46))
                nProcess_PengirimanPaket.NoSuratJalan = IIf(Dr.IsDBNull(47) = True, Nothing, Dr(47))
                nProcess_PengirimanPaket.NoKonfirmasiKenek = IIf(Dr.IsDBNull(48) = True, Nothing, Dr(48))
                nProcess_PengirimanPaket.NoKonfirmasiSuratJalan = IIf(Dr.IsDBNull(49) = True, Nothing, Dr(49))
                If Dr.IsDBNull(50) = True Then
                    nProcess_PengirimanPaket.PersenKomisiKenek = Nothing
                Else
                    nProcess_PengirimanPaket.PersenKomisiKenek = CDbl(Dr(50))
                End If
                If Dr.IsDBNull(51) = True Then
                    nProcess_PengirimanPaket.NilaiKomisiKenek = Nothing
                Else
                    nProcess_PengirimanPaket.NilaiKomisiKenek = CDbl(Dr(51))
                End If
                If Dr.IsDBNull(52) = True Then
                    nProcess_PengirimanPaket.PersenKomisiPenerimaan = Nothing
                Else
                    nProcess_PengirimanPaket.PersenKomisiPenerimaan = CDbl(Dr(52))
                End If
                If Dr.IsDBNull(53) = True Then
                    nProcess_PengirimanPaket.NilaiKomisiPenerimaan = Nothing
                Else
                    nProcess_PengirimanPaket.NilaiKomisiPenerimaan = CDbl(Dr(53))
                End If
                ' The last nine columns, ordinals 54 to 62, are grouped in sets of three: a
                ' number, a flag and a close marker each for the kenek, pengiriman and penerimaan
                ' recaps. All nine are assigned as they come from the reader.
                nProcess_PengirimanPaket.NoRekapitulasiKenek = IIf(Dr.IsDBNull(54) = True, Nothing, Dr(54))
                nProcess_PengirimanPaket.FlagRekapitulasiKenek = IIf(Dr.IsDBNull(55) = True, Nothing, Dr(55))
                nProcess_PengirimanPaket.TutupDataKenek = IIf(Dr.IsDBNull(56) = True, Nothing, Dr(56))
                nProcess_PengirimanPaket.NoRekapitulasiPengiriman = IIf(Dr.IsDBNull(57) = True, Nothing, Dr(57))
                nProcess_PengirimanPaket.FlagRekapitulasiPengiriman = IIf(Dr.IsDBNull(58) = True, Nothing, Dr(58))
                nProcess_PengirimanPaket.TutupDataPengiriman = IIf(Dr.IsDBNull(59) = True, Nothing, Dr(59))
                nProcess_PengirimanPaket.NoRekapitulasiPenerimaan = IIf(Dr.IsDBNull(60) = True, Nothing, Dr(60))
                nProcess_PengirimanPaket.FlagRekapitulasiPenerimaan = IIf(Dr.IsDBNull(61) = True, Nothing, Dr(61))
                nProcess_PengirimanPaket.TutupDataPenerimaan = IIf(Dr.IsDBNull(62) = True, Nothing, Dr(62))
            Rows.Add(nProcess_PengirimanPaket)
        End While
        ' The return value reflects only whether the reader produced rows, not whether every
        ' column converted cleanly. A conversion error throws out of the loop instead of returning
        ' False.
        If Rows.Count > 0 Then Return True Else Return False
    End Function
#End Region
End Class
