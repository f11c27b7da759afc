''' <summary>
''' One row of Administration_DestinationPoint. Every field starts as Nothing; each IsNull property is True only while its value is Nothing.
''' </summary>
Public Class Administration_DestinationPointRow

    ''' <summary>
    ''' Each field starts as Nothing and keeps exactly what its setter receives. The IsNull
    ''' properties read through the getters, so a value set later is seen at once.
    ''' </summary>
    Private _KodeDestinasi As String = Nothing
    Public Property KodeDestinasi() As String
        Get
            Return _KodeDestinasi
        End Get
        Set(ByVal value As String)
            _KodeDestinasi = value
        End Set
    End Property
    Public ReadOnly Property KodeDestinasiIsNull() As Boolean
        Get
            ' IIf returns Object, converted to Boolean on return. Only Nothing gives True; an
            ' empty string counts as a value.
            Return IIf(Me.KodeDestinasi Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' AssignResult fills this from column 1, and a DBNull there leaves it as Nothing, so
    ''' DestinationPointIsNull becomes True.
    ''' </summary>
    Private _DestinationPoint As String = Nothing
    Public Property DestinationPoint() As String
        Get
            Return _DestinationPoint
        End Get
        Set(ByVal value As String)
            _DestinationPoint = value
        End Set
    End Property
    Public ReadOnly Property DestinationPointIsNull() As Boolean
        Get
            Return IIf(Me.DestinationPoint Is Nothing, True, False)
        End Get
    End Property

    Private _AlamatDestinationPoint As String = Nothing
    Public Property AlamatDestinationPoint() As String
        Get
            Return _AlamatDestinationPoint
        End Get
        Set(ByVal value As String)
            _AlamatDestinationPoint = value
        End Set
    End Property
    Public ReadOnly Property AlamatDestinationPointIsNull() As Boolean
        Get
            Return IIf(Me.AlamatDestinationPoint Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' DetailKontak and NamaPIC are free text from columns 3 and 4; the class applies no format
    ''' rules to them.
    ''' </summary>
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
    ''' A Nullable DateTime, so Nothing here means no value. Is Nothing in COIsNull tests HasValue
    ''' rather than a reference.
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

    ''' <summary>
    ''' Like CO, a DBNull read in AssignResult leaves MO without a value, and MOIsNull then returns
    ''' True.
    ''' </summary>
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
