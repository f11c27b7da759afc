Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data

Partial Public Class Process_PengirimanPaket
    Public Function DeleteByKey(pNoPengiriman As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Rdr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(Me.ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_PengirimanPaketD
            ' Open happens before the Try, so a connection that cannot be opened is thrown to the
            ' caller rather than reported in the result.
            Cmd.Connection.Open()
        Else
            ' The shared command may still carry the type, timeout and text of the previous
            ' statement, so all three are overwritten here.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_PengirimanPaketD
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' The value is set by index right after Add, and index 0 is the only parameter on
                ' this fresh command.
                Cmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pNoPengiriman
                Rdr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Without Clear, Add would append after parameters left by an earlier statement on
                ' the shared command, and index 0 would point at a stale entry.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoPengiriman
                ' The transactional path calls ExecuteReader without the class-level
                ' CommandBehaviour that the standalone path passes.
                Rdr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult receives the reader while it is still open and has to be done with it
            ' before the Close below.
            Result.IsHasResult = AssignResult(Rdr)
            Rdr.Close()
            Rdr = Nothing
            ' SUCCESS does not depend on how many rows were removed. A key that matches nothing
            ' still ends here with SUCCESS unless the SQL raises an error.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Rdr IsNot Nothing Then Rdr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        ' Only the command built on the standalone path is closed and disposed. On the
        ' transactional path Cmd is Nothing and the shared command stays usable for later
        ' statements.
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        ' Set on both outcomes, so it holds the result of the latest call that went through this
        ' code.
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Deletes by a caller-built condition. Filter is placed into the {0} slot of
    ''' FProcess_PengirimanPaketDF through String.Format, so it becomes part of the command text and
    ''' no parameter is bound for it.
    ''' </summary>
    Public Function DeleteFilter(Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Rdr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(Me.ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' String.Format treats braces only in the template as placeholders. Braces inside the
            ' Filter argument are copied as they stand.
            Cmd.CommandText = String.Format(FProcess_PengirimanPaketDF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_PengirimanPaketDF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Rdr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clear is still needed even though nothing is added, because parameters left from
                ' a previous statement would otherwise be sent with this one.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Rdr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(Rdr)
            Rdr.Close()
            Rdr = Nothing
            ' As with DeleteByKey, success is reported whether or not any row matched the filter.
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Rdr IsNot Nothing Then Rdr.Close()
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
    ''' Runs FProcess_PengirimanPaketT with no parameters on either path. The result handling is the
    ''' same as in the delete methods, so SUCCESS means only that no exception was raised.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Rdr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(Me.ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_PengirimanPaketT
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_PengirimanPaketT
        End If
        Try
            If SqlTransObj Is Nothing Then
                Rdr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Clears stale parameters from the shared command so none are sent with this
                ' parameterless statement.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Rdr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(Rdr)
            Rdr.Close()
            Rdr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Rdr IsNot Nothing Then Rdr.Close()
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
    ''' Loads one shipment into UpdateRow for editing. The key is stored in pkNoPengiriman first,
    ''' before any database work, so it is kept even when the query fails or finds no row. The query
    ''' text is the same FProcess_PengirimanPaketSK used by GetDataByKey, but here the reader is
    ''' mapped field by field instead of being passed to AssignResult.
    ''' </summary>
    Public Function BeginUpdate(pNoPengiriman As String) As ExecutionResult
        pkNoPengiriman = pNoPengiriman
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Rdr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(Me.ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_PengirimanPaketSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_PengirimanPaketSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pNoPengiriman
                Rdr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pNoPengiriman
                Rdr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is emptied and a fresh UpdateRow is created even if the query then returns
            ' nothing, so no data from an earlier load survives this call.
            Rows.Clear()
            UpdateRow = New Process_PengirimanPaketRow
            ' EMPTY is the default. It changes to SUCCESS only when Read returns at least one row.
            Result.Result = RESULTTYPE.EMPTY
            ' Each row read overwrites the same UpdateRow, so if several rows came back, the last
            ' one is what remains.
            While Rdr.Read
                ' Columns are read by ordinal 0 through 62, so the select list behind
                ' FProcess_PengirimanPaketSK must keep exactly this order. Column 0 is assigned
                ' without a DBNull check.
                UpdateRow.NoPengiriman = Rdr(0)
                ' IIf evaluates both arguments, so Rdr(1) is read even when the column is null.
                ' That read returns DBNull without error, and Nothing is what gets assigned.
                UpdateRow.TglPengiriman = IIf(Rdr.IsDBNull(1), Nothing, Rdr(1))
                UpdateRow.TipeCustomer = IIf(Rdr.IsDBNull(2), Nothing, Rdr(2))
                UpdateRow.KodeCustomer = IIf(Rdr.IsDBNull(3), Nothing, Rdr(3))
                UpdateRow.NamaCustomer = IIf(Rdr.IsDBNull(4), Nothing, Rdr(4))
                UpdateRow.AlamatCustomer = IIf(Rdr.IsDBNull(5), Nothing, Rdr(5))
                UpdateRow.TelpCustomer = IIf(Rdr.IsDBNull(6), Nothing, Rdr(6))
                UpdateRow.Email = IIf(Rdr.IsDBNull(7), Nothing, Rdr(7))
                UpdateRow.PIC = IIf(Rdr.IsDBNull(8), Nothing, Rdr(8))
                UpdateRow.NamaPenerima = IIf(Rdr.IsDBNull(9), Nothing, Rdr(9))
                UpdateRow.AlamatPenerima = IIf(Rdr.IsDBNull(10), Nothing, Rdr(10))
                UpdateRow.TelpPenerima = IIf(Rdr.IsDBNull(11), Nothing, Rdr(11))
                UpdateRow.KodePickup = IIf(Rdr.IsDBNull(12), Nothing, Rdr(12))
                UpdateRow.KodeDestinasi = IIf(Rdr.IsDBNull(13), Nothing, Rdr(13))
                UpdateRow.KodeProduk = IIf(Rdr.IsDBNull(14), Nothing, Rdr(14))
                UpdateRow.KodeLayanan = IIf(Rdr.IsDBNull(15), Nothing, Rdr(15))
                UpdateRow.PaketKonten = IIf(Rdr.IsDBNull(16), Nothing, Rdr(16))
                ' Numeric columns use If/Else rather than IIf. Qty and Koli take the reader value
                ' as it comes, while the columns below pass through CDbl: a stored 12.50, for
                ' example, becomes the Double 12.5.
                If Rdr.IsDBNull(17) Then
                    UpdateRow.Qty = Nothing
                Else
                    UpdateRow.Qty = Rdr(17)
                End If
                If Rdr.IsDBNull(18) Then
                    UpdateRow.Koli = Nothing
                Else
                    UpdateRow.Koli = Rdr(18)
                End If
                If Rdr.IsDBNull(19) Then
                    UpdateRow.PengaliKoli = Nothing
                Else
                    ' CDbl runs only after the DBNull check, because converting DBNull with CDbl
                    ' would throw.
                    UpdateRow.PengaliKoli = CDbl(Rdr(19))
                End If
                UpdateRow.FlagKoli = IIf(Rdr.IsDBNull(20), Nothing, Rdr(20))
                If Rdr.IsDBNull(21) Then
                    UpdateRow.Berat = Nothing
                Else
                    UpdateRow.Berat = CDbl(Rdr(21))
                End If
                If Rdr.IsDBNull(22) Then
                    UpdateRow.Panjang = Nothing
                Else
                    UpdateRow.Panjang = CDbl(Rdr(22))
                End If
                If Rdr.IsDBNull(23) Then
                    UpdateRow.Lebar = Nothing
                Else
                    UpdateRow.Lebar = CDbl(Rdr(23))
                End If
                If Rdr.IsDBNull(24) Then
                    UpdateRow.Tinggi = Nothing
                Else
                    UpdateRow.Tinggi = CDbl(Rdr(24))
                End If
                If Rdr.IsDBNull(25) Then
                    UpdateRow.BeratDimensi = Nothing
                Else
                    UpdateRow.BeratDimensi = CDbl(Rdr(25))
                End If
                If Rdr.IsDBNull(26) Then
                    UpdateRow.BeratFinal = Nothing
                Else
                    UpdateRow.BeratFinal = CDbl(Rdr(26))
                End If
                UpdateRow.Asuransi = IIf(Rdr.IsDBNull(27), Nothing, Rdr(27))
                If Rdr.IsDBNull(28) Then
                    UpdateRow.NilaiBarang = Nothing
                Else
                    UpdateRow.NilaiBarang = CDbl(Rdr(28))
                End If
                If Rdr.IsDBNull(29) Then
                    UpdateRow.BiayaAsuransi = Nothing
                Else
                    UpdateRow.BiayaAsuransi = CDbl(Rdr(29))
                End If
                If Rdr.IsDBNull(30) Then
                    UpdateRow.PersenDiskon = Nothing
                Else
                    UpdateRow.PersenDiskon = CDbl(Rdr(30))
                End If
                If Rdr.IsDBNull(31) Then
                    UpdateRow.Diskon = Nothing
                Else
                    UpdateRow.Diskon = CDbl(Rdr(31))
                End If
                If Rdr.IsDBNull(32) Then
                    UpdateRow.PersenDiskonSpesial = Nothing
                Else
                    UpdateRow.PersenDiskonSpesial = CDbl(Rdr(32))
                End If
                If Rdr.IsDBNull(33) Then
                    UpdateRow.DiskonSpesial = Nothing
                Else
                    UpdateRow.DiskonSpesial = CDbl(Rdr(33))
                End If
                If Rdr.IsDBNull(34) Then
                    UpdateRow.BiayaKirimDasar = Nothing
                Else
                    UpdateRow.BiayaKirimDasar = CDbl(Rdr(34))
                End If
                If Rdr.IsDBNull(35) Then
                    UpdateRow.TotalBiayaTanpaAsuransi = Nothing
                Else
                    UpdateRow.TotalBiayaTanpaAsuransi = CDbl(Rdr(35))
                End If
                If Rdr.IsDBNull(36) Then
                    UpdateRow.TotalBiayaKirim = Nothing
                Else
                    UpdateRow.TotalBiayaKirim = CDbl(Rdr(36))
                End If
                UpdateRow.KodeStatus = IIf(Rdr.IsDBNull(37), Nothing, Rdr(37))
                UpdateRow.KodeAgen = IIf(Rdr.IsDBNull(38), Nothing, Rdr(38))
                If Rdr.IsDBNull(39) Then
                    UpdateRow.PersenKomisiPengiriman = Nothing
                Else
                    UpdateRow.PersenKomisiPengiriman = CDbl(Rdr(39))
                End If
                If Rdr.IsDBNull(40) Then
                    UpdateRow.NilaiKomisiPengiriman = Nothing
                Else
                    UpdateRow.NilaiKomisiPengiriman = CDbl(Rdr(40))
                End If
                UpdateRow.CB = IIf(Rdr.IsDBNull(41), Nothing, Rdr(41))
                UpdateRow.CO = IIf(Rdr.IsDBNull(42), Nothing, Rdr(42))
                UpdateRow.MB = IIf(Rdr.IsDBNull(43), Nothing, Rdr(43))
                UpdateRow.MO = IIf(Rdr.IsDBNull(44), Nothing, Rdr(44))
                UpdateRow.KodeAgenPenerima = IIf(Rdr.IsDBNull(45), Nothing, Rdr(45))
                UpdateRow.KodeKenek = IIf(Rdr.IsDBNull(46), Nothing, Rdr(46))
                UpdateRow.NoSuratJalan = IIf(Rdr.IsDBNull(47), Nothing, Rdr(47))
                UpdateRow.NoKonfirmasiKenek = IIf(Rdr.IsDBNull(48), Nothing, Rdr(48))
                UpdateRow.NoKonfirmasiSuratJalan = IIf(Rdr.IsDBNull(49), Nothing, Rdr(49))
                If Rdr.IsDBNull(50) Then
                    UpdateRow.PersenKomisiKenek = Nothing
                Else
                    UpdateRow.PersenKomisiKenek = CDbl(Rdr(50))
                End If
                If Rdr.IsDBNull(51) Then
                    UpdateRow.NilaiKomisiKenek = Nothing
                Else
                    UpdateRow.NilaiKomisiKenek = CDbl(Rdr(51))
                End If
                If Rdr.IsDBNull(52) Then
                    UpdateRow.PersenKomisiPenerimaan = Nothing
                Else
                    UpdateRow.PersenKomisiPenerimaan = CDbl(Rdr(52))
                End If
                If Rdr.IsDBNull(53) Then
                    UpdateRow.NilaiKomisiPenerimaan = Nothing
                Else
                    UpdateRow.NilaiKomisiPenerimaan = CDbl(Rdr(53))
                End If
                UpdateRow.NoRekapitulasiKenek = IIf(Rdr.IsDBNull(54), Nothing, Rdr(54))
                UpdateRow.FlagRekapitulasiKenek = IIf(Rdr.IsDBNull(55), Nothing, Rdr(55))
                UpdateRow.TutupDataKenek = IIf(Rdr.IsDBNull(56), Nothing, Rdr(56))
                UpdateRow.NoRekapitulasiPengiriman = IIf(Rdr.IsDBNull(57), Nothing, Rdr(57))
                UpdateRow.FlagRekapitulasiPengiriman = IIf(Rdr.IsDBNull(58), Nothing, Rdr(58))
                UpdateRow.TutupDataPengiriman = IIf(Rdr.IsDBNull(59), Nothing, Rdr(59))
                UpdateRow.NoRekapitulasiPenerimaan = IIf(Rdr.IsDBNull(60), Nothing, Rdr(60))
                UpdateRow.FlagRekapitulasiPenerimaan = IIf(Rdr.IsDBNull(61), Nothing, Rdr(61))
                UpdateRow.TutupDataPenerimaan = IIf(Rdr.IsDBNull(62), Nothing, Rdr(62))
                ' Set inside the loop, so it records that at least one row arrived.
                Result.Result = RESULTTYPE.SUCCESS
            End While
            ' The reader is closed here on the normal path. The Catch closes it if an exception
            ' left it open.
            Rdr.Close()
            Rdr = Nothing
        Catch ex As Exception
            If Rdr IsNot Nothing Then Rdr.Close()
            Result.MessageException = ex.Message
            ' FAILED overrides any EMPTY or SUCCESS set earlier, while UpdateRow keeps whatever
            ' fields were filled before the error.
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function
End Class
