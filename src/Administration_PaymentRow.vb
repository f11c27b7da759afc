''' <summary>
''' Holds one payment record as nine string fields, each of which may be unset, and packs them into
''' an ordered object array. Each field has a read-write property and a read-only IsNull flag that
''' reports whether it is unset. RowArray reads all nine properties and replaces unset values with
''' DBNull.Value, the null marker that ADO.NET data rows use.
''' </summary>
Public Class Administration_PaymentRow

    ''' <summary>
    ''' Every field starts as Nothing, meaning "not set". The IsNull properties and RowArray test
    ''' only for Nothing, so an empty string counts as a set value.
    ''' </summary>
    Private _PaymentCode As String = Nothing

    Public Property PaymentCode() As String
        Get
            PaymentCode = _PaymentCode
        End Get
        Set(ByVal Value As String)
            _PaymentCode = Value
        End Set
    End Property

    Public ReadOnly Property PaymentCodeIsNull() As Boolean
        Get
            ' IIf returns Object, which is converted back to Boolean here. It reads through the
            ' property, so the result follows the current backing field.
            PaymentCodeIsNull = IIf(PaymentCode Is Nothing, True, False)
        End Get

    End Property

    Private _PaymentDesc As String = Nothing

    Public Property PaymentDesc() As String
        Get
            PaymentDesc = _PaymentDesc
        End Get
        Set(ByVal Value As String)
            _PaymentDesc = Value
        End Set
    End Property

    Public ReadOnly Property PaymentDescIsNull() As Boolean
        Get
            PaymentDescIsNull = IIf(PaymentDesc Is Nothing, True, False)
        End Get

    End Property

    Private _PaymentVendor As String = Nothing

    Public Property PaymentVendor() As String
        Get
            PaymentVendor = _PaymentVendor
        End Get
        Set(ByVal Value As String)
            _PaymentVendor = Value
        End Set
    End Property

    Public ReadOnly Property PaymentVendorIsNull() As Boolean
        Get
            PaymentVendorIsNull = IIf(PaymentVendor Is Nothing, True, False)
        End Get

    End Property

    Private _PaymentBank As String = Nothing

    Public Property PaymentBank() As String
        Get
            PaymentBank = _PaymentBank
        End Get
        Set(ByVal Value As String)
            _PaymentBank = Value
        End Set
    End Property

    Public ReadOnly Property PaymentBankIsNull() As Boolean
        Get
            PaymentBankIsNull = IIf(PaymentBank Is Nothing, True, False)
        End Get

    End Property

    Private _PaymentHtml As String = Nothing

    Public Property PaymentHtml() As String
        Get
            PaymentHtml = _PaymentHtml
        End Get
        Set(ByVal Value As String)
            _PaymentHtml = Value
        End Set
    End Property

    Public ReadOnly Property PaymentHtmlIsNull() As Boolean
        Get
            PaymentHtmlIsNull = IIf(PaymentHtml Is Nothing, True, False)
        End Get

    End Property

    ''' <summary>
    ''' Active is stored as text rather than Boolean, so callers supply whatever text form they use
    ''' for the flag.
    ''' </summary>
    Private _Active As String = Nothing

    Public Property Active() As String
        Get
            Active = _Active
        End Get
        Set(ByVal Value As String)
            _Active = Value
        End Set
    End Property

    Public ReadOnly Property ActiveIsNull() As Boolean
        Get
            ActiveIsNull = IIf(Active Is Nothing, True, False)
        End Get

    End Property

    Private _VACode As String = Nothing

    Public Property VACode() As String
        Get
            VACode = _VACode
        End Get
        Set(ByVal Value As String)
            _VACode = Value
        End Set
    End Property

    Public ReadOnly Property VACodeIsNull() As Boolean
        Get
            VACodeIsNull = IIf(VACode Is Nothing, True, False)
        End Get

    End Property

    ''' <summary>
    ''' The start and end numbers are kept as strings, and nothing here parses them or checks that
    ''' the start comes before the end.
    ''' </summary>
    Private _VAStartNumber As String = Nothing

    Public Property VAStartNumber() As String
        Get
            VAStartNumber = _VAStartNumber
        End Get
        Set(ByVal Value As String)
            _VAStartNumber = Value
        End Set
    End Property

    Public ReadOnly Property VAStartNumberIsNull() As Boolean
        Get
            VAStartNumberIsNull = IIf(VAStartNumber Is Nothing, True, False)
        End Get

    End Property

    Private _VAEndNumber As String = Nothing

    Public Property VAEndNumber() As String
        Get
            VAEndNumber = _VAEndNumber
        End Get
        Set(ByVal Value As String)
            _VAEndNumber = Value
        End Set
    End Property

    Public ReadOnly Property VAEndNumberIsNull() As Boolean
        Get
            VAEndNumberIsNull = IIf(VAEndNumber Is Nothing, True, False)
        End Get

    End Property

    ''' <summary>
    ''' A new array is built on each read, so changing its elements does not change the row's
    ''' fields.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' The element order is fixed: code, description, vendor, bank, html, active, VA code,
            ' start number, end number. Any consumer that maps by position depends on this order.
            ' PaymentCode is passed through unchanged, so an unset code stays Nothing rather than
            ' becoming DBNull.Value. For example, with only PaymentCode "X" and Active "Y" set,
            ' the result is {"X", DBNull, DBNull, DBNull, DBNull, "Y", DBNull, DBNull, DBNull}.
            RowArray = {PaymentCode, IIf(PaymentDesc Is Nothing, DBNull.Value, PaymentDesc), IIf(PaymentVendor Is Nothing, DBNull.Value, PaymentVendor), IIf(PaymentBank Is Nothing, DBNull.Value, PaymentBank), IIf(PaymentHtml Is Nothing, DBNull.Value, PaymentHtml), IIf(Active Is Nothing, DBNull.Value, Active), IIf(VACode Is Nothing, DBNull.Value, VACode), IIf(VAStartNumber Is Nothing, DBNull.Value, VAStartNumber), IIf(VAEndNumber Is Nothing, DBNull.Value, VAEndNumber)}
        End Get
    End Property


End Class
