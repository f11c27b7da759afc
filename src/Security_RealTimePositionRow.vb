''' <summary>
''' Holds one position record as plain fields: a user id, a timestamp, latitude and longitude as
''' text, and a second nullable date, CO, each paired with a null check. RowArray turns these values
''' into an object array in which every missing value becomes DBNull.Value, the marker ADO.NET uses
''' for database nulls.
''' </summary>
Public Class Security_RealTimePositionRow
    Private _Id As Integer = 0
    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal Value As Integer)
            Me._Id = Value
        End Set
    End Property
    Public ReadOnly Property IdIsNull() As Boolean
        Get
            ' Id is an Integer, so boxing it never yields Nothing, and this returns False for
            ' every instance, including the default 0.
            Return IIf(CObj(Me.Id) Is Nothing, True, False)
        End Get
    End Property

    Private _UserId As String = Nothing
    Public Property UserId() As String
        Get
            Return Me._UserId
        End Get
        Set(ByVal Value As String)
            Me._UserId = Value
        End Set
    End Property
    Public ReadOnly Property UserIdIsNull() As Boolean
        Get
            Return IIf(Me.UserId Is Nothing, True, False)
        End Get
    End Property

    Private _RealTimeDateTime As Nullable(Of DateTime) = Nothing
    Public Property RealTimeDateTime() As Nullable(Of DateTime)
        Get
            Return Me._RealTimeDateTime
        End Get
        Set(ByVal Value As Nullable(Of DateTime))
            Me._RealTimeDateTime = Value
        End Set
    End Property
    Public ReadOnly Property RealTimeDateTimeIsNull() As Boolean
        Get
            ' A Nullable with no value compares as Nothing, so this stays True until a DateTime is
            ' assigned.
            Return IIf(Me.RealTimeDateTime Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Coordinates are kept as the text that was set, with no parsing or range check.
    ''' </summary>
    Private _Latitude As String = Nothing
    Public Property Latitude() As String
        Get
            Return Me._Latitude
        End Get
        Set(ByVal Value As String)
            Me._Latitude = Value
        End Set
    End Property
    Public ReadOnly Property LatitudeIsNull() As Boolean
        Get
            Return IIf(Me.Latitude Is Nothing, True, False)
        End Get
    End Property

    Private _Longitude As String = Nothing
    Public Property Longitude() As String
        Get
            Return Me._Longitude
        End Get
        Set(ByVal Value As String)
            Me._Longitude = Value
        End Set
    End Property
    Public ReadOnly Property LongitudeIsNull() As Boolean
        Get
            Return IIf(Me.Longitude Is Nothing, True, False)
        End Get
    End Property

    Private _CO As Nullable(Of DateTime) = Nothing
    Public Property CO() As Nullable(Of DateTime)
        Get
            Return Me._CO
        End Get
        Set(ByVal Value As Nullable(Of DateTime))
            Me._CO = Value
        End Set
    End Property
    Public ReadOnly Property COIsNull() As Boolean
        Get
            Return IIf(Me.CO Is Nothing, True, False)
        End Get
    End Property

    Public ReadOnly Property RowArray() As Object()
        Get
            ' Slot 0 is always Nothing, and Id is never copied into the array. The other five
            ' slots follow the declaration order, and a missing value becomes DBNull.Value; for
            ' example, a Latitude of Nothing puts DBNull.Value at index 3. IIf evaluates both
            ' branches, but CType of a null reference just gives Nothing.
            Return New Object() {Nothing _
       , IIf(Me.UserId Is Nothing, DBNull.Value, CType(Me.UserId, Object)) _
       , IIf(Me.RealTimeDateTime Is Nothing, DBNull.Value, CType(Me.RealTimeDateTime, Object)) _
       , IIf(Me.Latitude Is Nothing, DBNull.Value, CType(Me.Latitude, Object)) _
       , IIf(Me.Longitude Is Nothing, DBNull.Value, CType(Me.Longitude, Object)) _
       , IIf(Me.CO Is Nothing, DBNull.Value, CType(Me.CO, Object)) _
       }
        End Get
    End Property

End Class
