''' <summary>
''' Holds one row of mobile user device values, each with a plain getter and setter and a matching
''' IsNull flag. RowArray packs all eight values into an object array in a fixed order. Every value
''' except UserId that is Nothing becomes DBNull.Value, so the array can go where database nulls are
''' expected.
''' </summary>
Public Class Security_MobileUserRow
    Private _UserId As String
    Private _DeviceId As String
    Private _DeviceName As String
    Private _LastStatus As String
    Private _CB As String
    Private _CO As Nullable(Of DateTime)
    Private _MB As String
    Private _MO As Nullable(Of DateTime)

    Public Property UserId As String
        Set(ByVal value As String)
            Me._UserId = value
        End Set
        Get
            Return Me._UserId
        End Get
    End Property
    Public ReadOnly Property UserIdIsNull() As Boolean
        Get
            ' IIf returns Object, which is converted back to Boolean, so this is the same as
            ' UserId Is Nothing; an empty string is not Nothing and reports False.
            Return IIf(UserId Is Nothing, True, False)
        End Get
    End Property
    Public Property DeviceId As String
        Set(ByVal value As String)
            Me._DeviceId = value
        End Set
        Get
            Return Me._DeviceId
        End Get
    End Property
    Public ReadOnly Property DeviceIdIsNull() As Boolean
        Get
            Return IIf(DeviceId Is Nothing, True, False)
        End Get
    End Property
    Public Property DeviceName As String
        Set(ByVal value As String)
            Me._DeviceName = value
        End Set
        Get
            Return Me._DeviceName
        End Get
    End Property
    Public ReadOnly Property DeviceNameIsNull() As Boolean
        Get
            Return IIf(DeviceName Is Nothing, True, False)
        End Get
    End Property
    Public Property LastStatus As String
        Set(ByVal value As String)
            Me._LastStatus = value
        End Set
        Get
            Return Me._LastStatus
        End Get
    End Property
    Public ReadOnly Property LastStatusIsNull() As Boolean
        Get
            Return IIf(LastStatus Is Nothing, True, False)
        End Get
    End Property
    Public Property CB As String
        Set(ByVal value As String)
            Me._CB = value
        End Set
        Get
            Return Me._CB
        End Get
    End Property
    Public ReadOnly Property CBIsNull() As Boolean
        Get
            Return IIf(CB Is Nothing, True, False)
        End Get
    End Property
    Public Property CO As Nullable(Of DateTime)
        Set(ByVal value As Nullable(Of DateTime))
            Me._CO = value
        End Set
        Get
            Return Me._CO
        End Get
    End Property
    Public ReadOnly Property COIsNull() As Boolean
        Get
            ' For a Nullable(Of DateTime), Is Nothing is true when no date has been set, so any
            ' assigned date, including DateTime.MinValue, reports False.
            Return IIf((CO Is Nothing), True, False)
        End Get
    End Property
    Public Property MB As String
        Set(ByVal value As String)
            Me._MB = value
        End Set
        Get
            Return Me._MB
        End Get
    End Property
    Public ReadOnly Property MBIsNull() As Boolean
        Get
            Return IIf(MB Is Nothing, True, False)
        End Get
    End Property
    Public Property MO As Nullable(Of DateTime)
        Set(ByVal value As Nullable(Of DateTime))
            Me._MO = value
        End Set
        Get
            Return Me._MO
        End Get
    End Property
    Public ReadOnly Property MOIsNull() As Boolean
        Get
            ' Same check as COIsNull: true only while MO holds no date.
            Return IIf((MO Is Nothing), True, False)
        End Get
    End Property

    Public ReadOnly Property RowArray() As Object()
        Get
            ' Positions are fixed, UserId at 0 through MO at 7, so callers that read by index
            ' depend on this order. UserId is the only entry not mapped, so a Nothing UserId stays
            ' Nothing at index 0. For example, a row with only UserId "u1" set yields "u1"
            ' followed by seven DBNull values.
            Return New Object() {
            UserId,
            IIf(DeviceId Is Nothing, System.DBNull.Value, DeviceId),
            IIf(DeviceName Is Nothing, System.DBNull.Value, DeviceName),
            IIf(LastStatus Is Nothing, System.DBNull.Value, LastStatus),
            IIf(CB Is Nothing, System.DBNull.Value, CB),
            IIf(CO Is Nothing, System.DBNull.Value, CO),
            IIf(MB Is Nothing, System.DBNull.Value, MB),
            IIf(MO Is Nothing, System.DBNull.Value, MO)
            }
        End Get
    End Property

End Class
