' Stand-in for SQL Server's client (System.Data.SqlClient): SQL Server can't be had here, so these types are
' backed by SQLite through Mono.Data.Sqlite. SqlTransaction carries a SQLite transaction for SqlBulkCopy.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    Public Class SqlTransaction
        Friend Inner As SqliteTransaction
    End Class

End Namespace
