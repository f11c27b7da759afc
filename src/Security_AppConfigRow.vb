''' <summary>
''' Holds one configuration entry as three strings (a key, a value and an available value), each
''' with a flag telling whether it is Nothing, and packs them into an object array in that order,
''' with DBNull.Value in place of a missing value or available value.
''' </summary>
Public Class Security_AppConfigRow
    Private _ConfigKey As String
    Private _ConfigValue As String
    Private _AvailableValue As String

    ''' <summary>
    ''' All three fields start as Nothing, so each IsNull flag reads True until its setter runs.
    ''' </summary>
    Public Sub New()
        _ConfigKey = Nothing
        _ConfigValue = Nothing
        _AvailableValue = Nothing
    End Sub

    Public Property ConfigKey() As String
        Get
            Return _ConfigKey
        End Get
        Set(ByVal value As String)
            _ConfigKey = value
        End Set
    End Property

    Public ReadOnly Property ConfigKeyIsNull() As Boolean
        Get
            ' IIf returns Object, which is converted to Boolean here.
            Return IIf(ConfigKey Is Nothing, True, False)
        End Get
    End Property

    Public Property ConfigValue() As String
        Get
            Return _ConfigValue
        End Get
        Set(ByVal value As String)
            _ConfigValue = value
        End Set
    End Property

    Public ReadOnly Property ConfigValueIsNull() As Boolean
        Get
            Return IIf(ConfigValue Is Nothing, True, False)
        End Get
    End Property

    Public Property AvailableValue() As String
        Get
            Return _AvailableValue
        End Get
        Set(ByVal value As String)
            _AvailableValue = value
        End Set
    End Property

    Public ReadOnly Property AvailableValueIsNull() As Boolean
        Get
            Return IIf(AvailableValue Is Nothing, True, False)
        End Get
    End Property

    Public ReadOnly Property RowArray() As Object()
        Get
            ' Only the value and available value get DBNull.Value, so a Nothing key stays Nothing;
            ' with key "A" and nothing else set the result is {"A", DBNull.Value, DBNull.Value}.
            Return New Object() {ConfigKey, IIf(ConfigValue Is Nothing, DBNull.Value, ConfigValue), IIf(AvailableValue Is Nothing, DBNull.Value, AvailableValue)}
        End Get
    End Property
End Class
