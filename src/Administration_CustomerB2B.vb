Imports System.Data.SqlClient

''' <summary>
''' Class for manipulating data in the table Administration_CustomerB2B
''' </summary>
Public Class Administration_CustomerB2B
    ''' <summary>
    ''' Connection string for connecting to the database.
    ''' </summary>
    Public ConnectionString As String = ""
    ''' <summary>
    ''' CommandBehavior used in query (if applicable)
    ''' </summary>
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    ''' <summary>
    ''' Object that hold the result of the execution
    ''' </summary>
    ''' <remarks>
    ''' Please refer to the documentation of the ExecutionResult object.
    ''' For best practice, check the Result property first.
    ''' </remarks>
    Public LastExecutionResult As New ExecutionResult

    ''' <summary>
    ''' List that holds the result of the executed function (GetData, GetDataByKey, GetDataFilter...)
    ''' </summary>
    Public Rows As New List(Of Administration_CustomerB2BRow)
    ''' <summary>
    ''' Row object, used for manipulation of data of a single row.
    ''' </summary>
    ''' <remarks>
    ''' Use thie member when performing operation on a single row.
    ''' </remarks>
    Public UpdateRow As New Administration_CustomerB2BRow
    ''' <summary>
    ''' Used for BulkInsert
    ''' </summary>
    Public InsertRow As New List(Of Administration_CustomerB2BRow)
    ''' <summary>
    ''' Used to hold a replace list for columns
    ''' </summary>
    Private SubColNameList As New List(Of SubsColName)

    ''' <summary>
    ''' Holds the SqlTrans object when the class is used in a transaction.
    ''' </summary>
    Private SqlTransObj As SqlTrans

    Private pkKodeCustomer As String = Nothing
    Private FAdministration_CustomerB2BSA As String = "SELECT [KodeCustomer], [Nama], [Alamat], [Telp], [Email], [KodeAgen], [Tag], [Status], [PIC], [CB], [CO], [MB], [MO]" & _
         " FROM [Administration_CustomerB2B];"
    Private FAdministration_CustomerB2BSAF As String = "SELECT [KodeCustomer], [Nama], [Alamat], [Telp], [Email], [KodeAgen], [Tag], [Status], [PIC], [CB], [CO], [MB], [MO]" & _
         " FROM [Administration_CustomerB2B] WHERE {0};"
    Private FAdministration_CustomerB2BSAFTOPN As String = "SELECT TOP {1} [KodeCustomer], [Nama], [Alamat], [Telp], [Email], [KodeAgen], [Tag], [Status], [PIC], [CB], [CO], [MB], [MO]" & _
         " FROM [Administration_CustomerB2B] WHERE {0};"
    Private FAdministration_CustomerB2BSK As String = "SELECT [KodeCustomer], [Nama], [Alamat], [Telp], [Email], [KodeAgen], [Tag], [Status], [PIC], [CB], [CO], [MB], [MO]" & _
         " FROM [Administration_CustomerB2B] WHERE [KodeCustomer] = @pKodeCustomer;"
    Private FAdministration_CustomerB2BI As String = "INSERT INTO [Administration_CustomerB2B] ([KodeCustomer], [Nama], [Alamat], [Telp], [Email], [KodeAgen], [Tag], [Status], [PIC], [CB], [CO], [MB], [MO])" & _
         " VALUES (@pKodeCustomer, @pNama, @pAlamat, @pTelp, @pEmail, @pKodeAgen, @pTag, @pStatus, @pPIC, @pCB, @pCO, @pMB, @pMO);" & _
         " SELECT [KodeCustomer], [Nama], [Alamat], [Telp], [Email], [KodeAgen], [Tag], [Status], [PIC], [CB], [CO], [MB], [MO]" & _
         " FROM [Administration_CustomerB2B] WHERE [KodeCustomer] = @pKodeCustomer;"
    Private FAdministration_CustomerB2BD As String = "SELECT [KodeCustomer], [Nama], [Alamat], [Telp], [Email], [KodeAgen], [Tag], [Status], [PIC], [CB], [CO], [MB], [MO]" & _
         " FROM [Administration_CustomerB2B] WHERE [KodeCustomer] = @pKodeCustomer;" & _
         " DELETE FROM [Administration_CustomerB2B] WHERE [KodeCustomer] = @pKodeCustomer;"
    Private FAdministration_CustomerB2BDF As String = "SELECT [KodeCustomer], [Nama], [Alamat], [Telp], [Email], [KodeAgen], [Tag], [Status], [PIC], [CB], [CO], [MB], [MO]" & _
         " FROM [Administration_CustomerB2B] WHERE {0};" & _
         " DELETE FROM [Administration_CustomerB2B] WHERE {0};"
    Private FAdministration_CustomerB2BT As String = "TRUNCATE TABLE [Administration_CustomerB2B];"
    Private FAdministration_CustomerB2BU As String = "UPDATE [Administration_CustomerB2B] SET [KodeCustomer] = @ppkKodeCustomer, [Nama] = @pNama, [Alamat] = @pAlamat, [Telp] = @pTelp, [Email] = @pEmail, [KodeAgen] = @pKodeAgen, [Tag] = @pTag, [Status] = @pStatus, [PIC] = @pPIC, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO" & _
         " WHERE [KodeCustomer] = @pkKodeCustomer;" & _
         " SELECT [KodeCustomer], [Nama], [Alamat], [Telp], [Email], [KodeAgen], [Tag], [Status], [PIC], [CB], [CO], [MB], [MO]" & _
         " FROM [Administration_CustomerB2B] WHERE [KodeCustomer] = @ppkKodeCustomer;"
    Private FAdministration_CustomerB2BUF As String = "SELECT [KodeCustomer], [Nama], [Alamat], [Telp], [Email], [KodeAgen], [Tag], [Status], [PIC], [CB], [CO], [MB], [MO]" & _
         " FROM [Administration_CustomerB2B] WHERE {0};" & _
         " UPDATE [Administration_CustomerB2B] SET {1} WHERE {0};"
	''' <summary>
	''' First row of the result of the executed function (GetData, GetDataByKey, GetDataFilter...)
	''' </summary>
    Public ReadOnly Property Row As Administration_CustomerB2BRow
         Get
              Return Rows(0)
         End Get
    End Property
	''' <summary>
	''' Read-only property to obtain the number of rows in the class
	''' </summary>
	Public ReadOnly Property RowCount As Integer
	  Get
    	    Return Rows.Count
	  End Get
    End Property

	''' <summary>
    ''' A DataTable object that represents all the columns and rows on the object.
    ''' </summary>
    Public ReadOnly Property Administration_CustomerB2BDataTable As DataTable
         Get
              Dim rTable As New DataTable("Administration_CustomerB2B")
              rTable.Columns.Add("KodeCustomer", GetType(String))
              rTable.Columns.Add("Nama", GetType(String))
              rTable.Columns.Add("Alamat", GetType(String))
              rTable.Columns.Add("Telp", GetType(String))
              rTable.Columns.Add("Email", GetType(String))
              rTable.Columns.Add("KodeAgen", GetType(String))
              rTable.Columns.Add("Tag", GetType(String))
              rTable.Columns.Add("Status", GetType(String))
              rTable.Columns.Add("PIC", GetType(String))
              rTable.Columns.Add("CB", GetType(String))
              rTable.Columns.Add("CO", GetType(DateTime))
              rTable.Columns.Add("MB", GetType(String))
              rTable.Columns.Add("MO", GetType(DateTime))
              For Each r In Rows
                   Dim nr(12) As Object
                   nr(0) = r.KodeCustomer
                   nr(1) = r.Nama
                   nr(2) = r.Alamat
                   nr(3) = r.Telp
                   nr(4) = r.Email
                   nr(5) = r.KodeAgen
                   nr(6) = r.Tag
                   nr(7) = r.Status
                   nr(8) = r.PIC
                   nr(9) = r.CB
                   nr(10) = r.CO
                   nr(11) = r.MB
                   nr(12) = r.MO
                   rTable.Rows.Add(nr)
              Next
              PrepareNewColName()
              Return Common.ReplaceColumnName(rTable, SubColNameList)
         End Get
    End Property
	''' <summary>
	''' Add a column substitution on the DataTable
	''' </summary>
	''' <remarks>
	''' see Administration_CustomerB2BDataTable
	''' </remarks>
    Public Sub PrepareNewColName()
         SubColNameList.Clear()
         SubColNameList.Add(New SubsColName("KodeCustomer", "Kode Customer"))
         SubColNameList.Add(New SubsColName("Nama", "Nama"))
         SubColNameList.Add(New SubsColName("Alamat", "Alamat"))
         SubColNameList.Add(New SubsColName("Telp", "Telp"))
         SubColNameList.Add(New SubsColName("Email", "Email"))
         SubColNameList.Add(New SubsColName("KodeAgen", "Kode Agen"))
         SubColNameList.Add(New SubsColName("Tag", "Tag"))
         SubColNameList.Add(New SubsColName("Status", "Status"))
         SubColNameList.Add(New SubsColName("PIC", "P I C"))
         SubColNameList.Add(New SubsColName("CB", "C B"))
         SubColNameList.Add(New SubsColName("CO", "C O"))
         SubColNameList.Add(New SubsColName("MB", "M B"))
         SubColNameList.Add(New SubsColName("MO", "M O"))
    End Sub
	''' <summary>
	''' Initilialize the class with connection string.
	''' </summary>
	''' <param name="pConnectionString">Connection string to the target database</param>
    Public Sub New(ByVal pConnectionString As String)
         ConnectionString = pConnectionString
    End Sub
  ''' <summary>
  ''' Initialize the class with SqlTrans object
  ''' </summary>
  ''' <param name="pSqlTransaction">Reference to a SqlTrans object</param>
    Public Sub New(ByRef pSqlTransaction As SqlTrans)
         SqlTransObj = pSqlTransaction
    End Sub

	''' <summary>
    ''' Retrieve all the rows in the database table Administration_CustomerB2B
    ''' </summary>
    ''' <returns>
    ''' Return the object <see cref="ExecutionResult">ExecutionResult</see> of the result of the execution
    ''' </returns>
    ''' <remarks>
    ''' This function is a generic function. The function behavior could be controlled using the pre-execution variables
    ''' of the class. Behaviour controlled by the variable:
    ''' CommandBehaviour on its respective class
    ''' </remarks>
    Public Function GetData() As ExecutionResult
         Dim rExecResult As New ExecutionResult
         Dim SqlCmd As SqlCommand = Nothing
         Dim Dr As SqlDataReader = Nothing
         If SqlTransObj Is Nothing Then
              SqlCmd = New SqlCommand()
              SqlCmd.Connection = New SqlConnection(ConnectionString)
              SqlCmd.CommandType = CommandType.Text
              SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlCmd.CommandText = FAdministration_CustomerB2BSA
              SqlCmd.Connection.Open()
         Else
              SqlTransObj.SqlCmd.CommandType = CommandType.Text
              SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlTransObj.SqlCmd.CommandText = FAdministration_CustomerB2BSA
         End If
         Try
              If SqlTransObj Is Nothing Then
                   Dr = SqlCmd.ExecuteReader(CommandBehaviour)
              Else
                   SqlTransObj.SqlCmd.Parameters.Clear()
                   Dr = SqlTransObj.SqlCmd.ExecuteReader
              End If

              rExecResult.IsHasResult = AssignResult(Dr)
              Dr.Close()
              Dr = Nothing

              If Rows.Count = 0 Then
                   rExecResult.Result = RESULTTYPE.EMPTY
              Else
                   rExecResult.Result = RESULTTYPE.SUCCESS
              End If
         Catch ex As Exception
              If Dr IsNot Nothing Then Dr.Close()
              rExecResult.MessageException = ex.Message()
              rExecResult.Result = RESULTTYPE.FAILED
         End Try
         If SqlTransObj Is Nothing Then
              SqlCmd.Connection.Close()
              SqlCmd.Dispose()
         End If
         LastExecutionResult = rExecResult
         Return rExecResult
    End Function

    ''' <summary>
    ''' Retrieve a row object with a specific primary key from database table Administration_CustomerB2B
    ''' </summary>
    ''' <returns>
    ''' Return the object <see cref="ExecutionResult">ExecutionResult</see> of the result of the execution
    ''' </returns>
    ''' <remarks>
    ''' This function is a generic function. The function behavior could be controlled using the pre-execution variables
    ''' of the class. Behaviour controlled by the variable:
    ''' CommandBehaviour on its respective class
    ''' </remarks>
    Public Function GetDataByKey(ByVal pKodeCustomer As String) As ExecutionResult
         Dim rExecResult As New ExecutionResult
         Dim SqlCmd As SqlCommand = Nothing
         Dim Dr As SqlDataReader = Nothing
         If SqlTransObj Is Nothing Then
              SqlCmd = New SqlCommand()
              SqlCmd.Connection = New SqlConnection(ConnectionString)
              SqlCmd.CommandType = CommandType.Text
              SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlCmd.CommandText = FAdministration_CustomerB2BSK
              SqlCmd.Connection.Open()
         Else
              SqlTransObj.SqlCmd.CommandType = CommandType.Text
              SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlTransObj.SqlCmd.CommandText = FAdministration_CustomerB2BSK
         End If
         Try
              If SqlTransObj Is Nothing Then
                   SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                   SqlCmd.Parameters(0).Value = pKodeCustomer
                   Dr = SqlCmd.ExecuteReader(CommandBehaviour)
              Else
                   SqlTransObj.SqlCmd.Parameters.Clear()
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(0).Value = pKodeCustomer
                   Dr = SqlTransObj.SqlCmd.ExecuteReader
              End If

              rExecResult.IsHasResult = AssignResult(Dr)
              Dr.Close()
              Dr = Nothing

              If Rows.Count = 0 Then
                   rExecResult.Result = RESULTTYPE.EMPTY
              Else
                   rExecResult.Result = RESULTTYPE.SUCCESS
              End If
         Catch ex As Exception
              If Dr IsNot Nothing Then Dr.Close()
              rExecResult.MessageException = ex.Message()
              rExecResult.Result = RESULTTYPE.FAILED
         End Try
         If SqlTransObj Is Nothing Then
              SqlCmd.Connection.Close()
              SqlCmd.Dispose()
         End If
         LastExecutionResult = rExecResult
         Return rExecResult
    End Function

    ''' <summary>
    ''' Retrieve a row object with a filter criteria on the DataBase table Administration_CustomerB2B
    ''' </summary>
    ''' <returns>
    ''' Return the object <see cref="ExecutionResult">ExecutionResult</see> of the result of the execution
    ''' </returns>
    ''' <remarks>
    ''' This function is a generic function. The function behavior could be controlled using the pre-execution variables
    ''' of the class. Behaviour controlled by the variable:
    ''' CommandBehaviour on its respective class
    ''' </remarks>
    Public Function GetDataFilter(ByVal Filter As String) As ExecutionResult
         Dim rExecResult As New ExecutionResult
         Dim SqlCmd As SqlCommand = Nothing
         Dim Dr As SqlDataReader = Nothing
         If SqlTransObj Is Nothing Then
              SqlCmd = New SqlCommand()
              SqlCmd.Connection = New SqlConnection(ConnectionString)
              SqlCmd.CommandType = CommandType.Text
              SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlCmd.CommandText = String.Format(FAdministration_CustomerB2BSAF, Filter)
              SqlCmd.Connection.Open()
         Else
              SqlTransObj.SqlCmd.CommandType = CommandType.Text
              SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_CustomerB2BSAF, Filter)
         End If
         Try
              If SqlTransObj Is Nothing Then
                   Dr = SqlCmd.ExecuteReader(CommandBehaviour)
              Else
                   SqlTransObj.SqlCmd.Parameters.Clear()
                   Dr = SqlTransObj.SqlCmd.ExecuteReader
              End If

              rExecResult.IsHasResult = AssignResult(Dr)
              Dr.Close()
              Dr = Nothing

              If Rows.Count = 0 Then
                   rExecResult.Result = RESULTTYPE.EMPTY
              Else
                   rExecResult.Result = RESULTTYPE.SUCCESS
              End If
         Catch ex As Exception
              If Dr IsNot Nothing Then Dr.Close()
              rExecResult.MessageException = ex.Message()
              rExecResult.Result = RESULTTYPE.FAILED
         End Try
         If SqlTransObj Is Nothing Then
              SqlCmd.Connection.Close()
              SqlCmd.Dispose()
         End If
         LastExecutionResult = rExecResult
         Return rExecResult
    End Function

    ''' <summary>
    ''' Retrieve a row object with a filter criteria on the DataBase table Administration_CustomerB2B and using Top N SQL statement
    ''' </summary>
    ''' <returns>
    ''' Return the object <see cref="ExecutionResult">ExecutionResult</see> of the result of the execution
    ''' </returns>
    ''' <remarks>
    ''' This function is a generic function. The function behavior could be controlled using the pre-execution variables
    ''' of the class. Behaviour controlled by the variable:
    ''' CommandBehaviour on its respective class
    ''' </remarks>
    Public Function GetDataFilterTopN(ByVal Filter As String, ByVal NumberOfRows As Integer) As ExecutionResult
         Dim rExecResult As New ExecutionResult
         Dim SqlCmd As SqlCommand = Nothing
         Dim Dr As SqlDataReader = Nothing
         If SqlTransObj Is Nothing Then
              SqlCmd = New SqlCommand()
              SqlCmd.Connection = New SqlConnection(ConnectionString)
              SqlCmd.CommandType = CommandType.Text
              SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlCmd.CommandText = String.Format(FAdministration_CustomerB2BSAFTOPN, Filter, NumberOfRows)
              SqlCmd.Connection.Open()
         Else
              SqlTransObj.SqlCmd.CommandType = CommandType.Text
              SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_CustomerB2BSAFTOPN, Filter, NumberOfRows)
         End If
         Try
              If SqlTransObj Is Nothing Then
                   Dr = SqlCmd.ExecuteReader(CommandBehaviour)
              Else
                   SqlTransObj.SqlCmd.Parameters.Clear()
                   Dr = SqlTransObj.SqlCmd.ExecuteReader
              End If

              rExecResult.IsHasResult = AssignResult(Dr)
              Dr.Close()
              Dr = Nothing

              If Rows.Count = 0 Then
                   rExecResult.Result = RESULTTYPE.EMPTY
              Else
                   rExecResult.Result = RESULTTYPE.SUCCESS
              End If
         Catch ex As Exception
              If Dr IsNot Nothing Then Dr.Close()
              rExecResult.MessageException = ex.Message()
              rExecResult.Result = RESULTTYPE.FAILED
         End Try
         If SqlTransObj Is Nothing Then
              SqlCmd.Connection.Close()
              SqlCmd.Dispose()
         End If
         LastExecutionResult = rExecResult
         Return rExecResult
    End Function

    ''' <summary>
    ''' Insert a new row in the database table Administration_CustomerB2B
    ''' </summary>
    ''' <returns>
    ''' Return the object <see cref="ExecutionResult">ExecutionResult</see> of the result of the execution
    ''' </returns>
    ''' <remarks>
    ''' This function is a generic function. The function behavior could be controlled using the pre-execution variables
    ''' of the class. Behaviour controlled by the variable:
    ''' CommandBehaviour on its respective class
    ''' </remarks>
    Public Function Insert(ByVal pKodeCustomer As Object, ByVal pNama As Object, ByVal pAlamat As Object, _
         ByVal pTelp As Object, ByVal pEmail As Object, ByVal pKodeAgen As Object, _
         ByVal pTag As Object, ByVal pStatus As Object, ByVal pPIC As Object, _
         ByVal pCB As Object, ByVal pCO As Object, ByVal pMB As Object, _
         ByVal pMO As Object) As ExecutionResult
         Dim rExecResult As New ExecutionResult
         Dim SqlCmd As SqlCommand = Nothing
         Dim Dr As SqlDataReader = Nothing
         If SqlTransObj Is Nothing Then
              SqlCmd = New SqlCommand()
              SqlCmd.Connection = New SqlConnection(ConnectionString)
              SqlCmd.CommandType = CommandType.Text
              SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlCmd.CommandText = FAdministration_CustomerB2BI
              SqlCmd.Connection.Open()
         Else
              SqlTransObj.SqlCmd.CommandType = CommandType.Text
              SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlTransObj.SqlCmd.CommandText = FAdministration_CustomerB2BI
         End If
         Try
              If SqlTransObj Is Nothing Then
                   SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                   SqlCmd.Parameters(0).Value = IIf(pKodeCustomer Is Nothing, DBNull.Value, pKodeCustomer)
                   SqlCmd.Parameters.Add("@pNama", SqlDbType.VarChar)
                   SqlCmd.Parameters(1).Value = IIf(pNama Is Nothing, DBNull.Value, pNama)
                   SqlCmd.Parameters.Add("@pAlamat", SqlDbType.VarChar)
                   SqlCmd.Parameters(2).Value = IIf(pAlamat Is Nothing, DBNull.Value, pAlamat)
                   SqlCmd.Parameters.Add("@pTelp", SqlDbType.VarChar)
                   SqlCmd.Parameters(3).Value = IIf(pTelp Is Nothing, DBNull.Value, pTelp)
                   SqlCmd.Parameters.Add("@pEmail", SqlDbType.VarChar)
                   SqlCmd.Parameters(4).Value = IIf(pEmail Is Nothing, DBNull.Value, pEmail)
                   SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                   SqlCmd.Parameters(5).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                   SqlCmd.Parameters.Add("@pTag", SqlDbType.VarChar)
                   SqlCmd.Parameters(6).Value = IIf(pTag Is Nothing, DBNull.Value, pTag)
                   SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                   SqlCmd.Parameters(7).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                   SqlCmd.Parameters.Add("@pPIC", SqlDbType.VarChar)
                   SqlCmd.Parameters(8).Value = IIf(pPIC Is Nothing, DBNull.Value, pPIC)
                   SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                   SqlCmd.Parameters(9).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                   SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                   SqlCmd.Parameters(10).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                   SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                   SqlCmd.Parameters(11).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                   SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                   SqlCmd.Parameters(12).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                   Dr = SqlCmd.ExecuteReader(CommandBehaviour)
              Else
                   SqlTransObj.SqlCmd.Parameters.Clear()
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(0).Value = IIf(pKodeCustomer Is Nothing, DBNull.Value, pKodeCustomer)
                   SqlTransObj.SqlCmd.Parameters.Add("@pNama", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(1).Value = IIf(pNama Is Nothing, DBNull.Value, pNama)
                   SqlTransObj.SqlCmd.Parameters.Add("@pAlamat", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(2).Value = IIf(pAlamat Is Nothing, DBNull.Value, pAlamat)
                   SqlTransObj.SqlCmd.Parameters.Add("@pTelp", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(3).Value = IIf(pTelp Is Nothing, DBNull.Value, pTelp)
                   SqlTransObj.SqlCmd.Parameters.Add("@pEmail", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(4).Value = IIf(pEmail Is Nothing, DBNull.Value, pEmail)
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(5).Value = IIf(pKodeAgen Is Nothing, DBNull.Value, pKodeAgen)
                   SqlTransObj.SqlCmd.Parameters.Add("@pTag", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(6).Value = IIf(pTag Is Nothing, DBNull.Value, pTag)
                   SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(7).Value = IIf(pStatus Is Nothing, DBNull.Value, pStatus)
                   SqlTransObj.SqlCmd.Parameters.Add("@pPIC", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(8).Value = IIf(pPIC Is Nothing, DBNull.Value, pPIC)
                   SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(9).Value = IIf(pCB Is Nothing, DBNull.Value, pCB)
                   SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                   SqlTransObj.SqlCmd.Parameters(10).Value = IIf(pCO Is Nothing, DBNull.Value, pCO)
                   SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(11).Value = IIf(pMB Is Nothing, DBNull.Value, pMB)
                   SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                   SqlTransObj.SqlCmd.Parameters(12).Value = IIf(pMO Is Nothing, DBNull.Value, pMO)
                   Dr = SqlTransObj.SqlCmd.ExecuteReader
              End If
              rExecResult.IsHasResult = AssignResult(Dr)
              Dr.Close()
              Dr = Nothing

              rExecResult.Result = RESULTTYPE.SUCCESS
         Catch ex As Exception
              If Dr IsNot Nothing Then Dr.Close()
              rExecResult.MessageException = ex.Message()
              rExecResult.Result = RESULTTYPE.FAILED
         End Try
         If SqlTransObj Is Nothing Then
              SqlCmd.Connection.Close()
              SqlCmd.Dispose()
         End If
         LastExecutionResult = rExecResult
         Return rExecResult
    End Function

    ''' <summary>
    ''' Delete a row in the table with a filter of primary key
    ''' </summary>
    ''' <returns>
    ''' Return the object <see cref="ExecutionResult">ExecutionResult</see> of the result of the execution
    ''' </returns>
    ''' <remarks>
    ''' This function is a generic function. The function behavior could be controlled using the pre-execution variables
    ''' of the class. Behaviour controlled by the variable:
    ''' CommandBehaviour on its respective class
    ''' </remarks>
    Public Function DeleteByKey(ByVal pKodeCustomer As String) As ExecutionResult
         Dim rExecResult As New ExecutionResult
         Dim SqlCmd As SqlCommand = Nothing
         Dim Dr As SqlDataReader = Nothing
         If SqlTransObj Is Nothing Then
              SqlCmd = New SqlCommand()
              SqlCmd.Connection = New SqlConnection(ConnectionString)
              SqlCmd.CommandType = CommandType.Text
              SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlCmd.CommandText = FAdministration_CustomerB2BD
              SqlCmd.Connection.Open()
         Else
              SqlTransObj.SqlCmd.CommandType = CommandType.Text
              SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlTransObj.SqlCmd.CommandText = FAdministration_CustomerB2BD
         End If
         Try
              If SqlTransObj Is Nothing Then
                   SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                   SqlCmd.Parameters(0).Value = pKodeCustomer
                   Dr = SqlCmd.ExecuteReader(CommandBehaviour)
              Else
                   SqlTransObj.SqlCmd.Parameters.Clear()
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(0).Value = pKodeCustomer
                   Dr = SqlTransObj.SqlCmd.ExecuteReader
              End If
              rExecResult.IsHasResult = AssignResult(Dr)
              Dr.Close()
              Dr = Nothing

              rExecResult.Result = RESULTTYPE.SUCCESS
         Catch ex As Exception
              If Dr IsNot Nothing Then Dr.Close()
              rExecResult.MessageException = ex.Message()
              rExecResult.Result = RESULTTYPE.FAILED
         End Try
         If SqlTransObj Is Nothing Then
              SqlCmd.Connection.Close()
              SqlCmd.Dispose()
         End If
         LastExecutionResult = rExecResult
         Return rExecResult
    End Function

    ''' <summary>
    ''' Delete a row in the table with a filter
    ''' </summary>
    ''' <returns>
    ''' Return the object <see cref="ExecutionResult">ExecutionResult</see> of the result of the execution
    ''' </returns>
    ''' <remarks>
    ''' This function is a generic function. The function behavior could be controlled using the pre-execution variables
    ''' of the class. Behaviour controlled by the variable:
    ''' CommandBehaviour on its respective class
    ''' </remarks>
    Public Function DeleteFilter(ByVal Filter As String) As ExecutionResult
         Dim rExecResult As New ExecutionResult
         Dim SqlCmd As SqlCommand = Nothing
         Dim Dr As SqlDataReader = Nothing
         If SqlTransObj Is Nothing Then
              SqlCmd = New SqlCommand()
              SqlCmd.Connection = New SqlConnection(ConnectionString)
              SqlCmd.CommandType = CommandType.Text
              SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlCmd.CommandText = String.Format(FAdministration_CustomerB2BDF, Filter)
              SqlCmd.Connection.Open()
         Else
              SqlTransObj.SqlCmd.CommandType = CommandType.Text
              SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_CustomerB2BDF, Filter)
         End If
         Try
              If SqlTransObj Is Nothing Then
                   Dr = SqlCmd.ExecuteReader(CommandBehaviour)
              Else
                   SqlTransObj.SqlCmd.Parameters.Clear()
                   Dr = SqlTransObj.SqlCmd.ExecuteReader
              End If

              rExecResult.IsHasResult = AssignResult(Dr)
              Dr.Close()
              Dr = Nothing

              rExecResult.Result = RESULTTYPE.SUCCESS
         Catch ex As Exception
              If Dr IsNot Nothing Then Dr.Close()
              rExecResult.MessageException = ex.Message()
              rExecResult.Result = RESULTTYPE.FAILED
         End Try
         If SqlTransObj Is Nothing Then
              SqlCmd.Connection.Close()
              SqlCmd.Dispose()
         End If
         LastExecutionResult = rExecResult
         Return rExecResult
    End Function

    ''' <summary>
    ''' Truncate the database table Administration_CustomerB2B
    ''' </summary>
    ''' <returns>
    ''' Return the object <see cref="ExecutionResult">ExecutionResult</see> of the result of the execution
    ''' </returns>
    ''' <remarks>
    ''' This function is a generic function. The function behavior could be controlled using the pre-execution variables
    ''' of the class. Behaviour controlled by the variable:
    ''' CommandBehaviour on its respective class
    ''' </remarks>
    Public Function Truncate() As ExecutionResult
         Dim rExecResult As New ExecutionResult
         Dim SqlCmd As SqlCommand = Nothing
         Dim Dr As SqlDataReader = Nothing
         If SqlTransObj Is Nothing Then
              SqlCmd = New SqlCommand()
              SqlCmd.Connection = New SqlConnection(ConnectionString)
              SqlCmd.CommandType = CommandType.Text
              SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlCmd.CommandText = FAdministration_CustomerB2BT
              SqlCmd.Connection.Open()
         Else
              SqlTransObj.SqlCmd.CommandType = CommandType.Text
              SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlTransObj.SqlCmd.CommandText = FAdministration_CustomerB2BT
         End If
         Try
              If SqlTransObj Is Nothing Then
                   Dr = SqlCmd.ExecuteReader(CommandBehaviour)
              Else
                   SqlTransObj.SqlCmd.Parameters.Clear()
                   Dr = SqlTransObj.SqlCmd.ExecuteReader
              End If

              rExecResult.IsHasResult = AssignResult(Dr)
              Dr.Close()
              Dr = Nothing

              rExecResult.Result = RESULTTYPE.SUCCESS
         Catch ex As Exception
              If Dr IsNot Nothing Then Dr.Close()
              rExecResult.MessageException = ex.Message()
              rExecResult.Result = RESULTTYPE.FAILED
         End Try
         If SqlTransObj Is Nothing Then
              SqlCmd.Connection.Close()
              SqlCmd.Dispose()
         End If
         LastExecutionResult = rExecResult
         Return rExecResult
    End Function

    ''' <summary>
    ''' Retrieve a row object with a specific primary key to be updated.
    ''' </summary>
    ''' <param name="pKodeCustomer">Value to be filtered for updating</param>
    ''' <returns>
    ''' Return the object <see cref="ExecutionResult">ExecutionResult</see> of the result of the execution
    ''' </returns>
    ''' <remarks>
    ''' This function is a generic function. The function behavior could be controlled using the pre-execution variables
    ''' of the class. Behaviour controlled by the variable:
    ''' CommandBehaviour on its respective class
    ''' </remarks>
    Public Function BeginUpdate(ByVal pKodeCustomer As String) As ExecutionResult
         pkKodeCustomer = pKodeCustomer
         Dim rExecResult As New ExecutionResult
         Dim SqlCmd As SqlCommand = Nothing
         Dim Dr As SqlDataReader = Nothing
         If SqlTransObj Is Nothing Then
              SqlCmd = New SqlCommand()
              SqlCmd.Connection = New SqlConnection(ConnectionString)
              SqlCmd.CommandType = CommandType.Text
              SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlCmd.CommandText = FAdministration_CustomerB2BSK
              SqlCmd.Connection.Open()
         Else
              SqlTransObj.SqlCmd.CommandType = CommandType.Text
              SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlTransObj.SqlCmd.CommandText = FAdministration_CustomerB2BSK
         End If
         Try
              If SqlTransObj Is Nothing Then
                   SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                   SqlCmd.Parameters(0).Value = pKodeCustomer
                   Dr = SqlCmd.ExecuteReader(CommandBehaviour)
              Else
                   SqlTransObj.SqlCmd.Parameters.Clear()
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodeCustomer", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(0).Value = pKodeCustomer
                   Dr = SqlTransObj.SqlCmd.ExecuteReader
              End If
              Rows.Clear()
              UpdateRow = New Administration_CustomerB2BRow
              rExecResult.Result = RESULTTYPE.EMPTY
              While Dr.Read
                   UpdateRow.KodeCustomer = CType(Dr(0), String)
                   UpdateRow.Nama = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
                   UpdateRow.Alamat = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
                   UpdateRow.Telp = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
                   UpdateRow.Email = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
                   UpdateRow.KodeAgen = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
                   UpdateRow.Tag = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
                   UpdateRow.Status = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
                   UpdateRow.PIC = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
                   UpdateRow.CB = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
                   UpdateRow.CO = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
                   UpdateRow.MB = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
                   UpdateRow.MO = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
                   rExecResult.Result = RESULTTYPE.SUCCESS
              End While
              Dr.Close()
              Dr = Nothing

         Catch ex As Exception
              If Dr IsNot Nothing Then Dr.Close()
              rExecResult.MessageException = ex.Message()
              rExecResult.Result = RESULTTYPE.FAILED
         End Try
         If SqlTransObj Is Nothing Then
              SqlCmd.Connection.Close()
              SqlCmd.Dispose()
         End If
         LastExecutionResult = rExecResult
         Return rExecResult
    End Function

    ''' <summary>
    ''' Update a row object that have been retrieved using BeginUpdate.
    ''' </summary>
    ''' <returns>
    ''' Return the object <see cref="ExecutionResult">ExecutionResult</see> of the result of the execution
    ''' </returns>
    ''' <remarks>
    ''' This function is a generic function. The function behavior could be controlled using the pre-execution variables
    ''' of the class. Behaviour controlled by the variable:
    ''' CommandBehaviour on its respective class
    ''' </remarks>
    Public Function Update() As ExecutionResult
         If pkKodeCustomer = Nothing Then
              Return New ExecutionResult
         End If
         Dim rExecResult As New ExecutionResult
         Dim SqlCmd As SqlCommand = Nothing
         Dim Dr As SqlDataReader = Nothing
         If SqlTransObj Is Nothing Then
              SqlCmd = New SqlCommand()
              SqlCmd.Connection = New SqlConnection(ConnectionString)
              SqlCmd.CommandType = CommandType.Text
              SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlCmd.CommandText = FAdministration_CustomerB2BU
              SqlCmd.Connection.Open()
         Else
              SqlTransObj.SqlCmd.CommandType = CommandType.Text
              SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlTransObj.SqlCmd.CommandText = FAdministration_CustomerB2BU
         End If
         Try
              If SqlTransObj Is Nothing Then
                   GetDataByKey(pkKodeCustomer)
                   SqlCmd.Parameters.Add("@pkKodeCustomer", SqlDbType.VarChar)
                   SqlCmd.Parameters(0).Value = pkKodeCustomer
                   SqlCmd.Parameters.Add("@ppkKodeCustomer", SqlDbType.VarChar)
                   SqlCmd.Parameters(1).Value = UpdateRow.KodeCustomer
                   SqlCmd.Parameters.Add("@pNama", SqlDbType.VarChar)
                   SqlCmd.Parameters(2).Value = IIf(UpdateRow.Nama Is Nothing, DBNull.Value, UpdateRow.Nama)
                   SqlCmd.Parameters.Add("@pAlamat", SqlDbType.VarChar)
                   SqlCmd.Parameters(3).Value = IIf(UpdateRow.Alamat Is Nothing, DBNull.Value, UpdateRow.Alamat)
                   SqlCmd.Parameters.Add("@pTelp", SqlDbType.VarChar)
                   SqlCmd.Parameters(4).Value = IIf(UpdateRow.Telp Is Nothing, DBNull.Value, UpdateRow.Telp)
                   SqlCmd.Parameters.Add("@pEmail", SqlDbType.VarChar)
                   SqlCmd.Parameters(5).Value = IIf(UpdateRow.Email Is Nothing, DBNull.Value, UpdateRow.Email)
                   SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                   SqlCmd.Parameters(6).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                   SqlCmd.Parameters.Add("@pTag", SqlDbType.VarChar)
                   SqlCmd.Parameters(7).Value = IIf(UpdateRow.Tag Is Nothing, DBNull.Value, UpdateRow.Tag)
                   SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                   SqlCmd.Parameters(8).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
                   SqlCmd.Parameters.Add("@pPIC", SqlDbType.VarChar)
                   SqlCmd.Parameters(9).Value = IIf(UpdateRow.PIC Is Nothing, DBNull.Value, UpdateRow.PIC)
                   SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                   SqlCmd.Parameters(10).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                   SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                   SqlCmd.Parameters(11).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                   SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                   SqlCmd.Parameters(12).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                   SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                   SqlCmd.Parameters(13).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                   Dr = SqlCmd.ExecuteReader(CommandBehaviour)
              Else
                   SqlTransObj.SqlCmd.Parameters.Clear()
                   SqlTransObj.SqlCmd.Parameters.Add("@pkKodeCustomer", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(0).Value = pkKodeCustomer
                   SqlTransObj.SqlCmd.Parameters.Add("@ppkKodeCustomer", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(1).Value = UpdateRow.KodeCustomer
                   SqlTransObj.SqlCmd.Parameters.Add("@pNama", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(2).Value = IIf(UpdateRow.Nama Is Nothing, DBNull.Value, UpdateRow.Nama)
                   SqlTransObj.SqlCmd.Parameters.Add("@pAlamat", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(3).Value = IIf(UpdateRow.Alamat Is Nothing, DBNull.Value, UpdateRow.Alamat)
                   SqlTransObj.SqlCmd.Parameters.Add("@pTelp", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(4).Value = IIf(UpdateRow.Telp Is Nothing, DBNull.Value, UpdateRow.Telp)
                   SqlTransObj.SqlCmd.Parameters.Add("@pEmail", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(5).Value = IIf(UpdateRow.Email Is Nothing, DBNull.Value, UpdateRow.Email)
                   SqlTransObj.SqlCmd.Parameters.Add("@pKodeAgen", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(6).Value = IIf(UpdateRow.KodeAgen Is Nothing, DBNull.Value, UpdateRow.KodeAgen)
                   SqlTransObj.SqlCmd.Parameters.Add("@pTag", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(7).Value = IIf(UpdateRow.Tag Is Nothing, DBNull.Value, UpdateRow.Tag)
                   SqlTransObj.SqlCmd.Parameters.Add("@pStatus", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(8).Value = IIf(UpdateRow.Status Is Nothing, DBNull.Value, UpdateRow.Status)
                   SqlTransObj.SqlCmd.Parameters.Add("@pPIC", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(9).Value = IIf(UpdateRow.PIC Is Nothing, DBNull.Value, UpdateRow.PIC)
                   SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(10).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
                   SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime)
                   SqlTransObj.SqlCmd.Parameters(11).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
                   SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar)
                   SqlTransObj.SqlCmd.Parameters(12).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
                   SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime)
                   SqlTransObj.SqlCmd.Parameters(13).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
                   Dr = SqlTransObj.SqlCmd.ExecuteReader
              End If
              rExecResult.IsHasResult = AssignResult(Dr)
              Dr.Close()
              Dr = Nothing
              pkKodeCustomer = UpdateRow.KodeCustomer

              rExecResult.Result = RESULTTYPE.SUCCESS
         Catch ex As Exception
              If Dr IsNot Nothing Then Dr.Close()
              rExecResult.MessageException = ex.Message()
              rExecResult.Result = RESULTTYPE.FAILED
         End Try
         If SqlTransObj Is Nothing Then
              SqlCmd.Connection.Close()
              SqlCmd.Dispose()
         End If
         LastExecutionResult = rExecResult
         Return rExecResult
    End Function

    ''' <summary>
    ''' Update a row object with modified values, and filtered by a specific filter.
    ''' </summary>
    ''' <param name="Filter">Filter to be applied on the update statement.</param>
    ''' <param name="SetValues">SetValues part of the SQL update statement. Use the column names and values as SQL expression.</param>
    ''' <returns>
    ''' Return the object <see cref="ExecutionResult">ExecutionResult</see> of the result of the execution
    ''' </returns>
    ''' <remarks>
    ''' This function is a generic function. The function behavior could be controlled using the pre-execution variables
    ''' of the class. Behaviour controlled by the variable:
    ''' CommandBehaviour on its respective class
    ''' </remarks>
    Public Function UpdateFilter(ByVal Filter As String, ByVal SetValues As String) As ExecutionResult
         Dim rExecResult As New ExecutionResult
         Dim SqlCmd As SqlCommand = Nothing
         Dim Dr As SqlDataReader = Nothing
         If SqlTransObj Is Nothing Then
              SqlCmd = New SqlCommand()
              SqlCmd.Connection = New SqlConnection(ConnectionString)
              SqlCmd.CommandType = CommandType.Text
              SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlCmd.CommandText = String.Format(FAdministration_CustomerB2BUF, Filter, SetValues)
              SqlCmd.Connection.Open()
         Else
              SqlTransObj.SqlCmd.CommandType = CommandType.Text
              SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
              SqlTransObj.SqlCmd.CommandText = String.Format(FAdministration_CustomerB2BUF, Filter, SetValues)
         End If
         Try
              If SqlTransObj Is Nothing Then
                   Dr = SqlCmd.ExecuteReader(CommandBehaviour)
              Else
                   SqlTransObj.SqlCmd.Parameters.Clear()
                   Dr = SqlTransObj.SqlCmd.ExecuteReader
              End If

              rExecResult.IsHasResult = AssignResult(Dr)
              Dr.Close()
              Dr = Nothing

              rExecResult.Result = RESULTTYPE.SUCCESS
         Catch ex As Exception
              If Dr IsNot Nothing Then Dr.Close()
              rExecResult.MessageException = ex.Message()
              rExecResult.Result = RESULTTYPE.FAILED
         End Try
         If SqlTransObj Is Nothing Then
              SqlCmd.Connection.Close()
              SqlCmd.Dispose()
         End If
         LastExecutionResult = rExecResult
         Return rExecResult
    End Function

    ''' <summary>
    ''' Insert all rows of InsertRow using SqlBulkCopy
    ''' </summary>
    ''' <returns>
    ''' Return the object <see cref="ExecutionResult">ExecutionResult</see> of the result of the execution
    ''' </returns>
    Public Function BulkInsert() As ExecutionResult
         Dim rResult As New ExecutionResult
         Try
              'Prepare DataTable
              Dim InsertTable As New DataTable("Administration_CustomerB2B")
              InsertTable.Columns.Add("KodeCustomer")
              InsertTable.Columns.Add("Nama")
              InsertTable.Columns.Add("Alamat")
              InsertTable.Columns.Add("Telp")
              InsertTable.Columns.Add("Email")
              InsertTable.Columns.Add("KodeAgen")
              InsertTable.Columns.Add("Tag")
              InsertTable.Columns.Add("Status")
              InsertTable.Columns.Add("PIC")
              InsertTable.Columns.Add("CB")
              InsertTable.Columns.Add("CO")
              InsertTable.Columns.Add("MB")
              InsertTable.Columns.Add("MO")

              For Each r In InsertRow
                   InsertTable.Rows.Add(r.RowArray)
              Next

              If SqlTransObj Is Nothing Then
                   'OpenConnection
                   Using SqlCon As New SqlConnection(ConnectionString)
                        SqlCon.Open()

                        Using bulkTask As New SqlBulkCopy(SqlCon)
                             bulkTask.DestinationTableName = "Administration_CustomerB2B"
                             bulkTask.WriteToServer(InsertTable)
                        End Using

                        InsertTable.Dispose()
                        rResult.Result = RESULTTYPE.SUCCESS
                   End Using
              Else
                   Using bulkTask As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default, SqlTransObj.SqlTrn)
                        bulkTask.DestinationTableName = "Administration_CustomerB2B"
                        bulkTask.WriteToServer(InsertTable)
                   End Using
                   InsertTable.Dispose()
                   rResult.Result = RESULTTYPE.SUCCESS
              End If
              InsertRow.Clear()
         Catch ex As Exception
              rResult.MessageException = ex.Message
              rResult.Result = RESULTTYPE.FAILED
         End Try
         LastExecutionResult = rResult
         Return rResult
    End Function
    ''' <summary>
    ''' Check to see of the key if found on the database
    ''' </summary>
    ''' <returns>
    ''' Return boolean. True if the key exist, and false if the key is not there
    ''' </returns>
    ''' <remarks>
    ''' This function is a generic function. The function behavior could be controlled using the pre-execution variables
	 ''' of this class. Behaviour controlled by the variable:
	 ''' CommandBehaviour on its respective class
    ''' </remarks>
    Public Function IsKeyAvailable(ByVal pKodeCustomer As String) As Boolean
         Try
              If GetDataByKey(pKodeCustomer).IsHasResult Then
                   Return True
              End If
              Return False
         Catch ex As Exception
              Throw
         End Try
    End Function

    ''' <summary>
    ''' Assign value from Dr to the Rows array or row
    ''' </summary>
    ''' <returns>
    ''' Return boolean. True if there is row affected.
    ''' </returns>
    ''' <remarks>
    ''' This function will assign value to Rows only, it does not relate to UpdateRow or InsertRow.
    ''' </remarks>
    Public Function AssignResult(ByVal Dr As SqlDataReader) As Boolean
         Rows.Clear()
         While Dr.Read
              Dim Newdr As New Administration_CustomerB2BRow
              Newdr.KodeCustomer = CType(Dr(0), String)
              Newdr.Nama = IIf(Dr.IsDBNull(1), Nothing, Dr(1))
              Newdr.Alamat = IIf(Dr.IsDBNull(2), Nothing, Dr(2))
              Newdr.Telp = IIf(Dr.IsDBNull(3), Nothing, Dr(3))
              Newdr.Email = IIf(Dr.IsDBNull(4), Nothing, Dr(4))
              Newdr.KodeAgen = IIf(Dr.IsDBNull(5), Nothing, Dr(5))
              Newdr.Tag = IIf(Dr.IsDBNull(6), Nothing, Dr(6))
              Newdr.Status = IIf(Dr.IsDBNull(7), Nothing, Dr(7))
              Newdr.PIC = IIf(Dr.IsDBNull(8), Nothing, Dr(8))
              Newdr.CB = IIf(Dr.IsDBNull(9), Nothing, Dr(9))
              Newdr.CO = IIf(Dr.IsDBNull(10), Nothing, Dr(10))
              Newdr.MB = IIf(Dr.IsDBNull(11), Nothing, Dr(11))
              Newdr.MO = IIf(Dr.IsDBNull(12), Nothing, Dr(12))
              Rows.Add(Newdr)
         End While
         If Rows.Count > 0 Then
              Return True
         End If
         Return False
    End Function
End Class
