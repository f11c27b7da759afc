Imports System.Data.SqlClient

''' <summary>
''' Reads and writes the Process_TitipUang table through SqlClient and keeps the fetched records in
''' Rows as Process_TitipUangRow objects. Each data method either opens a connection of its own from
''' ConnectionString and closes it afterwards, or reuses the command, connection and transaction of
''' the SqlTrans object given to the second constructor and leaves them open for their owner. Every
''' read, and every write whose SQL ends in a SELECT, hands its reader to AssignResult, which
''' refills Rows, and the outcome is kept in LastExecutionResult. Update works only after
''' BeginUpdate has recorded a key and loaded UpdateRow for the caller to edit. BulkInsert sends the
''' rows queued in InsertRow in one SqlBulkCopy pass, and Process_TitipUangDataTable turns Rows into
''' a DataTable with spaced column labels.
''' </summary>
Public Class Process_TitipUang
    '< Object Manipulation >
    Public ConnectionString As String = "" 'Atur Connection String
    ''' <summary>
    ''' Passed to ExecuteReader only on the own-connection path. With CloseConnection, closing the
    ''' reader also closes the connection, so the explicit Connection.Close at the end of each
    ''' method finds it already closed, which SqlConnection accepts.
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Replaced at the end of every query, write, truncate and bulk method, so it always reflects
    ''' the most recent call. The one exception is Update returning early without a pending key,
    ''' which leaves it untouched.
    ''' </summary>
    Public LastExecutionResult As New ExecutionResult
    ''' <summary>
    ''' Owned by AssignResult, which clears and refills it on each call. BeginUpdate clears it
    ''' without refilling, so after BeginUpdate it is empty until the next read.
    ''' </summary>
    Public Rows As New List(Of Process_TitipUangRow)
    ''' <summary>
    ''' Replaced with a fresh object and filled by BeginUpdate. The caller edits its properties, and
    ''' Update sends every one of them back to the row that BeginUpdate located.
    ''' </summary>
    Public UpdateRow As New Process_TitipUangRow
    ''' <summary>
    ''' Queue consumed by BulkInsert. It is cleared only after a successful bulk write, so after a
    ''' failure the same rows are still there for another attempt.
    ''' </summary>
    Public InsertRow As New List(Of Process_TitipUangRow)
    ''' <summary>
    ''' Rebuilt from scratch by PrepareNewColName every time Process_TitipUangDataTable is read.
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)
    ''' <summary>
    ''' When set, every method runs on its SqlCmd, and BulkInsert also uses its SqlCon and SqlTrn.
    ''' None of the methods close or dispose it, so opening, committing and closing stay with
    ''' whoever created it.
    ''' </summary>
    Private SqlTransObj As SqlTrans

    Public ReadOnly Property Row As Process_TitipUangRow
        Get
            ' Throws ArgumentOutOfRangeException when Rows is empty, for example after a result of
            ' EMPTY or FAILED or right after BeginUpdate. Check RowCount first.
            Return Rows(0)
        End Get
    End Property

    Public ReadOnly Property RowCount As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new DataTable on each read, so changes made to the returned table never reach Rows.
    ''' The column order below must match the argument order of dt.Rows.Add inside the loop.
    ''' </summary>
    Public ReadOnly Property Process_TitipUangDataTable() As DataTable
        Get
            Dim dt As New DataTable("Process_TitipUang")
            dt.Columns.Add("KodeTitip", GetType(String))
            dt.Columns.Add("TanggalTitip", GetType(DateTime))
            dt.Columns.Add("KodePenitip", GetType(String))
            dt.Columns.Add("KodePerjalanan", GetType(String))
            dt.Columns.Add("NominalTitip", GetType(Decimal))
            dt.Columns.Add("Note", GetType(String))
            dt.Columns.Add("KodePenerima", GetType(String))
            dt.Columns.Add("KodeReferensiTitip", GetType(String))
            dt.Columns.Add("Lintang", GetType(String))
            dt.Columns.Add("Bujur", GetType(String))
            dt.Columns.Add("CB", GetType(String))
            dt.Columns.Add("CO", GetType(DateTime))
            dt.Columns.Add("MB", GetType(String))
            dt.Columns.Add("MO", GetType(DateTime))
            ' This loop variable hides the Row property inside the loop, so Row here means the
            ' current list item, not Rows(0).
            For Each Row As Process_TitipUangRow In Rows
                ' Values are matched to columns by position. Adding a field to the class means
                ' adding both a column above and an argument here, in the same place.
                dt.Rows.Add(Row.KodeTitip, Row.TanggalTitip, Row.KodePenitip, Row.KodePerjalanan, Row.NominalTitip, Row.Note, Row.KodePenerima, Row.KodeReferensiTitip, Row.Lintang, Row.Bujur, Row.CB, Row.CO, Row.MB, Row.MO)
            Next
            '---Rename Column
            PrepareNewColName()
            ' Builds the label pairs just before the call, so the list handed to
            ' Common.ReplaceColumnName always holds exactly the fourteen pairs below. Whatever
            ' that call returns is what callers receive.
            Return Common.ReplaceColumnName(dt, SubColNameList)
        End Get
    End Property

    ''' <summary>
    ''' Clears the list first so repeated reads of the DataTable property do not pile up duplicate
    ''' pairs. Each pair links a field name to a label, for example KodeTitip to "Kode Titip".
    ''' Fields whose label has no extra spaces, such as Note, map to themselves.
    ''' </summary>
    Public Sub PrepareNewColName()
        SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("KodeTitip", "Kode Titip"))
        SubColNameList.Add(New SubsColName("TanggalTitip", "Tanggal Titip"))
        SubColNameList.Add(New SubsColName("KodePenitip", "Kode Penitip"))
        SubColNameList.Add(New SubsColName("KodePerjalanan", "Kode Perjalanan"))
        SubColNameList.Add(New SubsColName("NominalTitip", "Nominal Titip"))
        SubColNameList.Add(New SubsColName("Note", "Note"))
        SubColNameList.Add(New SubsColName("KodePenerima", "Kode Penerima"))
        SubColNameList.Add(New SubsColName("KodeReferensiTitip", "Kode Referensi Titip"))
        SubColNameList.Add(New SubsColName("Lintang", "Lintang"))
        SubColNameList.Add(New SubsColName("Bujur", "Bujur"))
        SubColNameList.Add(New SubsColName("CB", "C B"))
        SubColNameList.Add(New SubsColName("CO", "C O"))
        SubColNameList.Add(New SubsColName("MB", "M B"))
        SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub

    '- Contructor
    Public Sub New(ByVal pConnectionString As String)
        ' Own-connection mode: each method later opens and closes a connection from this string,
        ' and SqlTransObj stays Nothing.
        ConnectionString = pConnectionString
    End Sub

    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        ' Shared mode: only the reference is kept. Every later call reconfigures and runs the
        ' command owned by this object.
        SqlTransObj = pSqlTransaction
    End Sub

    '< Generated Object Method >
    Private pkKodeTitip As String = Nothing

    ''' <summary>
    ''' Lists all fourteen columns in a fixed order. AssignResult reads by ordinal 0 to 13, so
    ''' reordering this list, or any other SELECT list in this class, would put values into the
    ''' wrong fields.
    ''' </summary>
    Private FProcess_TitipUangSA As String = "SELECT [KodeTitip], [TanggalTitip], [KodePenitip], [KodePerjalanan], [NominalTitip], [Note], [KodePenerima], [KodeReferensiTitip], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_TitipUang];"

    ''' <summary>
    ''' Loads the whole table into Rows. It returns EMPTY when no rows come back, SUCCESS when at
    ''' least one does, and FAILED with the exception message when the query throws.
    ''' </summary>
    Public Function GetData() As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        ' Builds a private command and connection, or else reuses the shared command. In the
        ' shared case CommandText and CommandTimeout overwrite whatever the previous call on that
        ' object left there.
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_TitipUangSA
            ' Opens the connection outside the Try, so a connection failure reaches the caller as
            ' an exception instead of a FAILED result.
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TitipUangSA
        End If

        Try
            If SqlTransObj Is Nothing Then
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' Removes parameters left on the shared command by an earlier call, such as the
                ' fourteen from Insert, which would otherwise go out with this statement.
                SqlTransObj.SqlCmd.Parameters.Clear()

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' IsHasResult becomes True as soon as at least one row was mapped into Rows.
            Result.IsHasResult = AssignResult(Dr)

            ' Closes the reader before any further use of the connection, because a shared
            ' SqlConnection cannot run another command while a reader on it is still open.
            Dr.Close()
            Dr = Nothing

            ' Here EMPTY and SUCCESS are decided by Rows.Count, whereas the write methods report
            ' SUCCESS whether or not any rows came back.
            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            ' Closes a half-read reader, stores the message and does not rethrow, so callers must
            ' inspect Result instead of catching exceptions.
            If Dr IsNot Nothing Then Dr.Close()
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        ' Only a connection this call created is closed and disposed. A shared transaction's
        ' connection stays open for its owner.
        If SqlTransObj Is Nothing Then
            Cmd.Connection.Close()
            Cmd.Dispose()
        End If
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Lookup by the single key column. BeginUpdate also runs this text, and Update reaches it
    ''' indirectly through GetDataByKey.
    ''' </summary>
    Private FProcess_TitipUangSK As String = "SELECT [KodeTitip], [TanggalTitip], [KodePenitip], [KodePerjalanan], [NominalTitip], [Note], [KodePenerima], [KodeReferensiTitip], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_TitipUang] WHERE [KodeTitip] = @pKodeTitip;"

    ''' <summary>
    ''' Loads the rows whose KodeTitip equals the given key into Rows and returns EMPTY or SUCCESS
    ''' on the same Rows.Count rule as GetData.
    ''' </summary>
    Public Function GetDataByKey(ByVal pKodeTitip As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_TitipUangSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TitipUangSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' Parameters(0) refers to this parameter only because it is the first one added to
                ' a fresh or freshly cleared collection.
                Cmd.Parameters.Add("@pKodeTitip", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeTitip

                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTitip", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeTitip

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
    ''' {0} is replaced by the caller's text verbatim, so Filter must be a complete SQL condition.
    ''' Any literal values inside it must already be quoted by the caller, because no parameters are
    ''' attached.
    ''' </summary>
    Private FProcess_TitipUangSAF As String = "SELECT [KodeTitip], [TanggalTitip], [KodePenitip], [KodePerjalanan], [NominalTitip], [Note], [KodePenerima], [KodeReferensiTitip], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_TitipUang] WHERE {0};"

    ''' <summary>
    ''' For example, Filter "[NominalTitip] &gt; 0" produces "... FROM [Process_TitipUang] WHERE
    ''' [NominalTitip] &gt; 0;". The EMPTY and SUCCESS rules are the same as in GetData.
    ''' </summary>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' String.Format does not interpret braces inside Filter itself, because Filter is an
            ' argument rather than part of the format string.
            Cmd.CommandText = String.Format(FProcess_TitipUangSAF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TitipUangSAF, Filter)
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
    ''' {1} takes the row count and {0} takes the condition. With no ORDER BY, the server decides
    ''' which of the matching rows make up the TOP set.
    ''' </summary>
    Private FProcess_TitipUangSAFTOPN As String = "SELECT TOP {1} [KodeTitip], [TanggalTitip], [KodePenitip], [KodePerjalanan], [NominalTitip], [Note], [KodePenerima], [KodeReferensiTitip], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_TitipUang] WHERE {0};"

    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' Argument order matters: Filter fills {0} and NumberOfRows fills {1}. For example,
            ' ("1=1", 5) gives "SELECT TOP 5 ... WHERE 1=1;".
            Cmd.CommandText = String.Format(FProcess_TitipUangSAFTOPN, Filter, NumberOfRows)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TitipUangSAFTOPN, Filter, NumberOfRows)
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
    ''' Inserts and then reads the same key back in one batch, so the reader returns the row as
    ''' stored, with any server-side conversions applied.
    ''' </summary>
    Private FProcess_TitipUangI As String = "INSERT INTO [Process_TitipUang] ([KodeTitip], [TanggalTitip], [KodePenitip], [KodePerjalanan], [NominalTitip], [Note], [KodePenerima], [KodeReferensiTitip], [Lintang], [Bujur], [CB], [CO], [MB], [MO]) VALUES (@pKodeTitip, @pTanggalTitip, @pKodePenitip, @pKodePerjalanan, @pNominalTitip, @pNote, @pKodePenerima, @pKodeReferensiTitip, @pLintang, @pBujur, @pCB, @pCO, @pMB, @pMO); SELECT [KodeTitip], [TanggalTitip], [KodePenitip], [KodePerjalanan], [NominalTitip], [Note], [KodePenerima], [KodeReferensiTitip], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_TitipUang] WHERE [KodeTitip] = @pKodeTitip;"

    ''' <summary>
    ''' Every argument is an Object, so callers may pass Nothing for any column. Nothing is sent as
    ''' NULL, and all other values are converted by SqlClient to the declared SqlDbType.
    ''' </summary>
    Public Function Insert(ByVal pKodeTitip As Object, ByVal pTanggalTitip As Object, ByVal pKodePenitip As Object, ByVal pKodePerjalanan As Object, ByVal pNominalTitip As Object, ByVal pNote As Object, ByVal pKodePenerima As Object, ByVal pKodeReferensiTitip As Object, ByVal pLintang As Object, ByVal pBujur As Object, ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, ByVal pMO As Object) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_TitipUangI
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TitipUangI
        End If

        Try
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pKodeTitip", SqlDbType.VarChar)
                ' IIf evaluates both arms, which is harmless here because both are plain values.
                ' For example, pNote = Nothing stores NULL in Note, and "abc" stores "abc".
                Cmd.Parameters(0).Value = IIf(pKodeTitip Is Nothing, DBNull.Value, pKodeTitip)
                Cmd.Parameters.Add("@pTanggalTitip", SqlDbType.DateTime)
                Cmd.Parameters(1).Value = IIf(pTanggalTitip Is Nothing, DBNull.Value, pTanggalTitip)
                Cmd.Parameters.Add("@pKodePenitip", SqlDbType.VarChar)
                Cmd.Parameters(2).Value = IIf(pKodePenitip Is Nothing, DBNull.Value, pKodePenitip)
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                Cmd.Parameters.Add("@pNominalTitip", SqlDbType.Decimal)
                Cmd.Parameters(4).Value = IIf(pNominalTitip Is Nothing, DBNull.Value, pNominalTitip)
                Cmd.Parameters.Add("@pNote", SqlDbType.VarChar)
                Cmd.Parameters(5).Value = IIf(pNote Is Nothing, DBNull.Value, pNote)
                Cmd.Parameters.Add("@pKodePenerima", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(pKodePenerima Is Nothing, DBNull.Value, pKodePenerima)
                Cmd.Parameters.Add("@pKodeReferensiTitip", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(pKodeReferensiTitip Is Nothing, DBNull.Value, pKodeReferensiTitip)
                Cmd.Parameters.Add("@pLintang", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(pLintang Is Nothing, DBNull.Value, pLintang)
                Cmd.Parameters.Add("@pBujur", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(pBujur Is Nothing, DBNull.Value, pBujur)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(11).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(12).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(13).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)

                ' The INSERT produces no result set, so the reader opens directly on the trailing
                ' SELECT and AssignResult leaves the new row in Rows.
                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                ' The shared path must clear first and then add the same fourteen parameters in
                ' the same order, since they are again addressed by index.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTitip", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeTitip Is Nothing, DBNull.Value, pKodeTitip)
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalTitip", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pTanggalTitip Is Nothing, DBNull.Value, pTanggalTitip)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePenitip", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pKodePenitip Is Nothing, DBNull.Value, pKodePenitip)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pKodePerjalanan Is Nothing, DBNull.Value, pKodePerjalanan)
                SqlTransObj.SqlCmd.Parameters.Add("@pNominalTitip", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pNominalTitip Is Nothing, DBNull.Value, pNominalTitip)
                SqlTransObj.SqlCmd.Parameters.Add("@pNote", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pNote Is Nothing, DBNull.Value, pNote)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pKodePenerima Is Nothing, DBNull.Value, pKodePenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeReferensiTitip", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pKodeReferensiTitip Is Nothing, DBNull.Value, pKodeReferensiTitip)
                SqlTransObj.SqlCmd.Parameters.Add("@pLintang", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pLintang Is Nothing, DBNull.Value, pLintang)
                SqlTransObj.SqlCmd.Parameters.Add("@pBujur", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pBujur Is Nothing, DBNull.Value, pBujur)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            Result.IsHasResult = AssignResult(Dr)

            Dr.Close()
            Dr = Nothing

            ' SUCCESS once no exception occurred. Whether the row was read back is reported
            ' separately in IsHasResult.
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
    ''' Selects the matching rows before deleting them, so after the call Rows holds copies of the
    ''' records that were removed.
    ''' </summary>
    Private FProcess_TitipUangD As String = "SELECT [KodeTitip], [TanggalTitip], [KodePenitip], [KodePerjalanan], [NominalTitip], [Note], [KodePenerima], [KodeReferensiTitip], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_TitipUang] WHERE [KodeTitip] = @pKodeTitip; DELETE FROM [Process_TitipUang] WHERE [KodeTitip] = @pKodeTitip;"

    ''' <summary>
    ''' Returns SUCCESS even when no row had this key. In that case IsHasResult is False and Rows is
    ''' empty.
    ''' </summary>
    Public Function DeleteByKey(ByVal pKodeTitip As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_TitipUangD
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TitipUangD
        End If

        Try
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pKodeTitip", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeTitip

                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTitip", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeTitip

                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            ' AssignResult consumes the SELECT result set, and the DELETE that follows it runs as
            ' the reader finishes and is closed.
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
    ''' {0} appears twice, so the same condition selects the rows reported in Rows and the rows that
    ''' are deleted.
    ''' </summary>
    Private FProcess_TitipUangDF As String = "SELECT [KodeTitip], [TanggalTitip], [KodePenitip], [KodePerjalanan], [NominalTitip], [Note], [KodePenerima], [KodeReferensiTitip], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_TitipUang] WHERE {0}; DELETE FROM [Process_TitipUang] WHERE {0};"

    ''' <summary>
    ''' For example, Filter "[KodePerjalanan] = 'A'" first copies every row of that trip into Rows
    ''' and then deletes those rows, reporting SUCCESS even when none matched.
    ''' </summary>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = String.Format(FProcess_TitipUangDF, Filter)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TitipUangDF, Filter)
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
    ''' Removes every row in the table with no condition and returns no result set.
    ''' </summary>
    Private FProcess_TitipUangT As String = "TRUNCATE TABLE [Process_TitipUang];"

    ''' <summary>
    ''' Follows the same pattern as the other writes. Because the statement returns no rows,
    ''' AssignResult empties Rows and IsHasResult ends up False.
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
            Cmd.CommandText = FProcess_TitipUangT
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TitipUangT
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

    Private FProcess_TitipUangU As String = "UPDATE [Process_TitipUang] SET [KodeTitip] = @ppkKodeTitip, [TanggalTitip] = @pTanggalTitip, [KodePenitip] = @pKodePenitip, [KodePerjalanan] = @pKodePerjalanan, [NominalTitip] = @pNominalTitip, [Note] = @pNote, [KodePenerima] = @pKodePenerima, [KodeReferensiTitip] = @pKodeReferensiTitip, [Lintang] = @pLintang, [Bujur] = @pBujur, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [KodeTitip] = @pkKodeTitip; SELECT [KodeTitip], [TanggalTitip], [KodePenitip], [KodePerjalanan], [NominalTitip], [Note], [KodePenerima], [KodeReferensiTitip], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_TitipUang] WHERE [KodeTitip] = @ppkKodeTitip;"

    ''' <summary>
    ''' Loads the row for the given key into UpdateRow rather than into Rows, preparing the next
    ''' Update call. It returns SUCCESS if a row was read and EMPTY if not, and leaves IsHasResult
    ''' unset.
    ''' </summary>
    Public Function BeginUpdate(ByVal pKodeTitip As String) As ExecutionResult
        ' Stored before the query runs, so the key remains pending even when the lookup comes back
        ' EMPTY or FAILED.
        pkKodeTitip = pKodeTitip

        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing

        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' Uses the same key lookup text as GetDataByKey.
            Cmd.CommandText = FProcess_TitipUangSK
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TitipUangSK
        End If

        Try
            If SqlTransObj Is Nothing Then
                Cmd.Parameters.Add("@pKodeTitip", SqlDbType.VarChar)
                Cmd.Parameters(0).Value = pKodeTitip

                Dr = Cmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeTitip", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pKodeTitip

                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Empties Rows and replaces UpdateRow, so values from an earlier BeginUpdate never
            ' carry over into this edit.
            Rows.Clear()
            UpdateRow = New Process_TitipUangRow
            ' Starts as EMPTY and switches to SUCCESS only once the loop has read a row.
            Result.Result = RESULTTYPE.EMPTY
            ' If more than one row came back, each overwrites the last, and UpdateRow keeps the
            ' final one.
            While Dr.Read
                UpdateRow.KodeTitip = Dr(0)
                UpdateRow.TanggalTitip = Dr(1)
                UpdateRow.KodePenitip = Dr(2)
                UpdateRow.KodePerjalanan = Dr(3)
                ' A NULL amount becomes Nothing. Any other value passes through CDbl before it is
                ' stored.
                If Dr.IsDBNull(4) Then
                    UpdateRow.NominalTitip = Nothing
                Else
                    UpdateRow.NominalTitip = CDbl(Dr(4))
                End If
                ' A NULL column becomes Nothing, which Update later sends back as NULL.
                UpdateRow.Note = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
                UpdateRow.KodePenerima = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
                UpdateRow.KodeReferensiTitip = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
                UpdateRow.Lintang = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
                UpdateRow.Bujur = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
                UpdateRow.CB = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
                UpdateRow.CO = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
                UpdateRow.MB = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
                UpdateRow.MO = IIf(Dr.IsDBNull(13), Nothing, Dr(13))
                Result.Result = RESULTTYPE.SUCCESS

            End While

            Dr.Close()
            Dr = Nothing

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
    ''' Writes UpdateRow back to the row selected by BeginUpdate, then refreshes Rows with that row
    ''' as stored.
    ''' </summary>
    Public Function Update() As ExecutionResult
        Dim Result As New ExecutionResult
        ' With no pending key, it returns a new ExecutionResult without touching the database or
        ' LastExecutionResult, so BeginUpdate must run first.
        If pkKodeTitip = Nothing Then
            Update = Result
            Exit Function
        End If
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing


        ' The command text is the UPDATE plus SELECT batch. The key parameter is added first, so
        ' the indexes used below run from 0 to 14.
        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            Cmd.CommandText = FProcess_TitipUangU
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FProcess_TitipUangU
        End If

        Try
            If SqlTransObj Is Nothing Then
                ' Only on the own-connection path, it first reloads the current stored row into
                ' Rows and LastExecutionResult over a separate connection, before the update is
                ' sent.
                GetDataByKey(pkKodeTitip)
                Cmd.Parameters.Add("@pkKodeTitip", SqlDbType.VarChar)
                ' Index 0 is the old key that the WHERE clause matches.
                Cmd.Parameters(0).Value = pkKodeTitip

                Cmd.Parameters.Add("@ppkKodeTitip", SqlDbType.VarChar)
                ' The first four fields of UpdateRow are sent as they are, and the rest pass
                ' through the Nothing-to-NULL conversion.
                Cmd.Parameters(1).Value = UpdateRow.KodeTitip
                Cmd.Parameters.Add("@pTanggalTitip", SqlDbType.DateTime)
                Cmd.Parameters(2).Value = UpdateRow.TanggalTitip
                Cmd.Parameters.Add("@pKodePenitip", SqlDbType.VarChar)
                Cmd.Parameters(3).Value = UpdateRow.KodePenitip
                Cmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                Cmd.Parameters(4).Value = UpdateRow.KodePerjalanan
                Cmd.Parameters.Add("@pNominalTitip", SqlDbType.Decimal)
                ' Nothing becomes DBNull.Value, so clearing a field in UpdateRow sets that column
                ' to NULL.
                Cmd.Parameters(5).Value = IIf(UpdateRow.NominalTitip Is Nothing, DBNull.Value, UpdateRow.NominalTitip)
                Cmd.Parameters.Add("@pNote", SqlDbType.VarChar)
                Cmd.Parameters(6).Value = IIf(UpdateRow.Note Is Nothing, DBNull.Value, UpdateRow.Note)
                Cmd.Parameters.Add("@pKodePenerima", SqlDbType.VarChar)
                Cmd.Parameters(7).Value = IIf(UpdateRow.KodePenerima Is Nothing, DBNull.Value, UpdateRow.KodePenerima)
                Cmd.Parameters.Add("@pKodeReferensiTitip", SqlDbType.VarChar)
                Cmd.Parameters(8).Value = IIf(UpdateRow.KodeReferensiTitip Is Nothing, DBNull.Value, UpdateRow.KodeReferensiTitip)
                Cmd.Parameters.Add("@pLintang", SqlDbType.VarChar)
                Cmd.Parameters(9).Value = IIf(UpdateRow.Lintang Is Nothing, DBNull.Value, UpdateRow.Lintang)
                Cmd.Parameters.Add("@pBujur", SqlDbType.VarChar)
                Cmd.Parameters(10).Value = IIf(UpdateRow.Bujur Is Nothing, DBNull.Value, UpdateRow.Bujur)
                Cmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                Cmd.Parameters(11).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                Cmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                Cmd.Parameters(12).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                Cmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                Cmd.Parameters(13).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                Cmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                Cmd.Parameters(14).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)

                ' The UPDATE produces no result set, so the reader opens on the SELECT of the row
                ' under its new key.
                Dr = Cmd.ExecuteReader(CommandBehaviour)

            Else
                ' The shared path adds the same fifteen parameters in the same order, because they
                ' are addressed by index 0 to 14.
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pkKodeTitip", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeTitip

                SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeTitip", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeTitip
                SqlTransObj.SqlCmd.Parameters.Add("@pTanggalTitip", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(2).Value = UpdateRow.TanggalTitip
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePenitip", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(3).Value = UpdateRow.KodePenitip
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePerjalanan", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(4).Value = UpdateRow.KodePerjalanan
                SqlTransObj.SqlCmd.Parameters.Add("@pNominalTitip", SqlDbType.Decimal)
                SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.NominalTitip Is Nothing, DBNull.Value, UpdateRow.NominalTitip)
                SqlTransObj.SqlCmd.Parameters.Add("@pNote", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.Note Is Nothing, DBNull.Value, UpdateRow.Note)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodePenerima", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.KodePenerima Is Nothing, DBNull.Value, UpdateRow.KodePenerima)
                SqlTransObj.SqlCmd.Parameters.Add("@pKodeReferensiTitip", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.KodeReferensiTitip Is Nothing, DBNull.Value, UpdateRow.KodeReferensiTitip)
                SqlTransObj.SqlCmd.Parameters.Add("@pLintang", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.Lintang Is Nothing, DBNull.Value, UpdateRow.Lintang)
                SqlTransObj.SqlCmd.Parameters.Add("@pBujur", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.Bujur Is Nothing, DBNull.Value, UpdateRow.Bujur)
                SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                SqlTransObj.SqlCmd.Parameters(14).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)

                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If

            ' Rows now holds the row as read back after the update. If no row carried the old key,
            ' Rows is empty and IsHasResult is False, yet the result still ends as SUCCESS.
            Result.IsHasResult = AssignResult(Dr)

            Dr.Close()
            Dr = Nothing
            ' Moves the pending key to the value just written, so a further Update on the same
            ' UpdateRow matches the row where it now lives. For example, after a change from A to
            ' B, the next call uses WHERE KodeTitip = 'B'.
            pkKodeTitip = UpdateRow.KodeTitip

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
    ''' The SELECT runs before the UPDATE, so Rows holds the matching rows as they were before
    ''' SetValues was applied. {1} takes the caller's SET list verbatim.
    ''' </summary>
    Private FProcess_TitipUangUF As String = "SELECT [KodeTitip], [TanggalTitip], [KodePenitip], [KodePerjalanan], [NominalTitip], [Note], [KodePenerima], [KodeReferensiTitip], [Lintang], [Bujur], [CB], [CO], [MB], [MO] FROM [Process_TitipUang] WHERE {0}; UPDATE [Process_TitipUang] SET {1} WHERE {0};"

    ''' <summary>
    ''' For example, Filter "[KodeTitip] = 'A'" with SetValues "[Note] = 'x'" copies row A into Rows
    ''' and then sets its Note. The result is SUCCESS even when no rows matched.
    ''' </summary>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
        Dim Result As New ExecutionResult
        Dim Cmd As SqlCommand = Nothing
        Dim Dr As SqlDataReader = Nothing


        If SqlTransObj Is Nothing Then
            Cmd = New SqlCommand
            Cmd.Connection = New SqlConnection(ConnectionString)
            Cmd.CommandType = CommandType.Text
            Cmd.CommandTimeout = Common.CommandTimeout
            ' Filter is used for both WHERE clauses, and SetValues is used only after SET.
            Cmd.CommandText = String.Format(FProcess_TitipUangUF, Filter, SetValues)
            Cmd.Connection.Open()
        Else
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TitipUangUF, Filter, SetValues)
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
    ''' Copies every queued InsertRow item to the table in a single bulk write. Rows and the other
    ''' row-level members are left untouched.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult
        Try
            Dim dt As New DataTable("Process_TitipUang")
            ' Columns created without a type default to String. Since no ColumnMappings are set,
            ' SqlBulkCopy matches them to the table by ordinal position, so this order must follow
            ' the table's own column order.
            dt.Columns.Add("KodeTitip")
            dt.Columns.Add("TanggalTitip")
            dt.Columns.Add("KodePenitip")
            dt.Columns.Add("KodePerjalanan")
            dt.Columns.Add("NominalTitip")
            dt.Columns.Add("Note")
            dt.Columns.Add("KodePenerima")
            dt.Columns.Add("KodeReferensiTitip")
            dt.Columns.Add("Lintang")
            dt.Columns.Add("Bujur")
            dt.Columns.Add("CB")
            dt.Columns.Add("CO")
            dt.Columns.Add("MB")
            dt.Columns.Add("MO")
            For Each Row As Process_TitipUangRow In InsertRow
                ' RowArray supplies the values by position, so its element order must match these
                ' fourteen columns.
                dt.Rows.Add(Row.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                ' The Using blocks dispose the bulk copier and the connection even when
                ' WriteToServer throws.
                Using SqlCon As New SqlConnection(ConnectionString)
                    SqlCon.Open()
                    Using SqlBulk As New SqlBulkCopy(SqlCon)
                        SqlBulk.DestinationTableName = "Process_TitipUang"
                        ' Sends all rows of dt in one operation. When no transaction is supplied,
                        ' SqlBulkCopy does not wrap the load in one.
                        SqlBulk.WriteToServer(dt)
                    End Using

                    dt.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                    InsertRow.Clear()
                    ' Exit Try leaves the Using block, so the connection is still disposed on the
                    ' way out.
                    Exit Try
                End Using
            Else
                ' Runs on the caller's open connection and inside its transaction, so the inserted
                ' rows are committed or rolled back together with the rest of that transaction.
                Using SqlBulk As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    SqlBulk.DestinationTableName = "Process_TitipUang"
                    SqlBulk.WriteToServer(dt)
                End Using
                dt.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
                ' The queue is cleared only here and in the matching branch above, after
                ' WriteToServer has returned.
                InsertRow.Clear()
                Exit Try
            End If

        Catch ex As Exception
            ' On failure both dt and the InsertRow queue are left as they were, so calling
            ' BulkInsert again resends the same rows.
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Returns True when a row with this KodeTitip already exists. Because it runs through
    ''' GetDataByKey, it also replaces Rows and LastExecutionResult.
    ''' </summary>
    Public Function IsKeyAvailable(ByVal pKodeTitip As String) As Boolean
        Try
            Dim Result As ExecutionResult = GetDataByKey(pKodeTitip)
            ' A failed query does not throw from GetDataByKey, so the answer then rests on
            ' whatever IsHasResult holds in the returned result.
            If Result.IsHasResult Then
                IsKeyAvailable = True
            Else
                IsKeyAvailable = False
            End If

        Catch ex As Exception
            ' Rethrows with the original stack, so the Try changes nothing about which exceptions
            ' reach the caller.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Turns every record of the reader's current result set into a Process_TitipUangRow in Rows
    ''' and returns True when at least one was read. It is shared by every reading and writing
    ''' method except BeginUpdate and BulkInsert.
    ''' </summary>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
        ' Cleared first so each call reflects only the latest result set. An empty reader
        ' therefore leaves Rows empty.
        Rows.Clear()
        Dim Row As Process_TitipUangRow
        While Dr.Read
            Row = New Process_TitipUangRow
            ' Columns are read by ordinal, so this mapping depends on every SELECT in the class
            ' listing the fourteen columns in the same order.
            Row.KodeTitip = Dr(0)
            Row.TanggalTitip = Dr(1)
            Row.KodePenitip = Dr(2)
            Row.KodePerjalanan = Dr(3)
            If Dr.IsDBNull(4) Then
                Row.NominalTitip = Nothing
            Else
                ' A non-NULL amount is passed through CDbl before it is stored, mirroring
                ' BeginUpdate.
                Row.NominalTitip = CDbl(Dr(4))
            End If

            ' IIf evaluates both arms, so Dr(5) is read even for a NULL column. That read returns
            ' DBNull.Value without error, and the value is then discarded in favour of Nothing.
            Row.Note = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
            Row.KodePenerima = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
            Row.KodeReferensiTitip = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
            Row.Lintang = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
            Row.Bujur = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
            Row.CB = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
            Row.CO = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
            Row.MB = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
            Row.MO = IIf(Dr.IsDBNull(13), Nothing, Dr(13))

            Rows.Add(Row)
        End While

        ' Equivalent to returning whether Rows.Count > 0. Callers use this as IsHasResult.
        If Rows.Count > 0 Then
            AssignResult = True
        Else
            AssignResult = False
        End If
    End Function
End Class
