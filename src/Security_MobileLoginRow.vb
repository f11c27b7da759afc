''' <summary>
''' Holds one mobile login record (user and profile ids, login date and text coordinates) in
''' settable properties, each paired with an IsNull flag. RowArray turns the record into an ordered
''' object array, with Nothing values becoming DBNull.Value. The Id slot of that array is always
''' Nothing.
''' </summary>
Public Class Security_MobileLoginRow
    ''' <summary>
    ''' Defaults to 0 and, unlike the other fields, never holds Nothing.
    ''' </summary>
    Private _Id As Integer = 0
    Private _UserId As String = Nothing
    Private _UserProfileId As String = Nothing
    ''' <summary>
    ''' Nullable so that a missing date is Nothing, which both LoginDateIsNull and RowArray test
    ''' for.
    ''' </summary>
    Private _LoginDate As Nullable(Of Date) = Nothing
    ''' <summary>
    ''' Coordinates are kept as text; nothing here parses or range-checks them.
    ''' </summary>
    Private _Latitude As String = Nothing
    Private _Longitude As String = Nothing

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property
    Public ReadOnly Property IdIsNull() As Boolean
        Get
            Return IIf(CObj(Id) Is Nothing, True, False)
        End Get
    End Property
    Public Property UserId() As String
        Get
            Return _UserId
        End Get
        Set(value As String)
            _UserId = value
        End Set
    End Property
    Public ReadOnly Property UserIdIsNull() As Boolean
        Get
            Return IIf(UserId Is Nothing, True, False)
        End Get
    End Property
    Public Property UserProfileId() As String
        Get
            Return _UserProfileId
        End Get
        Set(value As String)
            _UserProfileId = value
        End Set
    End Property
    Public ReadOnly Property UserProfileIdIsNull() As Boolean
        Get
            Return IIf(UserProfileId Is Nothing, True, False)
        End Get
    End Property
    Public Property LoginDate() As Nullable(Of Date)
        Get
            Return _LoginDate
        End Get
        Set(value As Nullable(Of Date))
            _LoginDate = value
        End Set
    End Property
    Public ReadOnly Property LoginDateIsNull() As Boolean
        Get
            ' On a Nullable(Of Date), Is Nothing is true exactly when no date has been set.
            Return IIf(LoginDate Is Nothing, True, False)
        End Get
    End Property
    Public Property Latitude() As String
        Get
            Return _Latitude
        End Get
        Set(value As String)
            _Latitude = value
        End Set
    End Property
    Public ReadOnly Property LatitudeIsNull() As Boolean
        Get
            Return IIf(Latitude Is Nothing, True, False)
        End Get
    End Property
    Public Property Longitude() As String
        Get
            Return _Longitude
        End Get
        Set(value As String)
            _Longitude = value
        End Set
    End Property
    Public ReadOnly Property LongitudeIsNull() As Boolean
        Get
            Return IIf(Longitude Is Nothing, True, False)
        End Get
    End Property

    Public ReadOnly Property RowArray() As Object()
        Get
            ' Slots run Id, UserId, UserProfileId, LoginDate, Latitude, Longitude, and the Id
            ' property is never read. For example, with only UserId = "u1" set, the result is
            ' {Nothing, "u1", DBNull, DBNull, DBNull, DBNull}.
            Return New Object() {Nothing, 'Id
                                 IIf(UserId Is Nothing, DBNull.Value, UserId),
                                 IIf(UserProfileId Is Nothing, DBNull.Value, UserProfileId),
                                 IIf(LoginDate Is Nothing, DBNull.Value, LoginDate),
                                 IIf(Latitude Is Nothing, DBNull.Value, Latitude),
                                 IIf(Longitude Is Nothing, DBNull.Value, Longitude)}
        End Get
    End Property
End Class
