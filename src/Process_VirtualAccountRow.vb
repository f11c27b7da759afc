''' <summary>
''' Holds one record of six values (a code, a bank, a status, a company, an optional expiry date and
''' a booking code) and packs them into an object array in a fixed order. Each value has a get/set
''' property backed by a private field and a read-only flag that reports whether it is Nothing.
''' RowArray reads the properties at call time, so it reflects the latest values set. In that array,
''' the last three values are replaced by DBNull.Value when missing, while the first three stay
''' Nothing.
''' </summary>
Public Class Process_VirtualAccountRow
    ''' <summary>
    ''' Every field starts as Nothing, so a new row reports True from all six IsNull flags until
    ''' values are assigned.
    ''' </summary>
    Private _VACode As String = Nothing
    Private _Bank As String = Nothing
    Private _VAStatus As String = Nothing
    Private _VACompany As String = Nothing
    Private _ExpiredDate As Date? = Nothing
    Private _KodeBooking As String = Nothing

    Public Property VACode() As String
        Get
            Return _VACode
        End Get
        Set(ByVal value As String)
            _VACode = value
        End Set
    End Property
    ''' <summary>
    ''' Only Nothing counts as null here, so an empty string gives False.
    ''' </summary>
    Public ReadOnly Property VACodeIsNull() As Boolean
        Get
            Return IIf(VACode Is Nothing, True, False)
        End Get
    End Property
    Public Property Bank() As String
        Get
            Return _Bank
        End Get
        Set(ByVal value As String)
            _Bank = value
        End Set
    End Property
    Public ReadOnly Property BankIsNull() As Boolean
        Get
            Return IIf(Bank Is Nothing, True, False)
        End Get
    End Property
    Public Property VAStatus() As String
        Get
            Return _VAStatus
        End Get
        Set(ByVal value As String)
            _VAStatus = value
        End Set
    End Property
    Public ReadOnly Property VAStatusIsNull() As Boolean
        Get
            Return IIf(VAStatus Is Nothing, True, False)
        End Get
    End Property
    Public Property VACompany() As String
        Get
            Return _VACompany
        End Get
        Set(ByVal value As String)
            _VACompany = value
        End Set
    End Property
    Public ReadOnly Property VACompanyIsNull() As Boolean
        Get
            Return IIf(VACompany Is Nothing, True, False)
        End Get
    End Property
    Public Property ExpiredDate() As Date?
        Get
            Return _ExpiredDate
        End Get
        Set(ByVal value As Date?)
            _ExpiredDate = value
        End Set
    End Property
    Public ReadOnly Property ExpiredDateIsNull() As Boolean
        Get
            Return IIf(ExpiredDate Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeBooking() As String
        Get
            Return _KodeBooking
        End Get
        Set(ByVal value As String)
            _KodeBooking = value
        End Set
    End Property
    Public ReadOnly Property KodeBookingIsNull() As Boolean
        Get
            Return IIf(KodeBooking Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Element order is fixed as VACode, Bank, VAStatus, VACompany, ExpiredDate, KodeBooking, and
    ''' callers that read the array by position depend on it. IIf evaluates both branches, but
    ''' DirectCast of Nothing simply yields Nothing, so it cannot throw. For example, with VACompany
    ''' unset and ExpiredDate set, index 3 holds DBNull.Value and index 4 holds the boxed date.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            Return New Object() { _
                VACode, _
                Bank, _
                VAStatus, _
                IIf(VACompany Is Nothing, System.DBNull.Value, DirectCast(VACompany, Object)), _
                IIf(ExpiredDate Is Nothing, System.DBNull.Value, DirectCast(ExpiredDate, Object)), _
                IIf(KodeBooking Is Nothing, System.DBNull.Value, DirectCast(KodeBooking, Object))}
        End Get
    End Property
End Class
