''' <summary>
''' Holds one pickup point record as twelve settable fields. Each field has a matching IsNull
''' property, and RowArray packs all twelve into a fixed-order object array for database row code.
''' Nothing is validated and the fields do not depend on each other, so callers may set them in any
''' order before reading RowArray. RowArray turns unset optional fields into DBNull.Value.
''' KodePickup, PickupPoint, AlamatPickupPoint, CB and CO are passed as they are, so an unset one
''' stays Nothing.
''' </summary>
Public Class Administration_PickupPointRow

    ''' <summary>
    ''' String fields start as Nothing, so their IsNull properties report True until a value is
    ''' assigned. An empty string counts as set.
    ''' </summary>
    Private _KodePickup As String = Nothing
    Public Property KodePickup() As String
        Get
            Return _KodePickup
        End Get
        Set(ByVal value As String)
            _KodePickup = value
        End Set
    End Property
    Public ReadOnly Property KodePickupIsNull() As Boolean
        Get
            ' IIf evaluates both branches and returns Object, which is converted back to Boolean.
            ' The result is simply whether the field is Nothing.
            Return IIf(Me.KodePickup Is Nothing, True, False)
        End Get
    End Property

    Private _PickupPoint As String = Nothing
    Public Property PickupPoint() As String
        Get
            Return _PickupPoint
        End Get
        Set(ByVal value As String)
            _PickupPoint = value
        End Set
    End Property
    Public ReadOnly Property PickupPointIsNull() As Boolean
        Get
            Return IIf(Me.PickupPoint Is Nothing, True, False)
        End Get
    End Property

    Private _AlamatPickupPoint As String = Nothing
    Public Property AlamatPickupPoint() As String
        Get
            Return _AlamatPickupPoint
        End Get
        Set(ByVal value As String)
            _AlamatPickupPoint = value
        End Set
    End Property
    Public ReadOnly Property AlamatPickupPointIsNull() As Boolean
        Get
            Return IIf(Me.AlamatPickupPoint Is Nothing, True, False)
        End Get
    End Property

    Private _DetailKontak As String = Nothing
    Public Property DetailKontak() As String
        Get
            Return _DetailKontak
        End Get
        Set(ByVal value As String)
            _DetailKontak = value
        End Set
    End Property
    Public ReadOnly Property DetailKontakIsNull() As Boolean
        Get
            Return IIf(Me.DetailKontak Is Nothing, True, False)
        End Get
    End Property

    Private _NamaPIC As String = Nothing
    Public Property NamaPIC() As String
        Get
            Return _NamaPIC
        End Get
        Set(ByVal value As String)
            _NamaPIC = value
        End Set
    End Property
    Public ReadOnly Property NamaPICIsNull() As Boolean
        Get
            Return IIf(Me.NamaPIC Is Nothing, True, False)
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

    ''' <summary>
    ''' On a Nullable(Of DateTime), Is Nothing is True exactly when the value has no HasValue.
    ''' COIsNull and MOIsNull therefore track whether a date was assigned.
    ''' </summary>
    Private _CO As System.Nullable(Of DateTime) = Nothing
    Public Property CO() As System.Nullable(Of DateTime)
        Get
            Return _CO
        End Get
        Set(ByVal value As System.Nullable(Of DateTime))
            _CO = value
        End Set
    End Property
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

    ''' <summary>
    ''' Assigning Nothing to an Integer yields 0. An untouched TargetPenumpang therefore reads as 0,
    ''' and 0 cannot be told apart from "not set".
    ''' </summary>
    Private _TargetPenumpang As Integer = Nothing
    Public Property TargetPenumpang() As Integer
        Get
            Return _TargetPenumpang
        End Get
        Set(ByVal value As Integer)
            _TargetPenumpang = value
        End Set
    End Property
    Public ReadOnly Property TargetPenumpangIsNull() As Boolean
        Get
            ' CObj boxes the Integer, and a boxed Integer is never Nothing. So this returns False
            ' for every value, including 0.
            Return IIf(CObj(Me.TargetPenumpang) Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' The occupancy target is a Nullable(Of Decimal), so unlike TargetPenumpang it can genuinely
    ''' be absent.
    ''' </summary>
    Private _TargetOccRate As System.Nullable(Of Decimal) = Nothing
    Public Property TargetOccRate() As System.Nullable(Of Decimal)
        Get
            Return _TargetOccRate
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            _TargetOccRate = value
        End Set
    End Property
    Public ReadOnly Property TargetOccRateIsNull() As Boolean
        Get
            Return IIf(Me.TargetOccRate Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' The handler fee is kept as text rather than a number. Any string, including one that is not
    ''' numeric, is accepted.
    ''' </summary>
    Private _HandlerFee As String = Nothing
    Public Property HandlerFee() As String
        Get
            Return _HandlerFee
        End Get
        Set(ByVal value As String)
            _HandlerFee = value
        End Set
    End Property
    Public ReadOnly Property HandlerFeeIsNull() As Boolean
        Get
            Return IIf(Me.HandlerFee Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Element order is fixed: code, point, address, contact, PIC name, CB, CO, MB, MO, passenger
    ''' target, occupancy target, handler fee. Consumers index the array by position, so this order
    ''' must not change.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' For example, with DetailKontak unset and everything else assigned, index 3 is
            ' DBNull.Value and the other eleven elements hold the field values. TargetPenumpang
            ' goes out as its integer every time, because its CObj check is never True. A CO with
            ' no value is boxed to Nothing, not DBNull.
            Return New Object() {Me.KodePickup, Me.PickupPoint, Me.AlamatPickupPoint, IIf(Me.DetailKontak Is Nothing, DBNull.Value, Me.DetailKontak), IIf(Me.NamaPIC Is Nothing, DBNull.Value, Me.NamaPIC), Me.CB, Me.CO, IIf(Me.MB Is Nothing, DBNull.Value, Me.MB), IIf(Me.MO Is Nothing, DBNull.Value, Me.MO), IIf(CObj(Me.TargetPenumpang) Is Nothing, DBNull.Value, Me.TargetPenumpang), IIf(Me.TargetOccRate Is Nothing, DBNull.Value, Me.TargetOccRate), IIf(Me.HandlerFee Is Nothing, DBNull.Value, Me.HandlerFee)}
        End Get
    End Property


End Class
