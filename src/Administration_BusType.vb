Imports System.Data.SqlClient

''' <summary>
''' Bus types (KodeTipeBus, NamaTipeBus). The services only construct this class and call nothing on it, so it
''' carries just the connection settings and the two constructors.
''' </summary>
Public Class Administration_BusType

    Public ConnectionString As String = ""
    Public CommandBehaviour As CommandBehavior = CommandBehavior.CloseConnection
    Public LastExecutionResult As ExecutionResult = New ExecutionResult
    Private SqlTransObj As SqlTrans

    Public Sub New(pConnectionString As String)
        ConnectionString = pConnectionString
    End Sub

    Public Sub New(ByRef pSqlTransaction As SqlTrans)
        SqlTransObj = pSqlTransaction
    End Sub

End Class
