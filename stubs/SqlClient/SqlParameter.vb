' Stand-in for SQL Server's client (System.Data.SqlClient): SQL Server can't be had here, so these types are
' backed by SQLite through Mono.Data.Sqlite. Parameters are bound by name when the command runs.

Namespace Global.System.Data.SqlClient

    Public Class SqlParameter
        Friend ParameterName As String
        Friend SqlDbType As SqlDbType
        Public Property Value As Object

        Friend Sub New(ByVal pName As String, ByVal pType As SqlDbType)
            ParameterName = If(pName.StartsWith("@"), pName, "@" & pName)
            SqlDbType = pType
        End Sub
    End Class

    Public Class SqlParameterCollection
        Friend Items As New List(Of SqlParameter)

        Public Function Add(ByVal pName As String, ByVal pType As SqlDbType) As SqlParameter
            Dim P As New SqlParameter(pName, pType)
            Items.Add(P)
            Return P
        End Function

        Default Public ReadOnly Property Item(ByVal i As Integer) As SqlParameter
            Get
                Return Items(i)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Sub Clear()
            Items.Clear()
        End Sub
    End Class

End Namespace
