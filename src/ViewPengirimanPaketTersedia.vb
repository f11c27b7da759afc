Imports System.Data.SqlClient

Public Class ViewPengirimanPaketTersedia
    ''' <summary>
    ''' Used only when no SqlTrans is supplied. Every call that opens its own connection builds a
    ''' new SqlConnection from this string, so changing it between calls affects the next call only.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' Passed to ExecuteReader only on the own-connection path. With CloseConnection, closing the
    ''' reader also closes its connection, so the later Connection.Close in each method finds it
    ''' already closed. The transaction path ignores this field and leaves the shared connection
    ''' open.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Overwritten at the end of every data method, including BulkInsert, so it only describes the
    ''' most recent call. The GetDataByKey call inside Update sets it briefly, then Update
    ''' overwrites it.
    ''' </summary>
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    ''' <summary>
    ''' AssignResult replaces the contents on each call that reads rows back, and BeginUpdate
    ''' empties it without refilling it. The list is cleared and refilled in place, so a caller
    ''' holding a reference to it sees those changes.
    ''' </summary>
    Public Rows As List(Of ViewPengirimanPaketTersediaRow) = New List(Of ViewPengirimanPaketTersediaRow)
    ''' <summary>
    ''' Rows(0) throws when Rows is empty, so check RowCount or an EMPTY result before reading it.
    ''' With several rows it returns only the first.
    ''' </summary>
    Public ReadOnly Property Row As ViewPengirimanPaketTersediaRow
        Get
            Return Rows(0)
        End Get
    End Property
    ''' <summary>
    ''' Counts what the last reading call left in Rows. After BeginUpdate, Truncate or a query with
    ''' no matches it is 0.
    ''' </summary>
    Public ReadOnly Property RowCount As Integer
        Get
            Return Rows.Count
        End Get
    End Property
    ''' <summary>
    ''' When set, every method runs on this object's shared SqlCmd, SqlCon and SqlTrn instead of
    ''' opening its own connection. Opening, committing and closing that connection belong to
    ''' whoever owns the SqlTrans; this class never disposes it.
    ''' </summary>
    Private SqlTransObj As SqlTrans
#Region "COMMON QUERY WITHOUT KEY"

    ''' <summary>
    ''' Reads all 21 columns. AssignResult and BeginUpdate read them by index, so adding or moving a
    ''' column means changing every SELECT in this class and both readers together.
    ''' </summary>
    Private FViewPengirimanPaketTersediaSA As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [PickupPoint], [KodeDestinasi], [DestinationPoint], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [Asuransi], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [KoliAkhir] FROM [ViewPengirimanPaketTersedia];"
    ''' <summary>
    ''' {0} receives the caller's filter text exactly as given, so it must be a complete SQL boolean
    ''' expression with its own quoting. For example, a filter of "[Qty] &gt; 0" yields "... FROM
    ''' [ViewPengirimanPaketTersedia] WHERE [Qty] &gt; 0;".
    ''' </summary>
    Private FViewPengirimanPaketTersediaSAF As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [PickupPoint], [KodeDestinasi], [DestinationPoint], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [Asuransi], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [KoliAkhir] FROM [ViewPengirimanPaketTersedia] WHERE {0};"
    ''' <summary>
    ''' Placeholders are numbered by argument order in GetDataFilterTopN, which passes Filter then
    ''' NumberOfRows, so {1} is the row limit even though it appears first. Filter "[KodeAgen] =
    ''' 'A1'" with 5 rows gives "SELECT TOP 5 ... WHERE [KodeAgen] = 'A1';".
    ''' </summary>
    Private FViewPengirimanPaketTersediaSAFTOPN As String = "SELECT TOP {1} [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [PickupPoint], [KodeDestinasi], [DestinationPoint], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [Asuransi], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [KoliAkhir] FROM [ViewPengirimanPaketTersedia] WHERE {0};"
#End Region
#Region "COMMON QUERY BY KEY"
    ''' <summary>
    ''' Shared by GetDataByKey and BeginUpdate. Neither method binds any parameter, so this text
    ''' takes none.
    ''' </summary>
    Private FViewPengirimanPaketTersediaSK As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [PickupPoint], [KodeDestinasi], [DestinationPoint], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [Asuransi], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [KoliAkhir] FROM [ViewPengirimanPaketTersedia] WHERE ;"
#End Region
#Region "INSERT"
    Private FViewPengirimanPaketTersediaI As String = "INSERT INTO [ViewPengirimanPaketTersedia] ([NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [PickupPoint], [KodeDestinasi], [DestinationPoint], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [Asuransi], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [KoliAkhir]) VALUES (@pNoPengiriman, @pTglPengiriman, @pTipeCustomer, @pNamaCustomer, @pNamaPenerima, @pAlamatPenerima, @pTelpPenerima, @pPickupPoint, @pKodeDestinasi, @pDestinationPoint, @pNamaProduk, @pFlagProduk, @pQty, @pBeratFinal, @pPaketKonten, @pAsuransi, @pTotalBiayaKirim, @pKodeAgen, @pNamaAgenPembuat, @pKodeAgenPenerima, @pKoliAkhir); SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [PickupPoint], [KodeDestinasi], [DestinationPoint], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [Asuransi], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [KoliAkhir] FROM [ViewPengirimanPaketTersedia] WHERE ;"

#End Region
#Region "DELETE"
    Private FViewPengirimanPaketTersediaD As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [PickupPoint], [KodeDestinasi], [DestinationPoint], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [Asuransi], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [KoliAkhir] FROM [ViewPengirimanPaketTersedia] WHERE ; DELETE FROM [ViewPengirimanPaketTersedia] WHERE ;"
#End Region
#Region "DELETE FILTER"
    ''' <summary>
    ''' The same {0} filter feeds both statements, and the SELECT runs first. The reader therefore
    ''' sees the rows as they stood just before deletion, and DeleteFilter copies them into Rows as
    ''' a record of what was removed.
    ''' </summary>
    Private FViewPengirimanPaketTersediaDF As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [PickupPoint], [KodeDestinasi], [DestinationPoint], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [Asuransi], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [KoliAkhir] FROM [ViewPengirimanPaketTersedia] WHERE {0}; DELETE FROM [ViewPengirimanPaketTersedia] WHERE {0};"
