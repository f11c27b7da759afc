' Stand-in for SQL Server's client (System.Data.SqlClient): SQL Server can't be had here, so these types are
' backed by SQLite through Mono.Data.Sqlite. SqlTransaction wraps a SQLite transaction on the connection.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    Public Class SqlTransaction
        Implements IDisposable

        Friend Inner As SqliteTransaction
        Public ReadOnly Property Connection As SqlConnection

        Friend Sub New(ByVal pConnection As SqlConnection, ByVal pInner As SqliteTransaction)
            Connection = pConnection
            Inner = pInner
        End Sub

        Public Sub Commit()
            Inner.Commit()
        End Sub

        Public Sub Rollback()
            Inner.Rollback()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

End Namespace
