' Holds one request record (an API key, a request time and a counter) and turns it into an object
' array for a row. In that array, an unset key or time becomes DBNull.Value.
Imports Microsoft.VisualBasic

Public Class Security_Api_Commercial_RequestRow
    ''' <summary>
    ''' Integer fields set to Nothing start at 0, because Nothing for a value type is its default.
    ''' </summary>
    Private _Id As Integer = Nothing
    Private _ApiKey As String = Nothing
    ''' <summary>
    ''' Nullable, so an unset time can be told apart from a set one.
    ''' </summary>
    Private _RequestDateTime As Date? = Nothing
    Private _Counter As Integer = Nothing

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property
    Public ReadOnly Property IdIsNull() As Boolean
        Get
            Return Iif(CObj(Me.Id) Is Nothing, True, False)
        End Get
    End Property
    Public Property ApiKey() As String
        Get
            Return _ApiKey
        End Get
        Set(ByVal value As String)
            _ApiKey = value
        End Set
    End Property
    Public ReadOnly Property ApiKeyIsNull() As Boolean
        Get
            Return Iif(Me.ApiKey Is Nothing, True, False)
        End Get
    End Property
    Public Property RequestDateTime() As Date?
        Get
            Return _RequestDateTime
        End Get
        Set(ByVal value As Date?)
            _RequestDateTime = value
        End Set
    End Property
    Public ReadOnly Property RequestDateTimeIsNull() As Boolean
        Get
            ' For a Nullable Date, Is Nothing is true when it holds no value.
            Return Iif(Me.RequestDateTime Is Nothing, True, False)
        End Get
    End Property
    Public Property Counter() As Integer
        Get
            Return _Counter
        End Get
        Set(ByVal value As Integer)
            _Counter = value
        End Set
    End Property
    Public ReadOnly Property CounterIsNull() As Boolean
        Get
            Return Iif(CObj(Me.Counter) Is Nothing, True, False)
        End Get
    End Property
    Public ReadOnly Property RowArray() As Object()
        Get
            ' The first slot is always Nothing, so Id never enters the row. IIf evaluates both
            ' branches before choosing. A boxed Integer is never Nothing, so Counter always goes
            ' in as its number, which is 0 if it was never set.
            Return New Object() {Nothing, Iif(Me.ApiKey Is Nothing, DBNull.Value, Me.ApiKey), Iif(Me.RequestDateTime Is Nothing, DBNull.Value, Me.RequestDateTime), Iif(CObj(Me.Counter) Is Nothing, DBNull.Value, Me.Counter)}
        End Get
    End Property
End Class