#End Region
#Region "TRUNCATE"
    ''' <summary>
    ''' Produces no result set, so the AssignResult call in Truncate always ends with Rows empty and
    ''' IsHasResult False.
    ''' </summary>
    Private FViewPengirimanPaketTersediaT As String = "TRUNCATE TABLE [ViewPengirimanPaketTersedia];"
#End Region
#Region "UPDATE"
    Private FViewPengirimanPaketTersediaU As String = "UPDATE [ViewPengirimanPaketTersedia] SET [NoPengiriman] = @pNoPengiriman, [TglPengiriman] = @pTglPengiriman, [TipeCustomer] = @pTipeCustomer, [NamaCustomer] = @pNamaCustomer, [NamaPenerima] = @pNamaPenerima, [AlamatPenerima] = @pAlamatPenerima, [TelpPenerima] = @pTelpPenerima, [PickupPoint] = @pPickupPoint, [KodeDestinasi] = @pKodeDestinasi, [DestinationPoint] = @pDestinationPoint, [NamaProduk] = @pNamaProduk, [FlagProduk] = @pFlagProduk, [Qty] = @pQty, [BeratFinal] = @pBeratFinal, [PaketKonten] = @pPaketKonten, [Asuransi] = @pAsuransi, [TotalBiayaKirim] = @pTotalBiayaKirim, [KodeAgen] = @pKodeAgen, [NamaAgenPembuat] = @pNamaAgenPembuat, [KodeAgenPenerima] = @pKodeAgenPenerima, [KoliAkhir] = @pKoliAkhir WHERE ; SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [PickupPoint], [KodeDestinasi], [DestinationPoint], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [Asuransi], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [KoliAkhir] FROM [ViewPengirimanPaketTersedia] WHERE ;"
#End Region
#Region "UPDATE FILTER"
    ''' <summary>
    ''' {0} is the filter used by both statements and {1} is the raw SET list. Because the SELECT
    ''' runs before the UPDATE, Rows after UpdateFilter holds the values from before the change.
    ''' </summary>
    Private FViewPengirimanPaketTersediaUF As String = "SELECT [NoPengiriman], [TglPengiriman], [TipeCustomer], [NamaCustomer], [NamaPenerima], [AlamatPenerima], [TelpPenerima], [PickupPoint], [KodeDestinasi], [DestinationPoint], [NamaProduk], [FlagProduk], [Qty], [BeratFinal], [PaketKonten], [Asuransi], [TotalBiayaKirim], [KodeAgen], [NamaAgenPembuat], [KodeAgenPenerima], [KoliAkhir] FROM [ViewPengirimanPaketTersedia] WHERE {0}; UPDATE [ViewPengirimanPaketTersedia] SET {1} WHERE {0};"
