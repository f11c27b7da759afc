Option Strict Off
Imports System.Data.SqlClient

''' <summary>
''' Wraps the Process_Tracking table. Each query runs either on a fresh connection built from
''' ConnectionString or on the shared command of a SqlTrans. It fills Rows from the returned result
''' set and records the outcome in LastExecutionResult.
''' </summary>
Public Class Process_Tracking

	''' <summary>
	''' Used only when no SqlTrans was given. The transaction constructor leaves it empty, so every
	''' method then takes the transaction branch.
	''' </summary>
	Public ConnectionString As String = ""	
	''' <summary>
	''' Applied only to ExecuteReader calls on connections this class opens itself; with
	''' CloseConnection, closing the reader also closes that connection. In transaction mode the
	''' shared command runs without it, so the connection stays open for later calls.
	''' </summary>
	Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
	
	''' <summary>
	''' Overwritten at the end of each query method with the same object that method returns, so the
	''' most recent outcome can be read later. Update's early return and an exception thrown before
	''' a method's Try leave it unchanged.
	''' </summary>
	Public LastExecutionResult As new ExecutionResult 
	
	''' <summary>
	''' Cleared and refilled by every call that passes through AssignResult, so it holds the rows of
	''' that latest call. BeginUpdate clears it and BulkInsert leaves it alone.
	''' </summary>
	Public Rows As New List(Of Process_TrackingRow)	
	''' <summary>
	''' Shortcut to the first entry of Rows. On an empty list the List indexer throws
	''' ArgumentOutOfRangeException, so check RowCount or the result type first.
	''' </summary>
	Public ReadOnly Property Row() As Process_TrackingRow
		Get
			Return Rows(0)
		End Get
	End Property
		
	''' <summary>
	''' Loaded by BeginUpdate and read by Update. The caller edits its fields between those two
	''' calls to choose the new column values.
	''' </summary>
	Public UpdateRow As New Process_TrackingRow
	''' <summary>
	''' Staging list for BulkInsert, which sends every entry and clears the list only when the copy
	''' succeeds.
	''' </summary>
	Public InsertRow As New List(Of Process_TrackingRow)
	
	Public ReadOnly Property RowCount() As Integer
		Get
			Return Rows.Count
		End Get
	End Property
	''' <summary>
	''' Filled by PrepareNewColName and consumed by Process_TrackingDataTable when renaming columns.
	''' </summary>
	Private SubColNameList As New List(Of SubsColName)
	
	''' <summary>
	''' When set, every method executes on its SqlCmd (and BulkInsert on its SqlCon and SqlTrn)
	''' instead of opening a connection. The code that owns the SqlTrans opens, commits or rolls
	''' back, and closes it.
	''' </summary>
	Private SqlTransObj As SqlTrans    'Transaction
	
	#Region "Constructor"
	
	Public Sub New (pConnectionString as String)
	
		ConnectionString=pConnectionString
		
	End Sub
	
    ''' <summary>
    ''' Methods reuse the one command object held by pSqlTransaction, so each one clears its
    ''' Parameters before adding its own.
    ''' </summary>
    Public Sub New (ByRef pSqlTransaction as SQLTrans)
	
		SqlTransObj = pSqlTransaction
		
    End Sub
   
	#End Region
	
	#Region "Constanta"
	
	''' <summary>
	''' Every SELECT text lists the ten columns in the same order, Id first and MO last.
	''' AssignResult and BeginUpdate read them by ordinal 0 to 9, so changing the order here breaks
	''' those readers.
	''' </summary>
	Private FProcess_TrackingSA As String = "SELECT [Id], [NoPengiriman], [KodeStatus], [Lintang], [Bujur], [Catatan], [CB], [CO], [MB], [MO] FROM [Process_Tracking];"
	''' <summary>
	''' {0} receives the caller's filter as raw SQL text, so it must be a complete predicate such as
	''' [KodeStatus] = 'A'. An empty filter leaves "WHERE ;" and the command fails.
	''' </summary>
	Private FProcess_TrackingSAF As String = "SELECT [Id], [NoPengiriman], [KodeStatus], [Lintang], [Bujur], [Catatan], [CB], [CO], [MB], [MO] FROM [Process_Tracking] WHERE {0};"
	''' <summary>
	''' {1} is the row count and {0} the predicate. Without ORDER BY, the server decides which
	''' matching rows form the top N.
	''' </summary>
	Private FProcess_TrackingSAFTOPN As String = "SELECT TOP {1} [Id], [NoPengiriman], [KodeStatus], [Lintang], [Bujur], [Catatan], [CB], [CO], [MB], [MO] FROM [Process_Tracking] WHERE {0};"
	Private FProcess_TrackingSK As String = "SELECT [Id], [NoPengiriman], [KodeStatus], [Lintang], [Bujur], [Catatan], [CB], [CO], [MB], [MO] FROM [Process_Tracking] WHERE [Id] = @pId;"
	''' <summary>
	''' The trailing SELECT with SCOPE_IDENTITY returns the row just inserted, so after Insert, Rows
	''' holds it with the Id the server generated. The INSERT itself yields no result set, which
	''' makes that SELECT the first one the reader sees.
	''' </summary>
	Private FProcess_TrackingI As String = "INSERT INTO [Process_Tracking] ([NoPengiriman], [KodeStatus], [Lintang], [Bujur], [Catatan], [CB], [CO], [MB], [MO]) VALUES (@pNoPengiriman, @pKodeStatus, @pLintang, @pBujur, @pCatatan, @pCB, @pCO, @pMB, @pMO); SELECT [Id], [NoPengiriman], [KodeStatus], [Lintang], [Bujur], [Catatan], [CB], [CO], [MB], [MO] FROM [Process_Tracking] WHERE [Id] = SCOPE_IDENTITY();"
	''' <summary>
	''' The row is selected before it is deleted, so Rows ends up holding the removed data and
	''' IsHasResult tells whether anything matched.
	''' </summary>
	Private FProcess_TrackingD As String = "SELECT [Id], [NoPengiriman], [KodeStatus], [Lintang], [Bujur], [Catatan], [CB], [CO], [MB], [MO] FROM [Process_Tracking] WHERE [Id] = @pId; DELETE FROM [Process_Tracking] WHERE [Id] = @pId;"
	''' <summary>
	''' Both statements use the same {0} predicate, so the returned rows are the ones the DELETE
	''' targets. Filter must therefore be valid in both places.
	''' </summary>
	Private FProcess_TrackingDF As String = "SELECT [Id], [NoPengiriman], [KodeStatus], [Lintang], [Bujur], [Catatan], [CB], [CO], [MB], [MO] FROM [Process_Tracking] WHERE {0}; DELETE FROM [Process_Tracking] WHERE {0};"
	''' <summary>
	''' Returns no result set, so after Truncate, Rows is empty and IsHasResult is False even though
	''' the call succeeds.
	''' </summary>
	Private FProcess_TrackingT As String = "TRUNCATE TABLE [Process_Tracking];"
	Private FProcess_TrackingU As String = "UPDATE [Process_Tracking] SET [NoPengiriman] = @pNoPengiriman, [KodeStatus] = @pKodeStatus, [Lintang] = @pLintang, [Bujur] = @pBujur, [Catatan] = @pCatatan, [CB] = @pCB, [CO] = @pCO, [MB] = @pMB, [MO] = @pMO WHERE [Id] = @pkId; SELECT [Id], [NoPengiriman], [KodeStatus], [Lintang], [Bujur], [Catatan], [CB], [CO], [MB], [MO] FROM [Process_Tracking] WHERE [Id] = @pkId;"
	''' <summary>
	''' Here the SELECT comes before the UPDATE, so Rows receives the matching rows as they were
	''' before {1}, the raw SET list, is applied.
	''' </summary>
	Private FProcess_TrackingUF As String = "SELECT [Id], [NoPengiriman], [KodeStatus], [Lintang], [Bujur], [Catatan], [CB], [CO], [MB], [MO] FROM [Process_Tracking] WHERE {0}; UPDATE [Process_Tracking] SET {1} WHERE {0};"

	#End Region 'Constanta

	#Region "DataTable"
	''' <summary>
	''' Builds a new table from Rows on each access, so edits to the returned table do not flow back
	''' into Rows. Id is typed Object and the other columns carry their .NET types. The finished
	''' table is passed with the SubColNameList mapping to Common.ReplaceColumnName, and that call's
	''' result is returned.
	''' </summary>
	Public ReadOnly Property Process_TrackingDataTable() As DataTable
		Get
			Dim R As New DataTable("Process_Tracking")
			R.Columns.Add("Id", GetType(System.Object))
			R.Columns.Add("NoPengiriman", GetType(System.String))
			R.Columns.Add("KodeStatus", GetType(System.String))
			R.Columns.Add("Lintang", GetType(System.Double))
			R.Columns.Add("Bujur", GetType(System.Double))
			R.Columns.Add("Catatan", GetType(System.String))
			R.Columns.Add("CB", GetType(System.String))
			R.Columns.Add("CO", GetType(System.DateTime))
			R.Columns.Add("MB", GetType(System.String))
			R.Columns.Add("MO", GetType(System.DateTime))
			
			For Each Row As Process_TrackingRow In Rows
				' Ten slots, indices 0 to 9, in the same order as the columns added above.
				Dim NewRow(9) As Object
				NewRow(0)=Row.Id
				NewRow(1)=Row.NoPengiriman
				NewRow(2)=Row.KodeStatus
				NewRow(3)=Row.Lintang
				NewRow(4)=Row.Bujur
				NewRow(5)=Row.Catatan
				NewRow(6)=Row.CB
				NewRow(7)=Row.CO
				NewRow(8)=Row.MB
				NewRow(9)=Row.MO
				R.Rows.Add(NewRow)
			Next
			
						
			' Rebuilt on every access so the mapping is filled before the rename.
			PrepareNewColName()

			Return Common.ReplaceColumnName(R, SubColNameList)
			
		End Get
	End Property
	
	''' <summary>
	''' Pairs each column name with the display text used for the renamed table. Clearing first
	''' keeps repeated calls from piling up duplicate pairs.
	''' </summary>
	Public Sub PrepareNewColName()
		SubColNameList.Clear()
		SubColNameList.Add(New SubsColName("Id", "Id"))
		SubColNameList.Add(New SubsColName("NoPengiriman", "No Pengiriman"))
		SubColNameList.Add(New SubsColName("KodeStatus", "Kode Status"))
		SubColNameList.Add(New SubsColName("Lintang", "Lintang"))
		SubColNameList.Add(New SubsColName("Bujur", "Bujur"))
		SubColNameList.Add(New SubsColName("Catatan", "Catatan"))
		SubColNameList.Add(New SubsColName("CB", "C B"))
		SubColNameList.Add(New SubsColName("CO", "C O"))
		SubColNameList.Add(New SubsColName("MB", "M B"))
		SubColNameList.Add(New SubsColName("MO", "M O"))
	End Sub
	
	#End Region
	
	#Region "Select"

    ''' <summary>
    ''' Loads the whole table into Rows. Result is EMPTY for no rows and SUCCESS otherwise. An
    ''' exception during execution or reading is caught and reported as FAILED, with its message in
    ''' MessageException.
    ''' </summary>
    Public Function GetData() As ExecutionResult
		Dim R As New ExecutionResult
		Dim SqlCmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCmd = New SqlCommand()
			SqlCmd.Connection = New SqlConnection(ConnectionString)
  	 		SqlCmd.CommandType = CommandType.Text
    		SqlCmd.CommandTimeout = Common.CommandTimeout    		
        	SqlCmd.CommandText = FProcess_TrackingSA
        	' Opening happens before the Try, so a failure to connect is thrown to the caller
        	' instead of coming back as FAILED, and LastExecutionResult keeps its previous value.
        	SqlCmd.Connection.Open()
        Else
        	SqlTransObj.SqlCmd.CommandType = CommandType.Text
        	SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlTransObj.SqlCmd.CommandText =  FProcess_TrackingSA  
        End If
					
		Try
			If SqlTransObj Is Nothing Then			
				dr = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				' The shared command may still hold parameters from a previous call. This
				' statement has none, so they are removed to avoid sending leftovers.
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
						
			R.IsHasResult = AssignResult(dr)
			' The reader is closed before the status is set. With the default CommandBehaviour in
			' connection mode, this also closes the connection.
			dr.Close()
			dr = Nothing
					
			' Rows decides EMPTY versus SUCCESS. IsHasResult comes from the same AssignResult
			' pass, so the two agree.
			If Rows.Count=0 Then
				R.Result = RESULTTYPE.EMPTY
			Else
				R.Result = RESULTTYPE.SUCCESS
			End If		
		Catch ex as Exception
			If dr IsNot Nothing Then dr.Close()
			R.MessageException = ex.Message
			R.Result = RESULTTYPE.FAILED
		End Try

		' Only the command this method created is closed and disposed. The transaction's command
		' and connection stay as they are for the next call.
		If SqlTransObj Is Nothing Then
      		SqlCmd.Connection.Close()
      		SqlCmd.Dispose()
    	End If

		LastExecutionResult = R
		Return R
    End Function
	
    ''' <summary>
    ''' Finds the row whose Id equals pId. The key is sent as VarChar and the server converts it for
    ''' the comparison with Id; for example, an Integer 42 is sent as the text '42'.
    ''' </summary>
    Public Function GetDataByKey(pId As Object) As ExecutionResult
		Dim R As New ExecutionResult
		Dim SqlCmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCmd = New SqlCommand()
	    	SqlCmd.Connection = New SqlConnection(ConnectionString)
 	      	SqlCmd.CommandType = CommandType.Text
        	SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlCmd.CommandText = FProcess_TrackingSK
     		SqlCmd.Connection.Open()
        Else
        	SqlTransObj.SqlCmd.CommandType = CommandType.Text
        	SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlTransObj.SqlCmd.CommandText =  FProcess_TrackingSK
        End If
        			
		Try
			If SqlTransObj Is Nothing Then
				SqlCmd.Parameters.Add("@pId", SqlDbType.VarChar).Value = pId
				dr = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.VarChar).Value = pId
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
						
			R.IsHasResult = AssignResult(dr)
			dr.Close()
			dr = Nothing
					
			If Rows.Count=0 Then
				R.Result = RESULTTYPE.EMPTY				
			Else
				R.Result = RESULTTYPE.SUCCESS
			End If	
		Catch ex as Exception
			If dr IsNot Nothing Then dr.Close()
			R.MessageException = ex.Message
			R.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
      		SqlCmd.Connection.Close()
      		SqlCmd.Dispose()
    	End If

		LastExecutionResult = R
		Return R
    End Function
	
	''' <summary>
	''' Loads every row matching the raw predicate in Filter. Apart from the WHERE text, it behaves
	''' like GetData.
	''' </summary>
	Public Function GetDataFilter(Filter As String) As ExecutionResult
		Dim R As New ExecutionResult
		Dim SqlCmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		
		If SqlTransObj Is Nothing Then
			SqlCmd = New SqlCommand()
	    	SqlCmd.Connection = New SqlConnection(ConnectionString)
 	      	SqlCmd.CommandType = CommandType.Text
        	SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlCmd.CommandText = String.Format(FProcess_TrackingSAF, Filter)
     		SqlCmd.Connection.Open()
        Else
        	SqlTransObj.SqlCmd.CommandType = CommandType.Text
        	SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TrackingSAF, Filter)
        End If
        			
		Try
			If SqlTransObj Is Nothing Then				
				dr = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
						
			R.IsHasResult = AssignResult(dr)
			dr.Close()
			dr = Nothing
					
			If Rows.Count=0 Then
				R.Result = RESULTTYPE.EMPTY				
			Else
				R.Result = RESULTTYPE.SUCCESS
			End If	
		Catch ex as Exception
			If dr IsNot Nothing Then dr.Close()
			R.MessageException = ex.Message
			R.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
      		SqlCmd.Connection.Close()
      		SqlCmd.Dispose()
    	End If

		LastExecutionResult = R
		Return R
    End Function

    ''' <summary>
    ''' Same as GetDataFilter but caps the result at NumberOfRows rows. For Filter "1=1" and
    ''' NumberOfRows 10, the text becomes SELECT TOP 10 ... WHERE 1=1.
    ''' </summary>
    Public Function GetDataFilterTopN(Filter As String, NumberOfRows As Integer) As ExecutionResult
		Dim R As New ExecutionResult
		Dim SqlCmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCmd = New SqlCommand()
	    	SqlCmd.Connection = New SqlConnection(ConnectionString)
 	      	SqlCmd.CommandType = CommandType.Text
        	SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlCmd.CommandText = String.Format(FProcess_TrackingSAFTOPN, Filter, NumberOfRows)
     		SqlCmd.Connection.Open()
        Else
        	SqlTransObj.SqlCmd.CommandType = CommandType.Text
        	SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlTransObj.SqlCmd.CommandText = String.Format(FProcess_TrackingSAFTOPN, Filter, NumberOfRows)
        End If
		
		Try
			If SqlTransObj Is Nothing Then
				dr = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
						
			R.IsHasResult = AssignResult(dr)
			dr.Close()
			dr = Nothing
								
			If Rows.Count=0 Then
				R.Result = RESULTTYPE.EMPTY				
			Else
				R.Result = RESULTTYPE.SUCCESS
			End If		
		Catch ex as Exception
			If dr IsNot Nothing Then dr.Close()
			R.MessageException = ex.Message
			R.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
      		SqlCmd.Connection.Close()
      		SqlCmd.Dispose()
    	End If

		LastExecutionResult = R
		Return R
    End Function
	
	#End Region
	
	#Region "Insert"
    
    ''' <summary>
    ''' Inserts one row from the nine non-key values, then reloads that row into Rows with its new
    ''' Id through the statement's trailing SELECT. Result is SUCCESS whenever no exception occurs,
    ''' so check IsHasResult or Rows to confirm the row came back.
    ''' </summary>
    Public Function Insert(pNoPengiriman as Object, pKodeStatus as Object, pLintang as Object, pBujur as Object, pCatatan as Object, pCB as Object, pCO as Object, pMB as Object, pMO as Object) As ExecutionResult
        
        Dim R As New ExecutionResult
		Dim SqlCmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		
		If SqlTransObj Is Nothing Then
        	SqlCmd = New SqlCommand()
   	    	SqlCmd.Connection = New SqlConnection(ConnectionString)
        	SqlCmd.CommandType = CommandType.Text
        	SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlCmd.CommandText = FProcess_TrackingI
        	SqlCmd.Connection.Open()
        Else
        	SqlTransObj.SqlCmd.CommandType = CommandType.Text
        	SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlTransObj.SqlCmd.CommandText =  FProcess_TrackingI  
        End If
		       				
        Try
			If SqlTransObj Is Nothing Then
        		' Nothing is turned into DBNull.Value so the column is stored as NULL.
        		SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar).Value = IIf(pNoPengiriman is Nothing, DBNull.Value, pNoPengiriman)
				SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar).Value = IIf(pKodeStatus is Nothing, DBNull.Value, pKodeStatus)
				' Float parameters take the Object as given. A value that cannot convert to a
				' double makes the execute fail, and the call returns FAILED.
				SqlCmd.Parameters.Add("@pLintang", SqlDbType.Float).Value = IIf(pLintang is Nothing, DBNull.Value, pLintang)
				SqlCmd.Parameters.Add("@pBujur", SqlDbType.Float).Value = IIf(pBujur is Nothing, DBNull.Value, pBujur)
				SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar).Value = IIf(pCatatan is Nothing, DBNull.Value, pCatatan)
				SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(pCB is Nothing, DBNull.Value, pCB)
				SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(pCO is Nothing, DBNull.Value, pCO)
				SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(pMB is Nothing, DBNull.Value, pMB)
				SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(pMO is Nothing, DBNull.Value, pMO)
				dr = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				' Clearing first leaves only this statement's nine parameters on the shared
				' command.
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar).Value = IIf(pNoPengiriman is Nothing, DBNull.Value, pNoPengiriman)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar).Value = IIf(pKodeStatus is Nothing, DBNull.Value, pKodeStatus)
				SqlTransObj.SqlCmd.Parameters.Add("@pLintang", SqlDbType.Float).Value = IIf(pLintang is Nothing, DBNull.Value, pLintang)
				SqlTransObj.SqlCmd.Parameters.Add("@pBujur", SqlDbType.Float).Value = IIf(pBujur is Nothing, DBNull.Value, pBujur)
				SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar).Value = IIf(pCatatan is Nothing, DBNull.Value, pCatatan)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(pCB is Nothing, DBNull.Value, pCB)
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(pCO is Nothing, DBNull.Value, pCO)
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(pMB is Nothing, DBNull.Value, pMB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(pMO is Nothing, DBNull.Value, pMO)
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
		
			R.IsHasResult = AssignResult(dr)
			dr.Close()
			dr = Nothing
		
            ' SUCCESS here only means no exception was raised.
            R.Result = RESULTTYPE.SUCCESS
        Catch ex as Exception
			If dr IsNot Nothing Then dr.Close()
			R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
		
		If SqlTransObj Is Nothing Then
      		SqlCmd.Connection.Close()
      		SqlCmd.Dispose()
    	End If

		LastExecutionResult = R
		Return R
    End Function
    
	#End Region
	
	#Region "Delete"
	
    ''' <summary>
    ''' Deletes the row with Id pId and leaves its former values in Rows. SUCCESS is reported even
    ''' when no row matched, in which case IsHasResult is False.
    ''' </summary>
    Public Function DeleteByKey(pId As Object) As ExecutionResult
        
		Dim R As New ExecutionResult
		Dim SqlCmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		
		If SqlTransObj Is Nothing Then
        	SqlCmd = New SqlCommand()
   	    	SqlCmd.Connection = New SqlConnection(ConnectionString)
        	SqlCmd.CommandType = CommandType.Text
        	SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlCmd.CommandText = FProcess_TrackingD
        	SqlCmd.Connection.Open()
        Else
        	SqlTransObj.SqlCmd.CommandType = CommandType.Text
        	SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlTransObj.SqlCmd.CommandText =  FProcess_TrackingD  
        End If
		
		Try
			If SqlTransObj Is Nothing Then
        		SqlCmd.Parameters.Add("@pId", SqlDbType.VarChar).Value = pId
				dr = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.VarChar).Value = pId
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
					
			' AssignResult reads the rows from the SELECT that precedes the DELETE in the same
			' batch.
			R.IsHasResult = AssignResult(dr)
			dr.Close()
			dr = Nothing
		
            R.Result = RESULTTYPE.SUCCESS
        Catch ex as Exception
			If dr IsNot Nothing Then dr.Close()
			R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
		
		If SqlTransObj Is Nothing Then
      		SqlCmd.Connection.Close()
      		SqlCmd.Dispose()
    	End If

		LastExecutionResult = R
		Return R
    End Function

    ''' <summary>
    ''' Deletes every row matching the raw predicate and returns those rows in Rows first.
    ''' </summary>
    Public Function DeleteFilter(Filter As String) As ExecutionResult
        
		Dim R As New ExecutionResult
		Dim SqlCmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		
		If SqlTransObj Is Nothing Then
        	SqlCmd = New SqlCommand()
   	    	SqlCmd.Connection = New SqlConnection(ConnectionString)
        	SqlCmd.CommandType = CommandType.Text
        	SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlCmd.CommandText = String.Format(FProcess_TrackingDF, Filter)
        	SqlCmd.Connection.Open()
        Else
        	SqlTransObj.SqlCmd.CommandType = CommandType.Text
        	SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlTransObj.SqlCmd.CommandText =  String.Format(FProcess_TrackingDF, Filter)
        End If
		
		Try
			If SqlTransObj Is Nothing Then
        		dr = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
					
			R.IsHasResult = AssignResult(dr)
			dr.Close()
			dr = Nothing

            R.Result = RESULTTYPE.SUCCESS
        Catch ex as Exception
			If dr IsNot Nothing Then dr.Close()
			R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try

		If SqlTransObj Is Nothing Then
      		SqlCmd.Connection.Close()
      		SqlCmd.Dispose()
    	End If

		LastExecutionResult = R
		Return R
    End Function
	
	''' <summary>
	''' Empties the table. No rows come back, so AssignResult clears Rows and IsHasResult is False
	''' while Result is SUCCESS.
	''' </summary>
	Public Function Truncate() As ExecutionResult
        
		Dim R As New ExecutionResult
		Dim SqlCmd As SQLCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		
		If SqlTransObj Is Nothing Then
        	SqlCmd = New SqlCommand()
   	    	SqlCmd.Connection = New SqlConnection(ConnectionString)
        	SqlCmd.CommandType = CommandType.Text
        	SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlCmd.CommandText = FProcess_TrackingT
        	SqlCmd.Connection.Open()
        Else
        	SqlTransObj.SqlCmd.CommandType = CommandType.Text
        	SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlTransObj.SqlCmd.CommandText =  FProcess_TrackingT  
        End If
		
		Try
			If SqlTransObj Is Nothing Then
        		dr = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If
					
			R.IsHasResult = AssignResult(dr)
			dr.Close()
			dr = Nothing

            R.Result = RESULTTYPE.SUCCESS
        Catch ex as Exception
			If dr IsNot Nothing Then dr.Close()
			R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try

		If SqlTransObj Is Nothing Then
      		SqlCmd.Connection.Close()
      		SqlCmd.Dispose()
    	End If

		LastExecutionResult = R
		Return R
    End Function
	
    #End Region
	
	#Region "Update"

    ''' <summary>
    ''' Key remembered by BeginUpdate for the following Update. It stays set after Update, so a
    ''' second Update without BeginUpdate writes to the same row again.
    ''' </summary>
    Dim pkId As Object = Nothing
    ''' <summary>
    ''' First half of a two-step update: stores pId in pkId and reads that row into a fresh
    ''' UpdateRow for the caller to edit. Rows is cleared and left empty. Result is EMPTY when no
    ''' row matched and SUCCESS otherwise; IsHasResult is not set here.
    ''' </summary>
    Public Function BeginUpdate(pId As Object) As ExecutionResult
        pkId = pId
		Dim R As New ExecutionResult
		Dim SqlCmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCmd = New SqlCommand()
	    	SqlCmd.Connection = New SqlConnection(ConnectionString)
 	      	SqlCmd.CommandType = CommandType.Text
        	SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlCmd.CommandText =  FProcess_TrackingSK  
        	SqlCmd.Connection.Open()
        Else
        	SqlTransObj.SqlCmd.CommandType = CommandType.Text
        	SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlTransObj.SqlCmd.CommandText =  FProcess_TrackingSK  
        End If

		Try
			If SqlTransObj Is Nothing Then
				SqlCmd.Parameters.Add("@pId", SqlDbType.VarChar).Value = pId
				dr = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pId", SqlDbType.VarChar).Value = pId
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If

			' Clearing Rows and replacing UpdateRow keeps fields from an earlier edit out of this
			' one. If no row matches, UpdateRow stays a blank row.
			Rows.Clear()
			UpdateRow = New Process_TrackingRow
			R.Result = RESULTTYPE.EMPTY
			' Reads the columns by ordinal in the SELECT's order. If several rows came back, the
			' last one read would end up in UpdateRow.
			Do While dr.Read = True
				If dr.IsDBNull(0) Then
					UpdateRow.Id = Nothing
				Else
					' CInt is used, so an Id outside the Int32 range throws and the call returns
					' FAILED.
					UpdateRow.Id = CInt(dr(0))
				End If
				
                UpdateRow.NoPengiriman = IIf(dr.IsDBNull(1), Nothing, dr(1))
                
                UpdateRow.KodeStatus = IIf(dr.IsDBNull(2), Nothing, dr(2))
                
				If dr.IsDBNull(3) Then
					UpdateRow.Lintang = Nothing
				Else
					UpdateRow.Lintang =  CDbl(dr(3))
				End If
				
				If dr.IsDBNull(4) Then
					UpdateRow.Bujur = Nothing
				Else
					UpdateRow.Bujur =  CDbl(dr(4))
				End If
				
                UpdateRow.Catatan = IIf(dr.IsDBNull(5), Nothing, dr(5))
                
                UpdateRow.CB = IIf(dr.IsDBNull(6), Nothing, dr(6))
                
                UpdateRow.CO = IIf(dr.IsDBNull(7), Nothing, dr(7))
                
                UpdateRow.MB = IIf(dr.IsDBNull(8), Nothing, dr(8))
                
                UpdateRow.MO = IIf(dr.IsDBNull(9), Nothing, dr(9))
                ' Set inside the loop, so reading at least one row is what turns the initial EMPTY
                ' into SUCCESS.
                R.Result = RESULTTYPE.SUCCESS
                
			Loop
			dr.Close()
			dr = Nothing
			
		Catch ex As Exception
			If dr IsNot Nothing Then dr.Close()
			R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
      		SqlCmd.Connection.Close()
      		SqlCmd.Dispose()
    	End If
	
		LastExecutionResult = R
		Return R
	End Function
	
	''' <summary>
	''' Second half of the two-step update: writes UpdateRow's values to the row whose Id is pkId,
	''' then AssignResult loads the updated row into Rows. BeginUpdate must run first; without a
	''' stored key, the method returns a new ExecutionResult at once and runs nothing.
	''' </summary>
	Public Function Update() As EXECUTIONRESULT
		Dim R As New ExecutionResult
		Dim SqlCmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing
		
		' Exits before any connection is opened, and this path does not set LastExecutionResult.
		If pkId = Nothing Then
			Return New ExecutionResult
		End If

		If SqlTransObj Is Nothing Then
			SqlCmd = New SqlCommand()
	    	SqlCmd.Connection = New SqlConnection(ConnectionString)
 	      	SqlCmd.CommandType = CommandType.Text
        	SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlCmd.CommandText =  FProcess_TrackingU
        	SqlCmd.Connection.Open()
        Else
        	SqlTransObj.SqlCmd.CommandType = CommandType.Text
        	SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlTransObj.SqlCmd.CommandText =  FProcess_TrackingU
        End If

		Try
			If SqlTransObj Is Nothing Then
			    ' In connection mode, this call refreshes Rows and LastExecutionResult with the
			    ' current row before the update. Both are overwritten again further down.
			    Me.GetDataByKey(pkId)
				' The WHERE uses the key saved by BeginUpdate, not UpdateRow.Id, so changing
				' UpdateRow.Id does not retarget the update.
				SqlCmd.Parameters.Add("@pkId", SqlDbType.VarChar).Value = pkId
				SqlCmd.Parameters.Add("@ppkId", SqlDbType.VarChar).Value = UpdateRow.Id
				' Each field that is Nothing is written as NULL, so clearing a field in UpdateRow
				' clears the column.
				SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar).Value = IIf(UpdateRow.NoPengiriman Is Nothing, DBNull.Value, UpdateRow.NoPengiriman)
				SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar).Value = IIf(UpdateRow.KodeStatus Is Nothing, DBNull.Value, UpdateRow.KodeStatus)
				SqlCmd.Parameters.Add("@pLintang", SqlDbType.Float).Value = IIf(UpdateRow.Lintang Is Nothing, DBNull.Value, UpdateRow.Lintang)
				SqlCmd.Parameters.Add("@pBujur", SqlDbType.Float).Value = IIf(UpdateRow.Bujur Is Nothing, DBNull.Value, UpdateRow.Bujur)
				SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
				SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
				SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
				SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				dr = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				SqlTransObj.SqlCmd.Parameters.Add("@pkId", SqlDbType.VarChar).Value = pkId
				SqlTransObj.SqlCmd.Parameters.Add("@ppkId", SqlDbType.VarChar).Value = UpdateRow.Id
				SqlTransObj.SqlCmd.Parameters.Add("@pNoPengiriman", SqlDbType.VarChar).Value = IIf(UpdateRow.NoPengiriman Is Nothing, DBNull.Value, UpdateRow.NoPengiriman)
				SqlTransObj.SqlCmd.Parameters.Add("@pKodeStatus", SqlDbType.VarChar).Value = IIf(UpdateRow.KodeStatus Is Nothing, DBNull.Value, UpdateRow.KodeStatus)
				SqlTransObj.SqlCmd.Parameters.Add("@pLintang", SqlDbType.Float).Value = IIf(UpdateRow.Lintang Is Nothing, DBNull.Value, UpdateRow.Lintang)
				SqlTransObj.SqlCmd.Parameters.Add("@pBujur", SqlDbType.Float).Value = IIf(UpdateRow.Bujur Is Nothing, DBNull.Value, UpdateRow.Bujur)
				SqlTransObj.SqlCmd.Parameters.Add("@pCatatan", SqlDbType.VarChar).Value = IIf(UpdateRow.Catatan Is Nothing, DBNull.Value, UpdateRow.Catatan)
				SqlTransObj.SqlCmd.Parameters.Add("@pCB", SqlDbType.VarChar).Value = IIf(UpdateRow.CB Is Nothing, DBNull.Value, UpdateRow.CB)
				SqlTransObj.SqlCmd.Parameters.Add("@pCO", SqlDbType.DateTime).Value = IIf(UpdateRow.CO Is Nothing, DBNull.Value, UpdateRow.CO)
				SqlTransObj.SqlCmd.Parameters.Add("@pMB", SqlDbType.VarChar).Value = IIf(UpdateRow.MB Is Nothing, DBNull.Value, UpdateRow.MB)
				SqlTransObj.SqlCmd.Parameters.Add("@pMO", SqlDbType.DateTime).Value = IIf(UpdateRow.MO Is Nothing, DBNull.Value, UpdateRow.MO)
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If

            ' The UPDATE yields no result set, so the reader's first set is the SELECT of the
            ' updated row. With no row for pkId, Rows is empty and IsHasResult is False, yet
            ' Result is still SUCCESS.
            R.IsHasResult = AssignResult(dr)
			dr.Close()
			dr = Nothing
					
			R.Result = RESULTTYPE.SUCCESS
					
		Catch ex As Exception
			If dr IsNot Nothing Then dr.Close()
			R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
      		SqlCmd.Connection.Close()
      		SqlCmd.Dispose()
    	End If
	
		LastExecutionResult = R
		Return R
	End Function
	
	''' <summary>
	''' Applies the raw SET list in SetValues, for example [KodeStatus] = 'B', to every row matching
	''' Filter. Rows receives those rows as they were before the change, because the statement's
	''' SELECT runs first.
	''' </summary>
	Public Function UpdateFilter(Filter As String, SetValues as String) As ExecutionResult
		Dim R As New ExecutionResult
		Dim SqlCmd As SqlCommand = Nothing
		Dim dr As SqlDataReader = Nothing

		If SqlTransObj Is Nothing Then
			SqlCmd = New SqlCommand()
	    	SqlCmd.Connection = New SqlConnection(ConnectionString)
 	      	SqlCmd.CommandType = CommandType.Text
        	SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlCmd.CommandText =  String.Format(FProcess_TrackingUF, Filter, SetValues)
        	SqlCmd.Connection.Open()
        Else
        	SqlTransObj.SqlCmd.CommandType = CommandType.Text
        	SqlTransObj.SqlCmd.CommandTimeout = Common.CommandTimeout
        	SqlTransObj.SqlCmd.CommandText =  String.Format(FProcess_TrackingUF, Filter, SetValues)
        End If

		Try
			If SqlTransObj Is Nothing Then
				dr = SqlCmd.ExecuteReader(CommandBehaviour)
			Else
				SqlTransObj.SqlCmd.Parameters.Clear()
				dr = SqlTransObj.SqlCmd.ExecuteReader
			End If

            R.IsHasResult = AssignResult(dr)
			dr.Close()
			dr = Nothing
			
			R.Result = RESULTTYPE.SUCCESS
		Catch ex As Exception
			If dr IsNot Nothing Then dr.Close()
			R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
		End Try

		If SqlTransObj Is Nothing Then
      		SqlCmd.Connection.Close()
      		SqlCmd.Dispose()
    	End If

		LastExecutionResult = R
		Return R
	End Function
	
	#End Region
	
	#Region "Bulk"
	
    ''' <summary>
    ''' Copies every InsertRow entry to the table with SqlBulkCopy instead of going through Insert.
    ''' No rows are read back, so Rows is left as it was.
    ''' </summary>
    Public Function BulkInsert() As ExecutionResult
	
		Dim R As New ExecutionResult 
		Try
			Dim dt As New DataTable("Process_Tracking")
			' Untyped DataColumns default to String, so each value is held as text and converted
			' by SqlBulkCopy to the destination column's type.
			dt.Columns.Add("Id")
			dt.Columns.Add("NoPengiriman")
			dt.Columns.Add("KodeStatus")
			dt.Columns.Add("Lintang")
			dt.Columns.Add("Bujur")
			dt.Columns.Add("Catatan")
			dt.Columns.Add("CB")
			dt.Columns.Add("CO")
			dt.Columns.Add("MB")
			dt.Columns.Add("MO")
			
			For Each Row As Process_TrackingRow In InsertRow
				' RowArray fills the columns by position, so its elements must follow the order Id
				' through MO. Without ColumnMappings, SqlBulkCopy also matches by ordinal, so
				' these columns must line up with the destination table.
				dt.Rows.Add(Row.RowArray)
			Next
		
			If SqlTransObj Is Nothing Then	
				' A dedicated connection is opened and disposed here. In transaction mode, the
				' copy instead joins SqlTransObj's connection and transaction, so it commits or
				' rolls back with the rest of that work.
				Using SqlConnect As New SqlConnection(ConnectionString)
					SqlConnect.Open()
		      		Using bulkcopy As New SqlBulkCopy(SqlConnect)
		        		bulkcopy.DestinationTableName = "Process_Tracking"
        				bulkcopy.WriteToServer(dt)
	      			End Using
		            dt.Dispose()
					R.Result = RESULTTYPE.SUCCESS
				End Using
			Else
		      	Using bulkcopy As New SqlBulkCopy(SqlTransObj.SqlCon, SqlBulkCopyOptions.Default,SqlTransObj.SqlTrn)
		        	bulkcopy.DestinationTableName = "Process_Tracking"
       				bulkcopy.WriteToServer(dt)
      			End Using
	            dt.Dispose()
    			R.Result = RESULTTYPE.SUCCESS
		    End If
			' Reached only when the copy did not throw. On failure, InsertRow keeps its entries,
			' so a retry sends them again.
			InsertRow.Clear()
        Catch ex as Exception
			R.MessageException = ex.Message
            R.Result = RESULTTYPE.FAILED
        End Try
		
		LastExecutionResult = R
		Return R
  
	End Function

    #End Region 'Bulk
	
	#Region "IsKeyExist"
	
    ''' <summary>
    ''' Returns True when a row with Id pId exists, found by running GetDataByKey, which also
    ''' replaces Rows and LastExecutionResult. Exceptions that GetDataByKey lets through, such as a
    ''' failed connection, are rethrown unchanged.
    ''' </summary>
    Public Function IsKeyAvailable(pId As Object) As Boolean
        Try         
        	If GetDataByKey(pId).IsHasResult Then
        		Return True
        	Else
        		Return False
        	end if
        Catch ex As Exception
            Throw
        End Try
    End Function
	
	#End Region
	
	#Region "Assign"
	
    ''' <summary>
    ''' Shared reader-to-Rows step for every query. It clears Rows, adds one Process_TrackingRow per
    ''' record of the reader's current result set, and returns True when at least one row was read.
    ''' It expects the ten columns in the order of the SELECT constants.
    ''' </summary>
    Public Function AssignResult(Dr As SqlDataReader) As Boolean
           
		Rows.Clear()
        Do While Dr.Read = True
            Dim NewRow As New Process_TrackingRow()
			
  			' Id and the two Double columns are converted explicitly while the other columns are
  			' assigned as read, and a NULL in any column becomes Nothing.
  			If Dr.IsDBNull(0) Then
				NewRow.Id = Nothing
			Else
				NewRow.Id =  CInt(Dr(0))
			End If			

			NewRow.NoPengiriman = IIf(Dr.IsDBNull(1), Nothing, Dr(1))			

			NewRow.KodeStatus = IIf(Dr.IsDBNull(2), Nothing, Dr(2))			

			If Dr.IsDBNull(3) Then
				NewRow.Lintang = Nothing
			Else
				NewRow.Lintang =  CDbl(Dr(3))
			End If			

			If Dr.IsDBNull(4) Then
				NewRow.Bujur = Nothing
			Else
				NewRow.Bujur =  CDbl(Dr(4))
			End If			

			NewRow.Catatan = IIf(Dr.IsDBNull(5), Nothing, Dr(5))			

			NewRow.CB = IIf(Dr.IsDBNull(6), Nothing, Dr(6))			

			NewRow.CO = IIf(Dr.IsDBNull(7), Nothing, Dr(7))			

			NewRow.MB = IIf(Dr.IsDBNull(8), Nothing, Dr(8))			

			NewRow.MO = IIf(Dr.IsDBNull(9), Nothing, Dr(9))			

            ' An exception partway through the loop leaves the rows read so far in Rows, since the
            ' list was cleared before reading.
            Rows.Add(NewRow)
        Loop		

		If Rows.Count > 0 Then
			Return True
		Else
			Return False
		End If

    End Function
	
	#End Region

End Class
