''' <summary>
''' One row of Security_WebUser. Every field starts as Nothing; each IsNull property is True only while its value is Nothing.
''' </summary>
Public Class Security_WebUserRow

    Private _UserId As String = Nothing
    Public Property UserId() As String
        Get
            Return _UserId
        End Get
        Set(ByVal value As String)
            _UserId = value
        End Set
    End Property
    ''' <summary>
    ''' IIf evaluates both branches and returns Object, so the Boolean comes from an implicit
    ''' conversion; every IsNull property in this class works the same way. An empty string is not
    ''' Nothing, so an empty UserId reports False here.
    ''' </summary>
    Public ReadOnly Property UserIdIsNull() As Boolean
        Get
            Return IIf(Me.UserId Is Nothing, True, False)
        End Get
    End Property

    Private _Password As String = Nothing
    ''' <summary>
    ''' Service methods compare this value with the caller's Authentication only after every _Tambah
    ''' and _Spasi is removed from both strings. Two values that differ only in those characters
    ''' therefore count as equal.
    ''' </summary>
    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property
    Public ReadOnly Property PasswordIsNull() As Boolean
        Get
            Return IIf(Me.Password Is Nothing, True, False)
        End Get
    End Property

    Private _UserFullName As String = Nothing
    Public Property UserFullName() As String
        Get
            Return _UserFullName
        End Get
        Set(ByVal value As String)
            _UserFullName = value
        End Set
    End Property
    Public ReadOnly Property UserFullNameIsNull() As Boolean
        Get
            Return IIf(Me.UserFullName Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' The service treats this value as the caller's agent code. It filters and owns B2B customers,
    ''' prefixes new customer codes, selects the agent's special discount, and feeds the pickup,
    ''' destination and trip queries.
    ''' </summary>
    Private _EmployeeCode As String = Nothing
    Public Property EmployeeCode() As String
        Get
            Return _EmployeeCode
        End Get
        Set(ByVal value As String)
            _EmployeeCode = value
        End Set
    End Property
    Public ReadOnly Property EmployeeCodeIsNull() As Boolean
        Get
            Return IIf(Me.EmployeeCode Is Nothing, True, False)
        End Get
    End Property

    Private _UserProfileId As String = Nothing
    Public Property UserProfileId() As String
        Get
            Return _UserProfileId
        End Get
        Set(ByVal value As String)
            _UserProfileId = value
        End Set
    End Property
    Public ReadOnly Property UserProfileIdIsNull() As Boolean
        Get
            Return IIf(Me.UserProfileId Is Nothing, True, False)
        End Get
    End Property

    Private _BranchCode As String = Nothing
    Public Property BranchCode() As String
        Get
            Return _BranchCode
        End Get
        Set(ByVal value As String)
            _BranchCode = value
        End Set
    End Property
    Public ReadOnly Property BranchCodeIsNull() As Boolean
        Get
            Return IIf(Me.BranchCode Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This status is stored as text, not Boolean. The service's login checks admit a user only
    ''' when this field equals _No and Active equals _Yes.
    ''' </summary>
    Private _Suspended As String = Nothing
    Public Property Suspended() As String
        Get
            Return _Suspended
        End Get
        Set(ByVal value As String)
            _Suspended = value
        End Set
    End Property
    Public ReadOnly Property SuspendedIsNull() As Boolean
        Get
            Return IIf(Me.Suspended Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Active is checked together with Suspended. A user who is not suspended but whose Active
    ''' value differs from _Yes is still refused.
    ''' </summary>
    Private _Active As String = Nothing
    Public Property Active() As String
        Get
            Return _Active
        End Get
        Set(ByVal value As String)
            _Active = value
        End Set
    End Property
    Public ReadOnly Property ActiveIsNull() As Boolean
        Get
            Return IIf(Me.Active Is Nothing, True, False)
        End Get
    End Property

    Private _CB As String = Nothing
    Public Property CB() As String
        Get
            Return _CB
        End Get
        Set(ByVal value As String)
            _CB = value
        End Set
    End Property
    Public ReadOnly Property CBIsNull() As Boolean
        Get
            Return IIf(Me.CB Is Nothing, True, False)
        End Get
    End Property

    Private _CO As System.Nullable(Of DateTime) = Nothing
    Public Property CO() As System.Nullable(Of DateTime)
        Get
            Return _CO
        End Get
        Set(ByVal value As System.Nullable(Of DateTime))
            _CO = value
        End Set
    End Property
    ''' <summary>
    ''' For a Nullable(Of DateTime), Is Nothing tests HasValue, so this is True only while no date
    ''' has been assigned. MOIsNull below behaves the same way.
    ''' </summary>
    Public ReadOnly Property COIsNull() As Boolean
        Get
            Return IIf(Me.CO Is Nothing, True, False)
        End Get
    End Property

    Private _MB As String = Nothing
    Public Property MB() As String
        Get
            Return _MB
        End Get
        Set(ByVal value As String)
            _MB = value
        End Set
    End Property
    Public ReadOnly Property MBIsNull() As Boolean
        Get
            Return IIf(Me.MB Is Nothing, True, False)
        End Get
    End Property

    Private _MO As System.Nullable(Of DateTime) = Nothing
    Public Property MO() As System.Nullable(Of DateTime)
        Get
            Return _MO
        End Get
        Set(ByVal value As System.Nullable(Of DateTime))
            _MO = value
        End Set
    End Property
    Public ReadOnly Property MOIsNull() As Boolean
        Get
            Return IIf(Me.MO Is Nothing, True, False)
        End Get
    End Property

End Class
