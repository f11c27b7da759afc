' Stand-in for SQL Server's client (System.Data.SqlClient): SQL Server can't be had here, so these types are
' backed by SQLite through Mono.Data.Sqlite. SqlDataReader reads the first result set of a batch, which the
' command has already fetched (typed by the columns' declared types) before running the rest of the batch.

Namespace Global.System.Data.SqlClient

    Public Class SqlDataReader
        Implements IDisposable

        Friend Names As New List(Of String)
        Friend Rows As New List(Of Object())
        Private Position As Integer = -1
        Private CloseWith As SqlConnection

        Friend Sub New(ByVal pCloseWith As SqlConnection)
            CloseWith = pCloseWith
        End Sub

        Public Function Read() As Boolean
            If Position < Rows.Count Then Position += 1
            Return Position < Rows.Count
        End Function

        Private ReadOnly Property Current As Object()
            Get
                If Position < 0 OrElse Position >= Rows.Count Then Throw New InvalidOperationException("Invalid attempt to read when no data is present.")
                Return Rows(Position)
            End Get
        End Property

        Public ReadOnly Property HasRows As Boolean
            Get
                Return Rows.Count > 0
            End Get
        End Property

        Public Function IsDBNull(ByVal i As Integer) As Boolean
            Return TypeOf Current(i) Is DBNull
        End Function

        Default Public ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                Return Current(i)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal pName As String) As Object
            Get
                Dim i As Integer = Names.FindIndex(Function(N) String.Compare(N, pName, True) = 0)
                If i < 0 Then Throw New IndexOutOfRangeException(pName)
                Return Current(i)
            End Get
        End Property

        Public Sub Close()
            Position = Rows.Count
            If CloseWith IsNot Nothing Then CloseWith.Close()
            CloseWith = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace
