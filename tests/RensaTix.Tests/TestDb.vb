Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh SQLite file made from db/schema.sql, set as the services' connection string, with the
''' rows a test puts in. A signed-in user: UserId "u1", Authentication TestDb.Auth, Code TestDb.Code.
''' </summary>
Public Class TestDb
    Implements IDisposable

    ''' <summary>
    ''' Stored as the Password of user u1, so requests pass this exact text as Authentication.
    ''' </summary>
    Public Const Auth As String = "hash+of pw"
    Public Shared ReadOnly Property Code As String
        Get
            Return CommonCode._ApiKey
        End Get
    End Property

    ''' <summary>
    ''' Temp file holding this test's SQLite database.
    ''' </summary>
    Public ReadOnly File As String
    ''' <summary>
    ''' Unique temp folder, deleted with its contents on Dispose.
    ''' </summary>
    Public ReadOnly Folder As String

    Public Sub New(Optional employeeCode As String = "AG01", Optional profile As String = "AGEN")
        File = IO.Path.GetTempFileName()
        Folder = IO.Path.Combine(IO.Path.GetTempPath(), "rtx" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Folder)
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test binaries' folder until a parent folder holds db/schema.sql.
        While Not IO.File.Exists(IO.Path.Combine(dir, "db", "schema.sql"))
            dir = IO.Path.GetDirectoryName(dir.TrimEnd(IO.Path.DirectorySeparatorChar))
        End While
        Exec(IO.File.ReadAllText(IO.Path.Combine(dir, "db", "schema.sql")))
        ' Common.ConnectionString is shared, so each TestDb points every Service1 at its own file;
        ' parallel tests would overwrite it, which is why the assembly turns parallelization off.
        Common.ConnectionString = "Data Source=" & File
        ' Creates user u1 as active and not suspended, with EmployeeCode defaulting to agent AG01.
        Exec("INSERT INTO Security_WebUser (UserId, Password, EmployeeCode, UserProfileId, Suspended, Active) VALUES (@p0, @p1, @p2, @p3, 'No', 'Yes')", "u1", Auth, employeeCode, profile)
    End Sub

    Public Sub Exec(sql As String, ParamArray values() As Object)
        Run(sql, values, Function(cmd) cmd.ExecuteNonQuery())
    End Sub

    Public Function Scalar(sql As String, ParamArray values() As Object) As Object
        Return Run(sql, values, Function(cmd) cmd.ExecuteScalar())
    End Function

    ' The values go in as @p0, @p1, ..; dates as the stand-in stores them.
    Private Function Run(sql As String, values() As Object, execute As Func(Of SqliteCommand, Object)) As Object
        ' Each call opens and closes its own connection, so nothing stays open between a test's
        ' writes and the service's reads.
        Using cn As New SqliteConnection("Data Source=" & File)
            cn.Open()
            Using cmd As SqliteCommand = cn.CreateCommand()
                cmd.CommandText = sql
                For i As Integer = 0 To values.Length - 1
                    ' Dates bind as yyyy-MM-dd HH:mm:ss text, the same shape as the literal CO
                    ' values in the seed SQL; other values bind unchanged.
                    cmd.Parameters.AddWithValue("@p" & i, If(TypeOf values(i) Is Date, CDate(values(i)).ToString("yyyy-MM-dd HH:mm:ss"), values(i)))
                Next
                Return execute(cmd)
            End Using
        End Using
    End Function

    Public Sub Config(key As String, value As String)
        Exec("INSERT OR REPLACE INTO Security_AppConfig (ConfigKey, ConfigValue) VALUES (@p0, @p1)", key, value)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Cleanup errors are swallowed so that a file still in use cannot fail a test that
            ' passed.
            IO.File.Delete(File)
            IO.Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class