#End Region
    ''' <summary>
    ''' Own-connection mode: SqlTransObj stays Nothing, so each call opens and closes a connection
    ''' of its own.
    ''' </summary>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub
    ''' <summary>
    ''' Transaction mode: ConnectionString stays empty and is never read, since every method checks
    ''' SqlTransObj first. The class keeps a reference to the same SqlTrans object the caller holds.
    ''' </summary>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub
    ''' <summary>
    ''' Runs the unfiltered SELECT and loads every row into Rows. Most methods below share this
    ''' pattern: prepare a private command or the shared transaction command, execute a reader, hand
    ''' it to AssignResult, set Result, clean up only what this call created, then record the
    ''' outcome in LastExecutionResult.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Er As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        ' Setup happens outside the Try, so a failure to open the connection escapes as an
        ' exception instead of returning as a FAILED result.
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            ' Common.CommandTimeout is read on every call, so changing it affects every later
            ' command in this class.
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewPengirimanPaketTersediaSA
            Cmd.Connection.Open()
        Else
            ' The shared command is changed in place. Its CommandText, CommandType and timeout
            ' stay set to this query until the next method overwrites them.
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketTersediaSA
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                ' The shared command may still carry the 21 parameters left by an earlier Insert
                ' or Update on the same SqlTrans. Clearing them stops them being sent with a query
                ' that declares none.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult clears Rows before reading, so rows from any earlier call are gone even
            ' if this query returns nothing.
            Er.IsHasResult = AssignResult(Dr)
            ' The reader must be closed before the shared transaction command can run another
            ' statement on the same connection. On the own-connection path this also closes the
            ' connection, because of CommandBehaviour.
            Dr.Close() : Dr = Nothing
            ' Result is set from Rows after the read, so zero rows is not an error. A view with 3
            ' rows gives SUCCESS and RowCount 3; an empty view gives EMPTY.
            If Rows.Count = 0 Then
                Er.Result = RESULTTYPE.EMPTY
            Else
                Er.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' Dr is still Nothing if ExecuteReader itself threw, hence the check. If the read
            ' fails partway, Rows keeps the rows AssignResult added before the exception. Only the
            ' message is kept and nothing is rethrown, so callers must check Result before
            ' trusting Rows.
            If Dr IsNot Nothing Then Dr.Close()
            Er.MessageException = ex.Message
            Er.Result = RESULTTYPE.FAILED
        End Try
        ' Closes only the command and connection this call created; the shared SqlTrans command is
        ' left for its owner to reuse.
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Er
        Return Er
    End Function
    ''' <summary>
    ''' Runs the by-key SELECT with no parameters bound, using the same setup and EMPTY/SUCCESS
    ''' rules as GetData. Update and IsKeyAvailable rely on the Rows and IsHasResult it leaves
    ''' behind.
    ''' </summary>
    Public Function GetDataByKey() As ExecutionResult
        Dim Er As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewPengirimanPaketTersediaSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketTersediaSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                ' Inside a transaction this removes parameters an earlier Insert may have left.
                ' That matters when IsKeyAvailable checks a row written earlier in the same
                ' SqlTrans.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Er.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            If Rows.Count = 0 Then
                Er.Result = RESULTTYPE.EMPTY
            Else
                Er.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Er.MessageException = ex.Message
            Er.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Er
        Return Er
    End Function
    ''' <summary>
    ''' Reads the rows matching a caller-supplied SQL condition. The text is formatted into the
    ''' query unchanged, so literal values inside it need quoting by the caller, for example
    ''' "[NoPengiriman] = 'P001'".
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Er As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FViewPengirimanPaketTersediaSAF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            ' Both branches format the same template with the same argument, so the two paths send
            ' identical SQL.
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewPengirimanPaketTersediaSAF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Er.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            If Rows.Count = 0 Then
                Er.Result = RESULTTYPE.EMPTY
            Else
                Er.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Er.MessageException = ex.Message
            Er.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Er
        Return Er
    End Function
    ''' <summary>
    ''' Works like GetDataFilter but caps the result at NumberOfRows rows. The number is formatted
    ''' as plain text: 0 returns no rows and gives EMPTY, and a negative value makes the server
    ''' reject the statement, giving FAILED.
    ''' </summary>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Er As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' The query has no ORDER BY, so when more than NumberOfRows rows match, the server
            ' decides which ones fall inside the limit; repeated calls may return different rows.
            Cmd.CommandText = String.Format(FViewPengirimanPaketTersediaSAFTOPN, Filter, NumberOfRows)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewPengirimanPaketTersediaSAFTOPN, Filter, NumberOfRows)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Er.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            If Rows.Count = 0 Then
                Er.Result = RESULTTYPE.EMPTY
            Else
                Er.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Er.MessageException = ex.Message
            Er.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Er
        Return Er
    End Function
    ''' <summary>
    ''' Inserts one row from 21 loosely typed values. Any argument may be Nothing to store SQL NULL;
    ''' otherwise it must convert to the SqlDbType declared for it below, or execution throws and
    ''' the result is FAILED.
    ''' </summary>
    Public Function Insert( _
                            ByVal pNoPengiriman As Object, _
                            ByVal pTglPengiriman As Object, _
                            ByVal pTipeCustomer As Object, _
                            ByVal pNamaCustomer As Object, _
                            ByVal pNamaPenerima As Object, _
                            ByVal pAlamatPenerima As Object, _
                            ByVal pTelpPenerima As Object, _
                            ByVal pPickupPoint As Object, _
                            ByVal pKodeDestinasi As Object, _
                            ByVal pDestinationPoint As Object, _
                            ByVal pNamaProduk As Object, _
                            ByVal pFlagProduk As Object, _
                            ByVal pQty As Object, _
                            ByVal pBeratFinal As Object, _
                            ByVal pPaketKonten As Object, _
                            ByVal pAsuransi As Object, _
                            ByVal pTotalBiayaKirim As Object, _
                            ByVal pKodeAgen As Object, _
                            ByVal pNamaAgenPembuat As Object, _
                            ByVal pKodeAgenPenerima As Object, _
                            ByVal pKoliAkhir As Object _
                        ) As ExecutionResult
        Dim Er As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewPengirimanPaketTersediaI
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketTersediaI
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Each parameter is added and then reached by position, so index n must belong to
                ' the (n+1)th Add. Inserting a new column means renumbering every index after it.
                Cmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                ' IIf evaluates both branches and returns Object. Nothing becomes DBNull.Value, so
                ' the column receives NULL; a Value left as Nothing would be treated by SqlCommand
                ' as an unsupplied parameter.
                Cmd.Parameters(0).Value = IIf(pNoPengiriman Is Nothing, DBNull.Value, pNoPengiriman)
                Cmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
                Cmd.Parameters(1).Value = IIf(pTglPengiriman Is Nothing, DBNull.Value, pTglPengiriman)
                Cmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(pTipeCustomer Is Nothing, DBNull.Value, pTipeCustomer)
                Cmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(pNamaCustomer Is Nothing, DBNull.Value, pNamaCustomer)
                Cmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = IIf(pNamaPenerima Is Nothing, DBNull.Value, pNamaPenerima)
                Cmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = IIf(pAlamatPenerima Is Nothing, DBNull.Value, pAlamatPenerima)
                Cmd.Parameters.Add("@pTelpPenerima", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(pTelpPenerima Is Nothing, DBNull.Value, pTelpPenerima)
                Cmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
                Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                Cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
                Cmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(pNamaProduk Is Nothing, DBNull.Value, pNamaProduk)
                Cmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(pFlagProduk Is Nothing, DBNull.Value, pFlagProduk)
                Cmd.Parameters.Add("@pQty", SqlDbType.Int)
                Cmd.Parameters(12).Value = IIf(pQty Is Nothing, DBNull.Value, pQty)
                Cmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
                Cmd.Parameters(13).Value = IIf(pBeratFinal Is Nothing, DBNull.Value, pBeratFinal)
                Cmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
                Cmd.Parameters(14).Value = IIf(pPaketKonten Is Nothing, DBNull.Value, pPaketKonten)
                Cmd.Parameters.Add("@pAsuransi", SqlDbType.VarChar)
                Cmd.Parameters(15).Value = IIf(pAsuransi Is Nothing, DBNull.Value, pAsuransi)
                Cmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
                Cmd.Parameters(16).Value = IIf(pTotalBiayaKirim Is Nothing, DBNull.Value, pTotalBiayaKirim)
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(17).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                Cmd.Parameters.Add("@pNamaAgenPembuat", SqlDbType.VarChar)
                Cmd.Parameters(18).Value = IIf(pNamaAgenPembuat Is Nothing, DBNull.Value, pNamaAgenPembuat)
                Cmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                Cmd.Parameters(19).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
                Cmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
                Cmd.Parameters(20).Value = IIf(pKoliAkhir Is Nothing, DBNull.Value, pKoliAkhir)

                ' Passing CommandBehaviour here means closing the reader after AssignResult also
                ' closes this connection.
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                ' Parameters from any earlier call on the shared command are removed first.
                ' Otherwise the Add calls below would append after them, and the fixed indexes 0
                ' to 20 would point at the old parameters.
                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pNoPengiriman Is Nothing, DBNull.Value, pNoPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTglPengiriman Is Nothing, DBNull.Value, pTglPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pTipeCustomer Is Nothing, DBNull.Value, pTipeCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pNamaCustomer Is Nothing, DBNull.Value, pNamaCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pNamaPenerima Is Nothing, DBNull.Value, pNamaPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pAlamatPenerima Is Nothing, DBNull.Value, pAlamatPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pTelpPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pTelpPenerima Is Nothing, DBNull.Value, pTelpPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pPickupPoint Is Nothing, DBNull.Value, pPickupPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pKodeDestinasi Is Nothing, DBNull.Value, pKodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pDestinationPoint Is Nothing, DBNull.Value, pDestinationPoint)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pNamaProduk Is Nothing, DBNull.Value, pNamaProduk)
                SqlTransObj.SqlCmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pFlagProduk Is Nothing, DBNull.Value, pFlagProduk)
                SqlTransObj.SqlCmd.Parameters.Add("@pQty", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pQty Is Nothing, DBNull.Value, pQty)
                SqlTransObj.SqlCmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pBeratFinal Is Nothing, DBNull.Value, pBeratFinal)
                SqlTransObj.SqlCmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(pPaketKonten Is Nothing, DBNull.Value, pPaketKonten)
                SqlTransObj.SqlCmd.Parameters.Add("@pAsuransi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = IIf(pAsuransi Is Nothing, DBNull.Value, pAsuransi)
                SqlTransObj.SqlCmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(pTotalBiayaKirim Is Nothing, DBNull.Value, pTotalBiayaKirim)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgenPembuat", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = IIf(pNamaAgenPembuat Is Nothing, DBNull.Value, pNamaAgenPembuat)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(pKodeAgenPenerima Is Nothing, DBNull.Value, pKodeAgenPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(20).Value = IIf(pKoliAkhir Is Nothing, DBNull.Value, pKoliAkhir)

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows and IsHasResult come from whatever result set the batch returns after the
            ' INSERT.
            Er.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            ' Unlike the Get methods, SUCCESS here does not depend on any row coming back; only an
            ' exception gives FAILED.
            Er.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Er.MessageException = ex.Message
            Er.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Er
        Return Er
    End Function
    ''' <summary>
    ''' Runs the fixed keyed delete batch with no parameters bound. Result is SUCCESS whenever
    ''' nothing throws, whether or not a row was affected, so the result does not show how many rows
    ''' were deleted.
    ''' </summary>
    Public Function DeleteByKey() As ExecutionResult
        Dim Er As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewPengirimanPaketTersediaD
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketTersediaD
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                ' As elsewhere, parameters left on the shared command by an earlier call are
                ' dropped so none are sent with this batch.
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Er.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            Er.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Er.MessageException = ex.Message
            Er.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Er
        Return Er
    End Function
    ''' <summary>
    ''' Deletes every row matching the caller's condition. With Filter "[KodeAgen] = 'A1'", the
    ''' batch first selects and then deletes the rows where KodeAgen is 'A1', and Rows ends up
    ''' holding the deleted rows.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Er As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FViewPengirimanPaketTersediaDF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewPengirimanPaketTersediaDF, Filter)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' IsHasResult True means at least one row matched the filter before deletion; RowCount
            ' gives how many, which is as close as this method gets to an affected-row count.
            Er.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            Er.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Er.MessageException = ex.Message
            Er.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Er
        Return Er
    End Function
    ''' <summary>
    ''' Empties the whole table in one statement, with no filter. It returns no result set, so Rows
    ''' is cleared and IsHasResult is False even on SUCCESS. On the transaction path the truncation
    ''' belongs to SqlTrn and rolls back with it.
    ''' </summary>
    Public Function Truncate() As ExecutionResult
        Dim Er As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewPengirimanPaketTersediaT
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketTersediaT
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Er.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            Er.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Er.MessageException = ex.Message
            Er.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Er
        Return Er
    End Function
    ''' <summary>
    ''' Holds the values Update writes. BeginUpdate fills it, the caller changes its fields, then
    ''' Update sends them. It is a single shared object, so a second BeginUpdate overwrites any
    ''' unsent edits.
    ''' </summary>
    Public UpdateRow As ViewPengirimanPaketTersediaRow = New ViewPengirimanPaketTersediaRow
    ''' <summary>
    ''' Loads the row returned by the key query into UpdateRow rather than into Rows. The mapping
    ''' copies AssignResult column by column, so a change to one must be repeated in the other.
    ''' </summary>
    Public Function BeginUpdate() As ExecutionResult
        Dim Er As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewPengirimanPaketTersediaSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            ' Reuses the by-key query text, so it selects the same rows GetDataByKey would.
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketTersediaSK
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows is emptied here and never refilled, so after BeginUpdate RowCount is 0 and Row
            ' throws; only UpdateRow holds the loaded data.
            Rows.Clear()
            ' Each row read overwrites the same UpdateRow, so when the query returns several rows
            ' only the last remains. When it returns none, UpdateRow keeps its previous values and
            ' the result is still SUCCESS.
            Do While Dr.Read
                ' Columns read with a direct CType (ordinals 0, 7, 9, 10, 11, 14, 15 and 18) must
                ' not be NULL. A NULL there makes the cast throw, and the method returns FAILED
                ' with the message.
                UpdateRow.NoPengiriman = CType(Dr(0), String)
                ' IIf returns Object, so a NULL date comes back as Nothing and converts to a
                ' DateTime? with no value instead of throwing.
                UpdateRow.TglPengiriman = CType(IIf(Dr.IsDBNull(1), Nothing, Dr(1)), DateTime?)
                UpdateRow.TipeCustomer = CStr(IIf(Dr.IsDBNull(2), Nothing, Dr(2)))
                UpdateRow.NamaCustomer = CStr(IIf(Dr.IsDBNull(3), Nothing, Dr(3)))
                UpdateRow.NamaPenerima = CStr(IIf(Dr.IsDBNull(4), Nothing, Dr(4)))
                UpdateRow.AlamatPenerima = CStr(IIf(Dr.IsDBNull(5), Nothing, Dr(5)))
                UpdateRow.TelpPenerima = CStr(IIf(Dr.IsDBNull(6), Nothing, Dr(6)))
                UpdateRow.PickupPoint = CType(Dr(7), String)
                UpdateRow.KodeDestinasi = CStr(IIf(Dr.IsDBNull(8), Nothing, Dr(8)))
                UpdateRow.DestinationPoint = CType(Dr(9), String)
                UpdateRow.NamaProduk = CType(Dr(10), String)
                UpdateRow.FlagProduk = CType(Dr(11), String)
                ' A NULL Qty is stored as 0, so a later Update writes 0 back to a column that was
                ' NULL.
                If Dr.IsDBNull(12) Then
                    UpdateRow.Qty = 0
                Else
                    UpdateRow.Qty = CType(Dr(12), Integer)
                End If
                If Dr.IsDBNull(13) Then
                    UpdateRow.BeratFinal = Nothing
                Else
                    ' The value passes through Double before becoming Decimal, so digits beyond
                    ' the precision of Double (about 15 significant digits) are rounded. A stored
                    ' 12.5 stays 12.5.
                    UpdateRow.BeratFinal = CDec(CDbl(Dr(13)))
                End If
                UpdateRow.PaketKonten = CType(Dr(14), String)
                UpdateRow.Asuransi = CType(Dr(15), String)
                If Dr.IsDBNull(16) Then
                    UpdateRow.TotalBiayaKirim = Nothing
                Else
                    UpdateRow.TotalBiayaKirim = CDec(CDbl(Dr(16)))
                End If
                UpdateRow.KodeAgen = CStr(IIf(Dr.IsDBNull(17), Nothing, Dr(17)))
                UpdateRow.NamaAgenPembuat = CType(Dr(18), String)
                UpdateRow.KodeAgenPenerima = CStr(IIf(Dr.IsDBNull(19), Nothing, Dr(19)))
                ' KoliAkhir follows the Qty rule: NULL is read as 0.
                If Dr.IsDBNull(20) Then
                    UpdateRow.KoliAkhir = 0
                Else
                    UpdateRow.KoliAkhir = CType(Dr(20), Integer)
                End If

            Loop
            Dr.Close() : Dr = Nothing
            ' SUCCESS is set whether or not any row was read. Unlike GetData there is no EMPTY
            ' outcome, so the result cannot show that UpdateRow was left unrefreshed.
            Er.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Er.MessageException = ex.Message
            Er.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Er
        Return Er
    End Function
    ''' <summary>
    ''' Writes UpdateRow through the keyed UPDATE batch. The expected order is BeginUpdate, then
    ''' changes to UpdateRow, then Update. Calling it without BeginUpdate sends whatever UpdateRow
    ''' holds, including the defaults of a new row.
    ''' </summary>
    Public Function Update() As ExecutionResult
        Dim Er As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FViewPengirimanPaketTersediaU
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FViewPengirimanPaketTersediaU
        End If
        Try
            If SqlTransObj Is Nothing Then
                ' Only on the own-connection path, GetDataByKey runs first on a separate
                ' connection of its own, replacing Rows and briefly LastExecutionResult. Its
                ' result is not checked and cannot stop the update. Cmd is already open, so two
                ' connections are open together for a moment.
                GetDataByKey()
                Cmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                ' Fields that BeginUpdate reads without a null check are passed straight through,
                ' since after a successful BeginUpdate they hold non-null values. The nullable
                ' ones go through IIf as in Insert.
                Cmd.Parameters(0).Value = UpdateRow.NoPengiriman
                Cmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
                Cmd.Parameters(1).Value = IIf(UpdateRow.TglPengiriman Is Nothing, DBNull.Value, UpdateRow.TglPengiriman)
                Cmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(UpdateRow.TipeCustomer Is Nothing, DBNull.Value, UpdateRow.TipeCustomer)
                Cmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(UpdateRow.NamaCustomer Is Nothing, DBNull.Value, UpdateRow.NamaCustomer)
                Cmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = IIf(UpdateRow.NamaPenerima Is Nothing, DBNull.Value, UpdateRow.NamaPenerima)
                Cmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = IIf(UpdateRow.AlamatPenerima Is Nothing, DBNull.Value, UpdateRow.AlamatPenerima)
                Cmd.Parameters.Add("@pTelpPenerima", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(UpdateRow.TelpPenerima Is Nothing, DBNull.Value, UpdateRow.TelpPenerima)
                Cmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = UpdateRow.PickupPoint
                Cmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                Cmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = UpdateRow.DestinationPoint
                Cmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = UpdateRow.NamaProduk
                Cmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = UpdateRow.FlagProduk
                Cmd.Parameters.Add("@pQty", SqlDbType.Int)
                ' Qty and KoliAkhir hold 0 after BeginUpdate reads a NULL, so they are sent as 0
                ' rather than NULL.
                Cmd.Parameters(12).Value = UpdateRow.Qty
                Cmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
                Cmd.Parameters(13).Value = UpdateRow.BeratFinal
                Cmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
                Cmd.Parameters(14).Value = UpdateRow.PaketKonten
                Cmd.Parameters.Add("@pAsuransi", SqlDbType.VarChar)
                Cmd.Parameters(15).Value = UpdateRow.Asuransi
                Cmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
                Cmd.Parameters(16).Value = IIf(UpdateRow.TotalBiayaKirim Is Nothing, DBNull.Value, UpdateRow.TotalBiayaKirim)
                Cmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                Cmd.Parameters(17).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                Cmd.Parameters.Add("@pNamaAgenPembuat", SqlDbType.VarChar)
                Cmd.Parameters(18).Value = UpdateRow.NamaAgenPembuat
                Cmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                Cmd.Parameters(19).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerima)
                Cmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
                Cmd.Parameters(20).Value = UpdateRow.KoliAkhir

                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                ' As in Insert, the shared command's parameters are cleared so indexes 0 to 20
                ' refer to the ones added next.
                SqlTransObj.SqlCmd.Parameters.Clear()

                SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar)
                ' The transaction path does not call GetDataByKey first, so here Rows changes only
                ' through AssignResult below.
                SqlTransObj.SqlCmd.Parameters(0).Value = UpdateRow.NoPengiriman
                SqlTransObj.SqlCmd.Parameters.Add("@pTglPengiriman", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(UpdateRow.TglPengiriman Is Nothing, DBNull.Value, UpdateRow.TglPengiriman)
                SqlTransObj.SqlCmd.Parameters.Add("@pTipeCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.TipeCustomer Is Nothing, DBNull.Value, UpdateRow.TipeCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaCustomer", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.NamaCustomer Is Nothing, DBNull.Value, UpdateRow.NamaCustomer)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.NamaPenerima Is Nothing, DBNull.Value, UpdateRow.NamaPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pAlamatPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.AlamatPenerima Is Nothing, DBNull.Value, UpdateRow.AlamatPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pTelpPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.TelpPenerima Is Nothing, DBNull.Value, UpdateRow.TelpPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pPickupPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = UpdateRow.PickupPoint
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeDestinasi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.KodeDestinasi Is Nothing, DBNull.Value, UpdateRow.KodeDestinasi)
                SqlTransObj.SqlCmd.Parameters.Add("@pDestinationPoint", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = UpdateRow.DestinationPoint
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaProduk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = UpdateRow.NamaProduk
                SqlTransObj.SqlCmd.Parameters.Add("@pFlagProduk", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = UpdateRow.FlagProduk
                SqlTransObj.SqlCmd.Parameters.Add("@pQty", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(12).Value = UpdateRow.Qty
                SqlTransObj.SqlCmd.Parameters.Add("@pBeratFinal", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(13).Value = UpdateRow.BeratFinal
                SqlTransObj.SqlCmd.Parameters.Add("@pPaketKonten", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(14).Value = UpdateRow.PaketKonten
                SqlTransObj.SqlCmd.Parameters.Add("@pAsuransi", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(15).Value = UpdateRow.Asuransi
                SqlTransObj.SqlCmd.Parameters.Add("@pTotalBiayaKirim", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(16).Value = IIf(UpdateRow.TotalBiayaKirim Is Nothing, DBNull.Value, UpdateRow.TotalBiayaKirim)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(17).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                SqlTransObj.SqlCmd.Parameters.Add("@pNamaAgenPembuat", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(18).Value = UpdateRow.NamaAgenPembuat
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgenPenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(19).Value = IIf(UpdateRow.KodeAgenPenerima Is Nothing, DBNull.Value, UpdateRow.KodeAgenPenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pKoliAkhir", SqlDbType.Int)
                SqlTransObj.SqlCmd.Parameters(20).Value = UpdateRow.KoliAkhir

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows and IsHasResult come from whatever the batch returns after the UPDATE. Result
            ' is SUCCESS whenever nothing throws, however many rows were changed.
            Er.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            Er.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Er.MessageException = ex.Message
            Er.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Er
        Return Er
    End Function
    ''' <summary>
    ''' Applies a raw SET list to all rows matching a raw condition, both formatted in unchanged.
    ''' For Filter "[NoPengiriman] = 'P001'" and SetValues "[Qty] = 2", the batch becomes "SELECT
    ''' ... WHERE [NoPengiriman] = 'P001'; UPDATE [ViewPengirimanPaketTersedia] SET [Qty] = 2 WHERE
    ''' [NoPengiriman] = 'P001';".
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Er As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FViewPengirimanPaketTersediaUF, Filter, SetValues)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FViewPengirimanPaketTersediaUF, Filter, SetValues)
        End If
        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else

                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' Rows holds the matched rows with their values from before the update; callers
            ' needing the new values must query again, for example with GetDataFilter.
            Er.IsHasResult = AssignResult(Dr)
            Dr.Close() : Dr = Nothing
            Er.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            Er.MessageException = ex.Message
            Er.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Er
        Return Er
    End Function
    ''' <summary>
    ''' Queue of rows for BulkInsert; callers add rows here. BulkInsert clears it only after a
    ''' successful copy, so after a failure the same rows stay queued and a retry sends them again.
    ''' </summary>
    Public InsertRow As List(Of ViewPengirimanPaketTersediaRow) = New List(Of ViewPengirimanPaketTersediaRow)

    ''' <summary>
    ''' Copies every queued InsertRow to the table with SqlBulkCopy in one call, rather than one
    ''' INSERT per row. It does not touch Rows. Unlike the other methods, the connection opens
    ''' inside the Try, so connection failures come back as FAILED.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Er As ExecutionResult = New ExecutionResult
        Try
            Dim dt As DataTable = New DataTable("ViewPengirimanPaketTersedia")
            ' Columns added without a type are String columns, so values from RowArray are stored
            ' as text and SqlBulkCopy converts them to the destination column types. A value that
            ' does not convert raises an error and the method returns FAILED.
            dt.Columns.Add("NoPengiriman")
            dt.Columns.Add("TglPengiriman")
            dt.Columns.Add("TipeCustomer")
            dt.Columns.Add("NamaCustomer")
            dt.Columns.Add("NamaPenerima")
            dt.Columns.Add("AlamatPenerima")
            dt.Columns.Add("TelpPenerima")
            dt.Columns.Add("PickupPoint")
            dt.Columns.Add("KodeDestinasi")
            dt.Columns.Add("DestinationPoint")
            dt.Columns.Add("NamaProduk")
            dt.Columns.Add("FlagProduk")
            dt.Columns.Add("Qty")
            dt.Columns.Add("BeratFinal")
            dt.Columns.Add("PaketKonten")
            dt.Columns.Add("Asuransi")
            dt.Columns.Add("TotalBiayaKirim")
            dt.Columns.Add("KodeAgen")
            dt.Columns.Add("NamaAgenPembuat")
            dt.Columns.Add("KodeAgenPenerima")
            dt.Columns.Add("KoliAkhir")
            For Each mRow As ViewPengirimanPaketTersediaRow In InsertRow
                ' RowArray must supply the values in the same order as the 21 columns above,
                ' because they are matched purely by position. An array longer than the column
                ' list makes DataRowCollection.Add throw.
                dt.Rows.Add(mRow.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                ' The Using blocks close this connection and the bulk copy whether or not
                ' WriteToServer succeeds.
                Using scon As SqlConnection = New SqlConnection(ConnectionString)
                    scon.Open()
                    Using bc As SqlBulkCopy = New SqlBulkCopy(scon)
                        ' No ColumnMappings are set, so SqlBulkCopy matches columns by position.
                        ' The Add order above must follow the destination table's column order,
                        ' not just its names.
                        bc.DestinationTableName = "ViewPengirimanPaketTersedia"
                        bc.WriteToServer(dt)
                    End Using
                    dt.Dispose()
                    Er.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                ' This overload enlists the copy in SqlTrn on the shared connection, so the rows
                ' commit or roll back with the rest of that transaction. SqlCon must already be
                ' open and must belong to SqlTrn.
                Using bc As SqlBulkCopy = New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    bc.DestinationTableName = "ViewPengirimanPaketTersedia"
                    bc.WriteToServer(dt)
                End Using
                dt.Dispose()
                Er.Result = RESULTTYPE.SUCCESS
            End If
            ' Reached only after a successful copy, since any exception jumps straight to the
            ' Catch.
            InsertRow.Clear()
        Catch ex As Exception
            Er.MessageException = ex.Message
            Er.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = Er
        Return Er
    End Function
    ''' <summary>
    ''' Returns whether the key query found at least one row, and replaces Rows and
    ''' LastExecutionResult as a side effect. GetDataByKey catches query errors itself and does not
    ''' set IsHasResult on failure, so check LastExecutionResult.Result to tell FAILED from a
    ''' missing key.
    ''' </summary>
    Public Function IsKeyAvailable() As Boolean
        Try
            Dim Er As ExecutionResult = GetDataByKey()
            If Er.IsHasResult Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Throw rethrows with the original stack trace. This mainly lets a connection-open
            ' failure reach the caller, since GetDataByKey opens its connection outside its Try.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies every row of the reader's current result set into new row objects in Rows, reading
    ''' columns by index 0 to 20. The reader must come from a SELECT in the column order this class
    ''' uses. It returns True when at least one row was read, for example RowCount 2 and True for a
    ''' two-row reader, and it leaves the reader open.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        ' Clearing first makes Rows reflect only this reader, even when it returns no rows.
        Rows.Clear()
        Do While Dr.Read
            Dim Row As New ViewPengirimanPaketTersediaRow
            ' Same null rules as BeginUpdate: the directly cast columns throw on NULL, and the
            ' calling method turns that into FAILED.
            Row.NoPengiriman = CType(Dr(0), String)
            Row.TglPengiriman = CType(IIf(Dr.IsDBNull(1), Nothing, Dr(1)), DateTime?)
            Row.TipeCustomer = CStr(IIf(Dr.IsDBNull(2), Nothing, Dr(2)))
            Row.NamaCustomer = CStr(IIf(Dr.IsDBNull(3), Nothing, Dr(3)))
            Row.NamaPenerima = CStr(IIf(Dr.IsDBNull(4), Nothing, Dr(4)))
            Row.AlamatPenerima = CStr(IIf(Dr.IsDBNull(5), Nothing, Dr(5)))
            Row.TelpPenerima = CStr(IIf(Dr.IsDBNull(6), Nothing, Dr(6)))
            Row.PickupPoint = CType(Dr(7), String)
            Row.KodeDestinasi = CStr(IIf(Dr.IsDBNull(8), Nothing, Dr(8)))
            Row.DestinationPoint = CType(Dr(9), String)
            Row.NamaProduk = CType(Dr(10), String)
            Row.FlagProduk = CType(Dr(11), String)
            ' NULL Qty and KoliAkhir both become 0, so Rows cannot tell a NULL from a stored zero.
            If Dr.IsDBNull(12) Then
                Row.Qty = 0
            Else
                Row.Qty = CType(Dr(12), Integer)
            End If
            If Dr.IsDBNull(13) Then
                Row.BeratFinal = Nothing
            Else
                ' Converts through Double as in BeginUpdate, with the same rounding beyond Double
                ' precision.
                Row.BeratFinal = CDec(CDbl(Dr(13)))
            End If
            Row.PaketKonten = CType(Dr(14), String)
            Row.Asuransi = CType(Dr(15), String)
            If Dr.IsDBNull(16) Then
                Row.TotalBiayaKirim = Nothing
            Else
                Row.TotalBiayaKirim = CDec(CDbl(Dr(16)))
            End If
            Row.KodeAgen = CStr(IIf(Dr.IsDBNull(17), Nothing, Dr(17)))
            Row.NamaAgenPembuat = CType(Dr(18), String)
            Row.KodeAgenPenerima = CStr(IIf(Dr.IsDBNull(19), Nothing, Dr(19)))
            If Dr.IsDBNull(20) Then
                Row.KoliAkhir = 0
            Else
                Row.KoliAkhir = CType(Dr(20), Integer)
            End If
            Rows.Add(Row)

        Loop
        If Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds a new typed DataTable from the current Rows on every read, then renames its columns
    ''' to spaced display names through Common.ReplaceColumnName. An empty Rows gives a table with
    ''' columns and no rows. Each access copies every row, so read it once and keep the result.
    ''' </summary>
    Public ReadOnly Property ViewPengirimanPaketTersediaDataTable As DataTable
        Get
            Dim dt As DataTable = New DataTable("ViewPengirimanPaketTersedia")
            dt.Columns.Add("NoPengiriman", GetType(System.String))
            dt.Columns.Add("TglPengiriman", GetType(System.DateTime))
            dt.Columns.Add("TipeCustomer", GetType(System.String))
            dt.Columns.Add("NamaCustomer", GetType(System.String))
            dt.Columns.Add("NamaPenerima", GetType(System.String))
            dt.Columns.Add("AlamatPenerima", GetType(System.String))
            dt.Columns.Add("TelpPenerima", GetType(System.String))
            dt.Columns.Add("PickupPoint", GetType(System.String))
            dt.Columns.Add("KodeDestinasi", GetType(System.String))
            dt.Columns.Add("DestinationPoint", GetType(System.String))
            dt.Columns.Add("NamaProduk", GetType(System.String))
            dt.Columns.Add("FlagProduk", GetType(System.String))
            dt.Columns.Add("Qty", GetType(System.Int32))
            dt.Columns.Add("BeratFinal", GetType(System.Decimal))
            dt.Columns.Add("PaketKonten", GetType(System.String))
            dt.Columns.Add("Asuransi", GetType(System.String))
            dt.Columns.Add("TotalBiayaKirim", GetType(System.Decimal))
            dt.Columns.Add("KodeAgen", GetType(System.String))
            dt.Columns.Add("NamaAgenPembuat", GetType(System.String))
            dt.Columns.Add("KodeAgenPenerima", GetType(System.String))
            dt.Columns.Add("KoliAkhir", GetType(System.Int32))

            For Each r As ViewPengirimanPaketTersediaRow In Rows
                ' Values are passed in the column order above, so this argument list and the
                ' column list must change together.
                dt.Rows.Add(r.NoPengiriman, r.TglPengiriman, r.TipeCustomer, r.NamaCustomer, r.NamaPenerima, r.AlamatPenerima, r.TelpPenerima, r.PickupPoint, r.KodeDestinasi, r.DestinationPoint, r.NamaProduk, r.FlagProduk, r.Qty, r.BeratFinal, r.PaketKonten, r.Asuransi, r.TotalBiayaKirim, r.KodeAgen, r.NamaAgenPembuat, r.KodeAgenPenerima, r.KoliAkhir)

            Next
            ' The rename list is rebuilt before every use, so it always holds exactly the 21 pairs
            ' set in PrepareNewColName.
            PrepareNewColName()
            Return Common.ReplaceColumnName(dt, SubColNameList)
        End Get
    End Property
    ''' <summary>
    ''' Pairs of column name and display name used by Common.ReplaceColumnName. Only
    ''' PrepareNewColName fills it.
    ''' </summary>
    Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
    ''' <summary>
    ''' Clears the list before refilling it, so repeated calls never pile up duplicate pairs.
    ''' Without the Clear, each DataTable read would add another 21 entries.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("NoPengiriman", "No Pengiriman"))
        SubColNameList.Add(New SubsColName("TglPengiriman", "Tgl Pengiriman"))
        SubColNameList.Add(New SubsColName("TipeCustomer", "Tipe Customer"))
        SubColNameList.Add(New SubsColName("NamaCustomer", "Nama Customer"))
        SubColNameList.Add(New SubsColName("NamaPenerima", "Nama Penerima"))
        SubColNameList.Add(New SubsColName("AlamatPenerima", "Alamat Penerima"))
        SubColNameList.Add(New SubsColName("TelpPenerima", "Telp Penerima"))
        SubColNameList.Add(New SubsColName("PickupPoint", "Pickup Point"))
        SubColNameList.Add(New SubsColName("KodeDestinasi", "Kode Destinasi"))
        SubColNameList.Add(New SubsColName("DestinationPoint", "Destination Point"))
        SubColNameList.Add(New SubsColName("NamaProduk", "Nama Produk"))
        SubColNameList.Add(New SubsColName("FlagProduk", "Flag Produk"))
        SubColNameList.Add(New SubsColName("Qty", "Qty"))
        SubColNameList.Add(New SubsColName("BeratFinal", "Berat Final"))
        SubColNameList.Add(New SubsColName("PaketKonten", "Paket Konten"))
        SubColNameList.Add(New SubsColName("Asuransi", "Asuransi"))
        SubColNameList.Add(New SubsColName("TotalBiayaKirim", "Total Biaya Kirim"))
        SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
        SubColNameList.Add(New SubsColName("NamaAgenPembuat", "Nama Agen Pembuat"))
        SubColNameList.Add(New SubsColName("KodeAgenPenerima", "Kode Agen Penerima"))
        SubColNameList.Add(New SubsColName("KoliAkhir", "Koli Akhir"))
    End Sub
End Class
