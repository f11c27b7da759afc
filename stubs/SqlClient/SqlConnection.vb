' Stand-in for SQL Server's client (System.Data.SqlClient): SQL Server can't be had here, so these types are
' backed by SQLite through Mono.Data.Sqlite. SqlConnection opens the SQLite file named by the connection
' string's Data Source.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    Public Class SqlConnection
        Implements IDisposable

        Friend Inner As SqliteConnection
        Private FConnectionString As String

        Shared Sub New()
            SqlDialect.Register()
        End Sub

        Public Sub New(ByVal pConnectionString As String)
            ConnectionString = pConnectionString
        End Sub

        Public Property ConnectionString As String
            Get
                Return FConnectionString
            End Get
            Set(value As String)
                FConnectionString = value
                ' Enlist=False: never join an ambient System.Transactions transaction (Mono leaves stray ones behind).
                Inner = New SqliteConnection(If(value, "").TrimEnd(";"c) & ";Enlist=False")
            End Set
        End Property

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

End Namespace
