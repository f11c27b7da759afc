''' <summary>
''' One row of Process_Refund. Every field starts as Nothing; each IsNull property is True only while its value is Nothing.
''' </summary>
Public Class Process_RefundRow

    ''' <summary>
    ''' Holds the value exactly as assigned; the setter below stores it with no trimming, validation
    ''' or change notification, and the same holds for every field in this class.
    ''' </summary>
    Private _KodeRefund As String = Nothing
    Public Property KodeRefund() As String
        Get
            Return _KodeRefund
        End Get
        Set(ByVal value As String)
            _KodeRefund = value
        End Set
    End Property
    ''' <summary>
    ''' Computed on each read from the public getter rather than the backing field, so it always
    ''' tracks the current value. IIf returns Object and this Boolean property returns it without
    ''' CBool, which relies on implicit narrowing from Object that compiles only with Option Strict
    ''' Off.
    ''' </summary>
    Public ReadOnly Property KodeRefundIsNull() As Boolean
        Get
            ' IIf evaluates both of its result arguments before choosing one; here they are
            ' constants, so that has no side effect.
            Return IIf(Me.KodeRefund Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Independent of every other field: setting it never clears or changes another property of the
    ''' row.
    ''' </summary>
    Private _KodePerjalanan As String = Nothing
    Public Property KodePerjalanan() As String
        Get
            Return _KodePerjalanan
        End Get
        Set(ByVal value As String)
            _KodePerjalanan = value
        End Set
    End Property
    Public ReadOnly Property KodePerjalananIsNull() As Boolean
        Get
            Return IIf(Me.KodePerjalanan Is Nothing, True, False)
        End Get
    End Property

    Private _NomorBangku As String = Nothing
    Public Property NomorBangku() As String
        Get
            Return _NomorBangku
        End Get
        Set(ByVal value As String)
            _NomorBangku = value
        End Set
    End Property
    Public ReadOnly Property NomorBangkuIsNull() As Boolean
        Get
            Return IIf(Me.NomorBangku Is Nothing, True, False)
        End Get
    End Property

    Private _NamaPenumpang As String = Nothing
    Public Property NamaPenumpang() As String
        Get
            Return _NamaPenumpang
        End Get
        Set(ByVal value As String)
            _NamaPenumpang = value
        End Set
    End Property
    Public ReadOnly Property NamaPenumpangIsNull() As Boolean
        Get
            Return IIf(Me.NamaPenumpang Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Kept as a String, so any formatting or leading characters are preserved as given.
    ''' </summary>
    Private _NoHP As String = Nothing
    Public Property NoHP() As String
        Get
            Return _NoHP
        End Get
        Set(ByVal value As String)
            _NoHP = value
        End Set
    End Property
    Public ReadOnly Property NoHPIsNull() As Boolean
        Get
            Return IIf(Me.NoHP Is Nothing, True, False)
        End Get
    End Property

    Private _KodeAgen As String = Nothing
    Public Property KodeAgen() As String
        Get
            Return _KodeAgen
        End Get
        Set(ByVal value As String)
            _KodeAgen = value
        End Set
    End Property
    Public ReadOnly Property KodeAgenIsNull() As Boolean
        Get
            Return IIf(Me.KodeAgen Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Nullable(Of Decimal), so an amount can be absent rather than 0; assigning Nothing clears it,
    ''' and assigning 75000D sets HasValue to True.
    ''' </summary>
    Private _RefundValue As System.Nullable(Of Decimal) = Nothing
    Public Property RefundValue() As System.Nullable(Of Decimal)
        Get
            Return _RefundValue
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            _RefundValue = value
        End Set
    End Property
    ''' <summary>
    ''' For a Nullable, Is Nothing tests HasValue: after RefundValue = 75000D this is False, after
    ''' RefundValue = Nothing it is True, and a stored 0D also counts as present, giving False.
    ''' </summary>
    Public ReadOnly Property RefundValueIsNull() As Boolean
        Get
            Return IIf(Me.RefundValue Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Stored as a String rather than a Boolean; this class attaches no meaning to its contents, so
    ''' IsNull only says whether it was ever set.
    ''' </summary>
    Private _Confirmed As String = Nothing
    Public Property Confirmed() As String
        Get
            Return _Confirmed
        End Get
        Set(ByVal value As String)
            _Confirmed = value
        End Set
    End Property
    Public ReadOnly Property ConfirmedIsNull() As Boolean
        Get
            Return IIf(Me.Confirmed Is Nothing, True, False)
        End Get
    End Property

    Private _ConfirmedBy As String = Nothing
    Public Property ConfirmedBy() As String
        Get
            Return _ConfirmedBy
        End Get
        Set(ByVal value As String)
            _ConfirmedBy = value
        End Set
    End Property
    Public ReadOnly Property ConfirmedByIsNull() As Boolean
        Get
            Return IIf(Me.ConfirmedBy Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Nullable(Of DateTime), so an unset time stays distinct from DateTime.MinValue.
    ''' </summary>
    Private _ConfirmedOn As System.Nullable(Of DateTime) = Nothing
    Public Property ConfirmedOn() As System.Nullable(Of DateTime)
        Get
            Return _ConfirmedOn
        End Get
        Set(ByVal value As System.Nullable(Of DateTime))
            _ConfirmedOn = value
        End Set
    End Property
    Public ReadOnly Property ConfirmedOnIsNull() As Boolean
        Get
            ' Same HasValue test as RefundValueIsNull: True until a DateTime is assigned, and True
            ' again after assigning Nothing.
            Return IIf(Me.ConfirmedOn Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' CB and MB are Strings while CO and MO are Nullable DateTimes; each of the four is set and
    ''' tested on its own.
    ''' </summary>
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
    ''' Reads CO through its getter, so it reflects the latest assignment, including an explicit
    ''' reset to Nothing.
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
    ''' <summary>
    ''' Last of the IsNull checks; each of the fourteen properties in this class has one, built the
    ''' same way.
    ''' </summary>
    Public ReadOnly Property MOIsNull() As Boolean
        Get
            Return IIf(Me.MO Is Nothing, True, False)
        End Get
    End Property

End Class
