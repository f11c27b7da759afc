' Helpers for running SQL: fnRPT_SPPV2_Create returns the create procedure's result set through
' mdlConnection, and ExecQuery runs a statement that returns no rows against the DBReports
' connection.
Imports RensaTix.ClsCore
Partial Module CoreSP

#Region "Function"

    Function fnRPT_SPPV2_Create(ByVal pstrNo As String) As DataTable
        Dim sSQL As String = ""

        sSQL = ""
        sSQL = "EXEC [RPT_SPPV2_Create_Main_v2] '" & pstrNo.Replace("'", "''") & "'"

        Dim dtData = mdlConnection.GetDataTable(sSQL)

        fnRPT_SPPV2_Create = dtData
    End Function


    Sub ExecQuery(ByVal psSQL As String)
        Dim gConStr As String = System.Configuration.ConfigurationManager.ConnectionStrings("DBReports").ConnectionString
        Dim lcconnstr = gConStr
        Dim Conn As New SqlClient.SqlConnection(lcconnstr)
        Dim cmd As New SqlClient.SqlCommand


        cmd.Connection = Conn
        ' CommandTimeout is in seconds, so 900000 allows about 250 hours.
        cmd.CommandTimeout = 900000
        cmd.CommandText = psSQL
        Try
            Conn.Open()
            cmd.ExecuteNonQuery()
        Finally
            Conn.Close()
            cmd.Dispose()
        End Try
    End Sub

#End Region


End Module
