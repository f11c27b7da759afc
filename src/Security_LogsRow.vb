''' <summary>
''' Holds one log entry (a time, a user id and the log text) in private fields, with an IsNull flag
''' for each value, and exposes the values as an object array in column order for database use.
''' </summary>
Public Class Security_LogsRow
    Private _Id As Integer = 0
    ''' <summary>
    ''' LogTime starts with no value, so LogTimeIsNull is True until a date is assigned.
    ''' </summary>
    Private _LogTime As Nullable(Of Date) = Nothing
    Private _IdUser As String = Nothing
    Private _Logs As String = Nothing

    Public Property Id As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property

    Public ReadOnly Property IdIsNull As Boolean
        Get
            Return IIf(CObj(Id) Is Nothing, True, False)
        End Get
    End Property

    Public Property LogTime As Nullable(Of Date)
        Get
            Return _LogTime
        End Get
        Set(value As Nullable(Of Date))
            _LogTime = value
        End Set
    End Property

    Public ReadOnly Property LogTimeIsNull As Boolean
        Get
            ' A Nullable compared with Is Nothing is true exactly when it has no value, so
            ' explicitly assigning Nothing also counts as null.
            Return IIf(LogTime Is Nothing, True, False)
        End Get
    End Property

    Public Property IdUser As String
        Get
            Return _IdUser
        End Get
        Set(value As String)
            _IdUser = value
        End Set
    End Property

    Public ReadOnly Property IdUserIsNull As Boolean
        Get
            Return IIf(IdUser Is Nothing, True, False)
        End Get
    End Property

    Public Property Logs As String
        Get
            Return _Logs
        End Get
        Set(value As String)
            _Logs = value
        End Set
    End Property

    Public ReadOnly Property LogsIsNull As Boolean
        Get
            Return IIf(Logs Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Builds a new array on each read, with missing values replaced by DBNull.Value; for example,
    ''' a row with only Logs set yields {Nothing, DBNull.Value, DBNull.Value, "text"}.
    ''' </summary>
    Public ReadOnly Property RowArray As Object()
        Get
            ' The first slot is always Nothing, whatever Id holds.
            Return {
                Nothing,
                IIf(LogTime Is Nothing, DBNull.Value, LogTime),
                IIf(IdUser Is Nothing, DBNull.Value, IdUser),
                IIf(Logs Is Nothing, DBNull.Value, Logs)
            }
        End Get
    End Property
End Class
