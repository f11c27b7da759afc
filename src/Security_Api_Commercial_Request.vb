Imports System.Data
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.ServiceModel.Activation
Imports System.Web.Script.Serialization
Public Class Security_Api_Commercial_Request
	Public ConnectionString As String = ""
	Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
	Public LastExecutionResult As New ExecutionResult
    Public Rows As List(Of Security_Api_Commercial_RequestRow) = New List(Of Security_Api_Commercial_RequestRow)
	Public UpdateRow As New Security_Api_Commercial_RequestRow
	Public InsertRow As New List(Of Security_Api_Commercial_RequestRow)
	Private SubColNameList As List(Of SubsColName) = New List(Of SubsColName)
	Private SqlTransObj As SqlTrans
	Private pkId As Integer = 0
	Private FSecurity_Api_Commercial_RequestSA As String = "SELECT [Id], [ApiKey], [RequestDateTime], [Counter] FROM [Security_Api_Commercial_Request];"
	Private FSecurity_Api_Commercial_RequestSAF As String = "SELECT [Id], [ApiKey], [RequestDateTime], [Counter] FROM [Security_Api_Commercial_Request] WHERE {0};"
	Private FSecurity_Api_Commercial_RequestSAFTOPN As String = "SELECT TOP {1} [Id], [ApiKey], [RequestDateTime], [Counter] FROM [Security_Api_Commercial_Request] WHERE {0};"
	Private FSecurity_Api_Commercial_RequestSK As String = "SELECT [Id], [ApiKey], [RequestDateTime], [Counter] FROM [Security_Api_Commercial_Request] WHERE [Id] = @pId;"
	Private FSecurity_Api_Commercial_RequestI As String = "INSERT INTO [Security_Api_Commercial_Request] ([ApiKey], [RequestDateTime], [Counter]) VALUES (@pApiKey, @pRequestDateTime, @pCounter); SELECT [Id], [ApiKey], [RequestDateTime], [Counter] FROM [Security_Api_Commercial_Request] WHERE [Id] = SCOPE_IDENTITY();"
	Private FSecurity_Api_Commercial_RequestD As String = "SELECT [Id], [ApiKey], [RequestDateTime], [Counter] FROM [Security_Api_Commercial_Request] WHERE [Id] = @pId; DELETE FROM [Security_Api_Commercial_Request] WHERE [Id] = @pId;"
	Private FSecurity_Api_Commercial_RequestDF As String = "SELECT [Id], [ApiKey], [RequestDateTime], [Counter] FROM [Security_Api_Commercial_Request] WHERE {0}; DELETE FROM [Security_Api_Commercial_Request] WHERE {0};"
	Private FSecurity_Api_Commercial_RequestT As String = "TRUNCATE TABLE [Security_Api_Commercial_Request];"
    Private FSecurity_Api_Commercial_RequestU As String = "UPDATE [Security_Api_Commercial_Request] SET [ApiKey] = @pApiKey, [RequestDateTime] = @pRequestDateTime, [Counter] = @pCounter WHERE [Id] = @pkId; SELECT [Id], [ApiKey], [RequestDateTime], [Counter] FROM [Security_Api_Commercial_Request] WHERE [Id] = @pkId;"
    Private FSecurity_Api_Commercial_RequestUF As String = "SELECT [Id], [ApiKey], [RequestDateTime], [Counter] FROM [Security_Api_Commercial_Request] WHERE {0}; UPDATE [Security_Api_Commercial_Request] SET {1} WHERE {0};"
    Public ReadOnly Property Security_Api_Commercial_RequestDataTable As DataTable
		Get
			Dim DT As New DataTable("Security_Api_Commercial_Request")
			DT.Columns.Add("Id", GetType(Integer))
			DT.Columns.Add("ApiKey", GetType(String))
			DT.Columns.Add("RequestDateTime", GetType(DateTime))
			DT.Columns.Add("Counter", GetType(Integer))
            For Each Row As Security_Api_Commercial_RequestRow In Rows
                DT.Rows.Add(Row.Id, Row.ApiKey, Row.RequestDateTime, Row.Counter)
			Next
            PrepareNewColName()
            Return Common.ReplaceColumnName(DT, SubColNameList)
		End Get
	End Property
	Public Sub PrepareNewColName()
		SubColNameList.Clear()
        SubColNameList.Add(New SubsColName("Id", "Id"))
        SubColNameList.Add(New SubsColName("ApiKey", "Api Key"))
        SubColNameList.Add(New SubsColName("RequestDateTime", "Request Date Time"))
        SubColNameList.Add(New SubsColName("Counter", "Counter"))
	End Sub
	Public ReadOnly Property Row As Security_Api_Commercial_RequestRow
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
    ''' Security_Api_Commercial_Request class constructor
    ''' </summary>
    ''' <param name="pConnectionString">SQL Connection String</param>
    Public Sub New(ByVal pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub
    ''' <summary>
    ''' Security_Api_Commercial_Request class constructor with SQL Transaction
    ''' </summary>
    ''' <param name="pSqlTransaction">SQL Transaction</param>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub
    ''' <summary>
    ''' Get Security Api Commercial Request data from database
    ''' </summary>
    ''' <returns>True if success, otherwise error message will populated in LastExecutionResults.Exception and return value will false</returns>
    Public Function GetData(
) As ExecutionResult
        'Init variable
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            '--- INISIALISASI SQL QUERY COMMAND
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FSecurity_Api_Commercial_RequestSA
            SqlCmd.Connection.Open()
        Else
            '--- INISIALISASI SQL QUERY COMMAND
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_Api_Commercial_RequestSA
        End If
        Try
            '--- EKSEKUSI QUERY
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            '--- ASSIGN HASIL EKSEKUSI KE PROPERTY
            Result.IsHasResult = AssignResult(Dr)
            '--- TUTUP DataReader
            Dr.Close() : Dr = Nothing
            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            '--- TERJADI ERROR SAAT EXECUTE QUERY
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            '--- DISPOSE SqlCommand
            SqlCmd.Connection.Close()
            SqlCmd.Dispose() : SqlCmd = Nothing
        End If
        '--- KEMBALIKAN STATUS SUKSES / GAGAL
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Get Security Api Commercial Request data from database by Primary Key(s)
    ''' </summary>
    ''' <returns>True if success, otherwise error message will populated in LastExecutionResults.Exception and return value will false</returns>
    Public Function GetDataByKey(ByVal pId As Integer) As ExecutionResult
        'Init variable
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            '--- INISIALISASI SQL QUERY COMMAND
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FSecurity_Api_Commercial_RequestSK
            SqlCmd.Connection.Open()
        Else
            '--- INISIALISASI SQL QUERY COMMAND
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_Api_Commercial_RequestSK
        End If

        Try
            '--- EKSEKUSI QUERY
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pId", SqlDbType.Int) : SqlCmd.Parameters(0).Value = pId
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int) : SqlTransObj.SqlCmd.Parameters(0).Value = pId
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            '--- ASSIGN HASIL EKSEKUSI KE PROPERTY
            Result.IsHasResult = AssignResult(Dr)
            '--- TUTUP DataReader
            Dr.Close() : Dr = Nothing
            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            '--- TERJADI ERROR SAAT EXECUTE QUERY
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            '--- DISPOSE SqlCommand
            SqlCmd.Connection.Close()
            SqlCmd.Dispose() : SqlCmd = Nothing
        End If
        '--- KEMBALIKAN STATUS SUKSES / GAGAL
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Get Security Api Commercial Request data from database by Filter
    ''' </summary>
    ''' <param name="Filter">SQL Where Clause</param>
    ''' <returns>True if success, otherwise error message will populated in LastExecutionResults.Exception and return value will false</returns>
    Public Function GetDataFilter(ByVal Filter As String
) As ExecutionResult
        'Init variable
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            '--- INISIALISASI SQL QUERY COMMAND
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FSecurity_Api_Commercial_RequestSAF, Filter)
            SqlCmd.Connection.Open()
        Else
            '--- INISIALISASI SQL QUERY COMMAND
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_Api_Commercial_RequestSAF, Filter)
        End If
        Try
            '--- EKSEKUSI QUERY
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            '--- ASSIGN HASIL EKSEKUSI KE PROPERTY
            Result.IsHasResult = AssignResult(Dr)
            '--- TUTUP DataReader
            Dr.Close() : Dr = Nothing
            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            '--- TERJADI ERROR SAAT EXECUTE QUERY
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            '--- DISPOSE SqlCommand
            SqlCmd.Connection.Close()
            SqlCmd.Dispose() : SqlCmd = Nothing
        End If
        '--- KEMBALIKAN STATUS SUKSES / GAGAL
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Get Security Api Commercial Request data from database by Filter
    ''' </summary>
    ''' <param name="Filter">SQL Where Clause</param>
    ''' <param name="NumberOfRows">SQL Top N Clause Value</param>
    ''' <returns>True if success, otherwise error message will populated in LastExecutionResults.Exception and return value will false</returns>
    Public Function GetDataFilterTopN(ByVal Filter As String,
								 ByVal NumberOfRows As Integer
) As ExecutionResult
        'Init variable
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            '--- INISIALISASI SQL QUERY COMMAND
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FSecurity_Api_Commercial_RequestSAFTOPN, Filter, NumberOfRows)
            SqlCmd.Connection.Open()
        Else
            '--- INISIALISASI SQL QUERY COMMAND
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_Api_Commercial_RequestSAFTOPN, Filter, NumberOfRows)
        End If
        Try
            '--- EKSEKUSI QUERY
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            '--- ASSIGN HASIL EKSEKUSI KE PROPERTY
            Result.IsHasResult = AssignResult(Dr)
            '--- TUTUP DataReader
            Dr.Close() : Dr = Nothing
            If Rows.Count = 0 Then
                Result.Result = RESULTTYPE.EMPTY
            Else
                Result.Result = RESULTTYPE.SUCCESS
            End If
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            '--- TERJADI ERROR SAAT EXECUTE QUERY
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            '--- DISPOSE SqlCommand
            SqlCmd.Connection.Close()
            SqlCmd.Dispose() : SqlCmd = Nothing
        End If
        '--- KEMBALIKAN STATUS SUKSES / GAGAL
        LastExecutionResult = Result
        Return Result
    End Function

    ''' <summary>
    ''' Insert Security Api Commercial Request into database
    ''' </summary>
    ''' <returns>True if success, otherwise error message will populated in LastExecutionResults.Exception and return value will false</returns>
    Public Function Insert(ByVal pApiKey As Object,
								 ByVal pRequestDateTime As Object,
								 ByVal pCounter As Object
) As ExecutionResult
        'Init variable
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            '--- INISIALISASI SQL QUERY COMMAND
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FSecurity_Api_Commercial_RequestI
            SqlCmd.Connection.Open()
        Else
            '--- INISIALISASI SQL QUERY COMMAND
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_Api_Commercial_RequestI
        End If
        Try
            '--- EKSEKUSI QUERY
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pApiKey", SqlDbType.VarChar) : SqlCmd.Parameters(0).Value = IIf(pApiKey Is Nothing, DBNull.Value, pApiKey)
                SqlCmd.Parameters.Add("@pRequestDateTime", SqlDbType.DateTime) : SqlCmd.Parameters(1).Value = IIf(pRequestDateTime Is Nothing, DBNull.Value, pRequestDateTime)
                SqlCmd.Parameters.Add("@pCounter", SqlDbType.Int) : SqlCmd.Parameters(2).Value = IIf(pCounter Is Nothing, DBNull.Value, pCounter)
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pApiKey", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pApiKey Is Nothing, DBNull.Value, pApiKey)
                SqlTransObj.SqlCmd.Parameters.Add("@pRequestDateTime", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pRequestDateTime Is Nothing, DBNull.Value, pRequestDateTime)
                SqlTransObj.SqlCmd.Parameters.Add("@pCounter", SqlDbType.Int) : SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pCounter Is Nothing, DBNull.Value, pCounter)
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            '--- ASSIGN HASIL EKSEKUSI KE PROPERTY
            Result.IsHasResult = AssignResult(Dr)
            '--- TUTUP DataReader
            Dr.Close() : Dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            '--- TERJADI ERROR SAAT EXECUTE QUERY
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            '--- DISPOSE SqlCommand
            SqlCmd.Connection.Close()
            SqlCmd.Dispose() : SqlCmd = Nothing
        End If
        '--- KEMBALIKAN STATUS SUKSES / GAGAL
        LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    '''  Delete Security Api Commercial Request by Primary Key(s) from database
    ''' </summary>
    ''' <returns>True if success, otherwise error message will populated in LastExecutionResults.Exception and return value will false</returns>
    Public Function DeleteByKey(ByVal pId As Integer
) As ExecutionResult
        'Init variable
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            '--- INISIALISASI SQL QUERY COMMAND
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FSecurity_Api_Commercial_RequestD
            SqlCmd.Connection.Open()
        Else
            '--- INISIALISASI SQL QUERY COMMAND
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_Api_Commercial_RequestD
        End If
        Try
            '--- EKSEKUSI QUERY
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pId", SqlDbType.Int) : SqlCmd.Parameters(0).Value = pId
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int) : SqlTransObj.SqlCmd.Parameters(0).Value = pId
                Dr = SqlTransObj.SqlCmd.ExecuteReader()
            End If
            '--- ASSIGN HASIL EKSEKUSI KE PROPERTY
            Result.IsHasResult = AssignResult(Dr)
            '--- TUTUP DataReader
            Dr.Close() : Dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            '--- TERJADI ERROR SAAT EXECUTE QUERY
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            '--- DISPOSE SqlCommand
            SqlCmd.Connection.Close()
            SqlCmd.Dispose() : SqlCmd = Nothing
        End If
        '--- KEMBALIKAN STATUS SUKSES / GAGAL
        LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Delete Security Api Commercial Request by Filter from database
    ''' </summary>
    ''' <param name="Filter">SQL Where Clause</param>
    ''' <returns>True if success, otherwise error message will populated in LastExecutionResults.Exception and return value will false</returns>
    Public Function DeleteFilter(ByVal Filter As String
) As ExecutionResult
        'Init variable
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            '--- INISIALISASI SQL QUERY COMMAND
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FSecurity_Api_Commercial_RequestDF, Filter)
            SqlCmd.Connection.Open()
        Else
            '--- INISIALISASI SQL QUERY COMMAND
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_Api_Commercial_RequestDF, Filter)
        End If
        Try
            '--- EKSEKUSI QUERY
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            '--- ASSIGN HASIL EKSEKUSI KE PROPERTY
            Result.IsHasResult = AssignResult(Dr)
            '--- TUTUP DataReader
            Dr.Close() : Dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            '--- TERJADI ERROR SAAT EXECUTE QUERY
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            '--- DISPOSE SqlCommand
            SqlCmd.Connection.Close()
            SqlCmd.Dispose() : SqlCmd = Nothing
        End If
        '--- KEMBALIKAN STATUS SUKSES / GAGAL
        LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Delete all data from table
    ''' </summary>
    ''' <returns>True if success, otherwise error message will populated in LastExecutionResults.Exception and return value will false</returns>
    Public Function Truncate(
) As ExecutionResult
        'Init variable
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            '--- INISIALISASI SQL QUERY COMMAND
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FSecurity_Api_Commercial_RequestT
            SqlCmd.Connection.Open()
        Else
            '--- INISIALISASI SQL QUERY COMMAND
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_Api_Commercial_RequestT
        End If
        Try
            '--- EKSEKUSI QUERY
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            '--- ASSIGN HASIL EKSEKUSI KE PROPERTY
            Result.IsHasResult = AssignResult(Dr)
            '--- TUTUP DataReader
            Dr.Close() : Dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            '--- TERJADI ERROR SAAT EXECUTE QUERY
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            '--- DISPOSE SqlCommand
            SqlCmd.Connection.Close()
            SqlCmd.Dispose() : SqlCmd = Nothing
        End If
        '--- KEMBALIKAN STATUS SUKSES / GAGAL
        LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Initialize value of Security Api Commercial Request's Properties based on Primary Key(s) for updating purpose
    ''' </summary>
    ''' <returns>True if success, otherwise error message will populated in LastExecutionResults.Exception and return value will false</returns>
    Public Function BeginUpdate(ByVal pId As Integer) As ExecutionResult
        Me.pkId = pId
        '--- INISIALISASI VARIABEL
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            '--- INISIALISASI SQL QUERY COMMAND
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = FSecurity_Api_Commercial_RequestSK
            SqlCmd.Connection.Open()
        Else
            '--- INISIALISASI SQL QUERY COMMAND
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = FSecurity_Api_Commercial_RequestSK
        End If
        Try
            '--- EKSEKUSI QUERY
            If SqlTransObj Is Nothing Then
                SqlCmd.Parameters.Add("@pId", SqlDbType.Int) : SqlCmd.Parameters(0).Value = pId
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.Int) : SqlTransObj.SqlCmd.Parameters(0).Value = pId
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            '--- ASSIGN HASIL EKSEKUSI KE PROPERTY
            Rows.Clear()
            UpdateRow = New Security_Api_Commercial_RequestRow
            Result.Result = RESULTTYPE.EMPTY
            While Dr.Read
                If Dr.IsDBNull(0) Then
                    UpdateRow.Id = Nothing
                Else
                    UpdateRow.Id = Dr(0)
                End If
                UpdateRow.ApiKey = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
                UpdateRow.RequestDateTime = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
                If Dr.IsDBNull(3) Then
                    UpdateRow.Counter = Nothing
                Else
                    UpdateRow.Counter = Dr(3)
                End If
                Result.Result = RESULTTYPE.SUCCESS
            End While
            '--- TUTUP DataReader
            Dr.Close() : Dr = Nothing
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            '--- TERJADI ERROR SAAT EXECUTE QUERY
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try

        If SqlTransObj Is Nothing Then
            '--- DISPOSE SqlCommand
            SqlCmd.Connection.Close()
            SqlCmd.Dispose() : SqlCmd = Nothing
        End If

        '--- KEMBALIKAN STATUS SUKSES / GAGAL
        LastExecutionResult = Result
        Return Result
    End Function
    ''' <summary>
    ''' Update Security Api Commercial Request to database by Primary Key(s)
    ''' </summary>
    ''' <returns>True if success, otherwise error message will populated in LastExecutionResults.Exception and return value will false</returns>
    Public Function Update() As ExecutionResult
        If pkId = Nothing Then
            Update = New ExecutionResult
        Else
            '--- INISIALISASI VARIABEL
            Dim Result As New ExecutionResult
            Dim SqlCmd As SqlClient.SqlCommand = Nothing
            Dim Dr As SqlClient.SqlDataReader = Nothing
            If SqlTransObj Is Nothing Then
                '--- INISIALISASI SQL QUERY COMMAND
                SqlCmd = New SqlClient.SqlCommand
                SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
                SqlCmd.CommandType = CommandType.Text
                SqlCmd.CommandTimeout = Common.CommandTimeout
                SqlCmd.CommandText = FSecurity_Api_Commercial_RequestU
                SqlCmd.Connection.Open()
            Else
                '--- INISIALISASI SQL QUERY COMMAND
                SqlTransObj.SqlCmd.CommandType = CommandType.Text
                SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
                SqlTransObj.SqlCmd.CommandText = FSecurity_Api_Commercial_RequestU
            End If
            Try
                '--- EKSEKUSI QUERY
                If SqlTransObj Is Nothing Then
                    Call GetDataByKey(pkId)
                    SqlCmd.Parameters.Add("@pkId", SqlDbType.Int) : SqlCmd.Parameters(0).Value = pkId
                    SqlCmd.Parameters.Add("@ppkId", SqlDbType.Int) : SqlCmd.Parameters(1).Value = UpdateRow.Id
                    SqlCmd.Parameters.Add("@pApiKey", SqlDbType.VarChar) : SqlCmd.Parameters(2).Value = IIf(UpdateRow.ApiKey Is Nothing, DBNull.Value, UpdateRow.ApiKey)
                    SqlCmd.Parameters.Add("@pRequestDateTime", SqlDbType.DateTime) : SqlCmd.Parameters(3).Value = IIf(UpdateRow.RequestDateTime Is Nothing, DBNull.Value, UpdateRow.RequestDateTime)
                    SqlCmd.Parameters.Add("@pCounter", SqlDbType.Int) : SqlCmd.Parameters(4).Value = IIf(CObj(UpdateRow.Counter) Is Nothing, DBNull.Value, UpdateRow.Counter)
                    Dr = SqlCmd.ExecuteReader(CommandBehaviour)
                Else
                    '--- INISIALISASI SQL QUERY COMMAND
                    SqlTransObj.SqlCmd.Parameters.Clear()
                    SqlTransObj.SqlCmd.Parameters.Add("@pkId", SqlDbType.Int) : SqlTransObj.SqlCmd.Parameters(0).Value = pkId
                    SqlTransObj.SqlCmd.Parameters.Add("@ppkId", SqlDbType.Int) : SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.Id
                    SqlTransObj.SqlCmd.Parameters.Add("@pApiKey", SqlDbType.VarChar) : SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.ApiKey Is Nothing, DBNull.Value, UpdateRow.ApiKey)
                    SqlTransObj.SqlCmd.Parameters.Add("@pRequestDateTime", SqlDbType.DateTime) : SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.RequestDateTime Is Nothing, DBNull.Value, UpdateRow.RequestDateTime)
                    SqlTransObj.SqlCmd.Parameters.Add("@pCounter", SqlDbType.Int) : SqlTransObj.SqlCmd.Parameters(4).Value = IIf(CObj(UpdateRow.Counter) Is Nothing, DBNull.Value, UpdateRow.Counter)
                    Dr = SqlTransObj.SqlCmd.ExecuteReader()
                End If
                '--- ASSIGN HASIL EKSEKUSI KE PROPERTY
                Result.IsHasResult = AssignResult(Dr)
                '--- TUTUP DataReader
                Dr.Close() : Dr = Nothing
                Result.Result = RESULTTYPE.SUCCESS
            Catch ex As Exception
                If Dr IsNot Nothing Then Dr.Close()
                '--- TERJADI ERROR SAAT EXECUTE QUERY
                Result.MessageException = ex.Message
                Result.Result = RESULTTYPE.FAILED
            End Try
            If SqlTransObj Is Nothing Then
                '--- DISPOSE SqlCommand
                SqlCmd.Connection.Close()
                SqlCmd.Dispose() : SqlCmd = Nothing
            End If
            '--- KEMBALIKAN STATUS SUKSES / GAGAL
            LastExecutionResult = Result
            Update = Result
        End If

    End Function
	 ''' <summary>
    ''' Update Security Api Commercial Request by Filter into database
    ''' </summary>
    ''' <param name="Filter">SQL Where Clause</param>
    ''' <param name="SetValues">SQL Set to Value(s)</param>
    ''' <returns>True if success, otherwise error message will populated in LastExecutionResults.Exception and return value will false</returns>
    Public Function UpdateFilter(ByVal Filter As String,
							ByVal SetValues As String
) As ExecutionResult
        'Init variable
        Dim Result As New ExecutionResult
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim Dr As SqlClient.SqlDataReader = Nothing
        If SqlTransObj Is Nothing Then
            '--- INISIALISASI SQL QUERY COMMAND
            SqlCmd = New SqlClient.SqlCommand
            SqlCmd.Connection = New SqlClient.SqlConnection(ConnectionString)
            SqlCmd.CommandType = CommandType.Text
            SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlCmd.CommandText = String.Format(FSecurity_Api_Commercial_RequestUF, Filter, SetValues)
            SqlCmd.Connection.Open()
        Else
            '--- INISIALISASI SQL QUERY COMMAND
            SqlTransObj.SqlCmd.CommandType = CommandType.Text
            SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
            SqlTransObj.SqlCmd.CommandText = String.Format(FSecurity_Api_Commercial_RequestUF, Filter, SetValues)
        End If
        Try
            '--- EKSEKUSI QUERY
            If SqlTransObj Is Nothing Then
                Dr = SqlCmd.ExecuteReader(CommandBehaviour)
            Else
                SqlTransObj.SqlCmd.Parameters.Clear()
                Dr = SqlTransObj.SqlCmd.ExecuteReader
            End If
            '--- ASSIGN HASIL EKSEKUSI KE PROPERTY
            Result.IsHasResult = AssignResult(Dr)
            '--- TUTUP DataReader
            Dr.Close() : Dr = Nothing
            Result.Result = RESULTTYPE.SUCCESS
        Catch ex As Exception
            If Dr IsNot Nothing Then Dr.Close()
            '--- TERJADI ERROR SAAT EXECUTE QUERY
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        If SqlTransObj Is Nothing Then
            '--- DISPOSE SqlCommand
            SqlCmd.Connection.Close()
            SqlCmd.Dispose() : SqlCmd = Nothing
        End If
        '--- KEMBALIKAN STATUS SUKSES / GAGAL
        LastExecutionResult = Result
        Return Result
    End Function
	''' <summary>
    ''' Insert data into database as bulk operation
    ''' </summary>
    ''' <returns>True if success, otherwise error message will populated in LastExecutionResults.Exception and return value will false</returns>
    ''' <remarks>Use InsertRow property to add list of Security Api Commercial Request data</remarks>
    Public Function BulkInsert() As ExecutionResult
        Dim Result As New ExecutionResult
        'Init variables
        Try
            Dim DT As New DataTable("Security_Api_Commercial_Request")
            DT.Columns.Add("Id")
            DT.Columns.Add("ApiKey")
            DT.Columns.Add("RequestDateTime")
            DT.Columns.Add("Counter")
            For Each Row As Security_Api_Commercial_RequestRow In InsertRow
                DT.Rows.Add(Row.RowArray)
            Next
            If SqlTransObj Is Nothing Then
                Using DB As New SqlClient.SqlConnection(ConnectionString)
                    DB.Open()
                    Using BulkCopy As New SqlClient.SqlBulkCopy(DB)
                        BulkCopy.DestinationTableName = "Security_Api_Commercial_Request"
                        BulkCopy.WriteToServer(DT)
                    End Using
                    DT.Dispose()
                    Result.Result = RESULTTYPE.SUCCESS
                End Using
            Else
                Using BulkCopy As New SqlClient.SqlBulkCopy(SqlTransObj.SqlCon, SqlClient.SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                    BulkCopy.DestinationTableName = "Security_Api_Commercial_Request"
                    BulkCopy.WriteToServer(DT)
                End Using
                DT.Dispose()
                Result.Result = RESULTTYPE.SUCCESS
            End If
            InsertRow.Clear()
        Catch ex As Exception
            Result.MessageException = ex.Message
            Result.Result = RESULTTYPE.FAILED
        End Try
        LastExecutionResult = Result
        Return Result
    End Function
	 ''' <summary>
    ''' Check if primary key value exists in database
    ''' </summary>
    ''' <returns>True if key exists, otherwise return value will false</returns>
    Public Function IsKeyAvailable(ByVal pId As Integer) As Boolean
        Try
            If GetDataByKey(pId).IsHasResult Then
                IsKeyAvailable = True
            Else
                IsKeyAvailable = False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
	    ''' <summary>
    ''' Assign SqlDataReader values to class property
    ''' </summary>
    ''' <param name="Dr">SqlDataReader result to assign</param>
    ''' <returns>True if SqlDataReader contains rows, otherwise function will return false</returns>
    Public Function AssignResult(ByVal Dr As SqlClient.SqlDataReader) As Boolean
        Rows.Clear()
        While Dr.Read
			Dim Row As New Security_Api_Commercial_RequestRow
			If Dr.IsDBNull(0) Then
				Row.Id = Nothing
			Else
				Row.Id = Dr(0)
			End If
			Row.ApiKey = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
			Row.RequestDateTime = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
			If Dr.IsDBNull(3) Then
				Row.Counter = Nothing
			Else
				Row.Counter = Dr(3)
			End If
            Rows.Add(Row)
        End While
        If Rows.Count > 0 Then
            AssignResult = True
        Else
            AssignResult = False
        End If
    End Function

End Class
