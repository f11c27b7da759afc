Imports System.Data.SqlClient

''' <summary>
''' An open connection, its transaction and a command bound to both, handed to a data-access class
''' so that several calls share one transaction.
''' </summary>
Public Class SqlTrans
    Public SqlCon As SqlConnection
    Public SqlTrn As SqlTransaction
    Public SqlCmd As SqlCommand
End Class
