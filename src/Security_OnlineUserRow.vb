''' <summary>
''' Account record for one online user. Each value has a matching IsNull check, and RowArray gives
''' all values in a fixed order for database writes. A new instance reports every value as empty
''' except CurrentFailedLoginAttempt.
''' </summary>
Public Class Security_OnlineUserRow

	Private _UserId As String = Nothing
    Private _Password As String = Nothing
    Private _Email As String = Nothing
    Private _HP As String = Nothing
    Private _UserFullName As String = Nothing
    Private _Birthdate As Nullable(Of DateTime) = Nothing
    Private _IDNumber As String = Nothing
    Private _Biometric As String = Nothing
    Private _ForgotPassword As String = Nothing
    Private _ForgotPasswordToken As String = Nothing
    Private _Suspended As String = Nothing
    Private _Active As String = Nothing
    Private _LastLogin As Nullable(Of DateTime) = Nothing
    ''' <summary>
    ''' An Integer cannot hold Nothing, so this starts at 0, not empty.
    ''' </summary>
    Private _CurrentFailedLoginAttempt As Integer = Nothing
    Private _CB As String = Nothing
    Private _CO As Nullable(Of DateTime) = Nothing
    Private _MB As String = Nothing
    Private _MO As Nullable(Of DateTime) = Nothing

    Public Property UserId() As String
        Get
            Return _UserId
        End Get
        Set(ByVal value As String)
            _UserId = value
        End Set
    End Property

	Public ReadOnly Property UserIdIsNull() As Boolean
        Get
            ' IIf returns Object, and the Boolean result depends on conversion with Option Strict
            ' Off. The same holds for each IsNull check below.
            Return IIf(UserId Is Nothing, True, False)
        End Get
    End Property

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
            Return IIf(Password Is Nothing, True, False)
        End Get
    End Property

    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property

	Public ReadOnly Property EmailIsNull() As Boolean
        Get
            Return IIf(Email Is Nothing, True, False)
        End Get
    End Property

    Public Property HP() As String
        Get
            Return _HP
        End Get
        Set(ByVal value As String)
            _HP = value
        End Set
    End Property

	Public ReadOnly Property HPIsNull() As Boolean
        Get
            Return IIf(HP Is Nothing, True, False)
        End Get
    End Property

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
            Return IIf(UserFullName Is Nothing, True, False)
        End Get
    End Property

    Public Property Birthdate() As Nullable(Of DateTime)
        Get
            Return _Birthdate
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            _Birthdate = value
        End Set
    End Property

	Public ReadOnly Property BirthdateIsNull() As Boolean
        Get
            ' For a Nullable(Of DateTime), Is Nothing is True only when no value is set.
            Return IIf(Birthdate Is Nothing, True, False)
        End Get
    End Property

    Public Property IDNumber() As String
        Get
            Return _IDNumber
        End Get
        Set(ByVal value As String)
            _IDNumber = value
        End Set
    End Property

	Public ReadOnly Property IDNumberIsNull() As Boolean
        Get
            Return IIf(IDNumber Is Nothing, True, False)
        End Get
    End Property

    Public Property Biometric() As String
        Get
            Return _Biometric
        End Get
        Set(ByVal value As String)
            _Biometric = value
        End Set
    End Property

	Public ReadOnly Property BiometricIsNull() As Boolean
        Get
            Return IIf(Biometric Is Nothing, True, False)
        End Get
    End Property

    Public Property ForgotPassword() As String
        Get
            Return _ForgotPassword
        End Get
        Set(ByVal value As String)
            _ForgotPassword = value
        End Set
    End Property

	Public ReadOnly Property ForgotPasswordIsNull() As Boolean
        Get
            Return IIf(ForgotPassword Is Nothing, True, False)
        End Get
    End Property

    Public Property ForgotPasswordToken() As String
        Get
            Return _ForgotPasswordToken
        End Get
        Set(ByVal value As String)
            _ForgotPasswordToken = value
        End Set
    End Property

	Public ReadOnly Property ForgotPasswordTokenIsNull() As Boolean
        Get
            Return IIf(ForgotPasswordToken Is Nothing, True, False)
        End Get
    End Property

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
            Return IIf(Suspended Is Nothing, True, False)
        End Get
    End Property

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
            Return IIf(Active Is Nothing, True, False)
        End Get
    End Property

    Public Property LastLogin() As Nullable(Of DateTime)
        Get
            Return _LastLogin
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            _LastLogin = value
        End Set
    End Property

	Public ReadOnly Property LastLoginIsNull() As Boolean
        Get
            Return IIf(LastLogin Is Nothing, True, False)
        End Get
    End Property

    Public Property CurrentFailedLoginAttempt() As Integer
        Get
            Return _CurrentFailedLoginAttempt
        End Get
        Set(ByVal value As Integer)
            _CurrentFailedLoginAttempt = value
        End Set
    End Property

	Public ReadOnly Property CurrentFailedLoginAttemptIsNull() As Boolean
        Get
            ' Boxing an Integer never gives Nothing, so this check is always False. A row that was
            ' never given a count reports 0 as a real value.
            Return IIf(CObj(CurrentFailedLoginAttempt) Is Nothing, True, False)
        End Get
    End Property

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
            Return IIf(CB Is Nothing, True, False)
        End Get
    End Property

    Public Property CO() As Nullable(Of DateTime)
        Get
            Return _CO
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            _CO = value
        End Set
    End Property

	Public ReadOnly Property COIsNull() As Boolean
        Get
            Return IIf(CO Is Nothing, True, False)
        End Get
    End Property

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
            Return IIf(MB Is Nothing, True, False)
        End Get
    End Property

    Public Property MO() As Nullable(Of DateTime)
        Get
            Return _MO
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            _MO = value
        End Set
    End Property

	Public ReadOnly Property MOIsNull() As Boolean
        Get
            Return IIf(MO Is Nothing, True, False)
        End Get
    End Property

	''' <summary>
	''' The position of each value is the column order expected by the writer, so adding, removing
	''' or reordering fields shifts every later column. The order is UserId, Password, Email, HP,
	''' UserFullName, Birthdate, IDNumber, Biometric, ForgotPassword, ForgotPasswordToken,
	''' Suspended, Active, LastLogin, CurrentFailedLoginAttempt, CB, CO, MB, MO, which is 18
	''' entries.
	''' </summary>
	Public ReadOnly Property RowArray() As Object()
		Get
			' UserId, Password, UserFullName, ForgotPassword, Suspended, Active, CB and CO are
			' placed as they stand, so an unset one goes in as Nothing rather than DBNull.Value.
			' The other fields are swapped for DBNull.Value when empty. IIf evaluates both
			' branches, so every CType runs even for empty fields. The CurrentFailedLoginAttempt
			' test never picks DBNull.Value, so its entry is always the boxed Integer, for example
			' 0.
			Return New Object() {UserId, Password, IIf(Email Is Nothing, DBNull.Value, CType(Email, Object)), IIf(HP Is Nothing, DBNull.Value, CType(HP, Object)), UserFullName, IIf(Birthdate Is Nothing, DBNull.Value, CType(Birthdate, Object)), IIf(IDNumber Is Nothing, DBNull.Value, CType(IDNumber, Object)), IIf(Biometric Is Nothing, DBNull.Value, CType(Biometric, Object)), ForgotPassword, IIf(ForgotPasswordToken Is Nothing, DBNull.Value, CType(ForgotPasswordToken, Object)), Suspended, Active, IIf(LastLogin Is Nothing, DBNull.Value, CType(LastLogin, Object)), IIf(CObj(CurrentFailedLoginAttempt) Is Nothing, DBNull.Value, CType(CurrentFailedLoginAttempt, Object)), CB, CO, IIf(MB Is Nothing, DBNull.Value, CType(MB, Object)), IIf(MO Is Nothing, DBNull.Value, CType(MO, Object))}
		End Get
	End Property
End Class
