''' <summary>
''' Holds one price list row as individually settable properties, most of them nullable, and turns
''' them into an object array for a database row. Each value property has an IsNull companion that
''' reports whether the value is Nothing. RowArray reads the properties in a fixed order and puts
''' DBNull.Value wherever a value is missing, which is the null marker ADO.NET expects in row
''' values. The class keeps no state beyond its fields, and no property depends on another being set
''' first.
''' </summary>
Public Class Administration_PriceListRetailRow
    ''' <summary>
    ''' _Id starts at 0 and is not copied into RowArray, so setting it has no effect on the array
    ''' that property builds.
    ''' </summary>
    Private _Id As Integer = 0
    ''' <summary>
    ''' The string fields default to Nothing, which every IsNull check and RowArray treat as an
    ''' absent value.
    ''' </summary>
    Private _KodePickup As String = Nothing
    Private _KodeDestinasi As String = Nothing
    Private _KodeProduk As String = Nothing
    Private _KodeLayanan As String = Nothing
    ''' <summary>
    ''' Nullable decimals and dates use Nothing for "not set", so an unset value is kept apart from
    ''' a real zero such as a BeratMin of 0.
    ''' </summary>
    Private _BeratMin As Decimal? = Nothing
    Private _BeratMax As Decimal? = Nothing
    Private _TarifMinDokumen As Decimal? = Nothing
    Private _HargaPerKg As Decimal? = Nothing
    Private _CB As String = Nothing
    Private _CO As DateTime? = Nothing
    Private _MB As String = Nothing
    Private _MO As DateTime? = Nothing
    Private _HargaPer5Kg As Decimal? = Nothing
    ''' <summary>
    ''' _FlagPrice is a plain Boolean defaulting to False, so an unset flag cannot be told apart
    ''' from one explicitly set to False.
    ''' </summary>
    Private _FlagPrice As Boolean = False

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property
    Public ReadOnly Property IdIsNull() As Boolean
        Get
            Return CBool(IIf(CObj(Id) Is Nothing, True, False))
        End Get
    End Property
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
            ' Only Nothing counts as null here; any other string, including an empty one, is
            ' reported as present and passes into RowArray unchanged.
            Return CBool(IIf(KodePickup Is Nothing, True, False))
        End Get
    End Property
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
            Return CBool(IIf(KodeDestinasi Is Nothing, True, False))
        End Get
    End Property
    Public Property KodeProduk() As String
        Get
            Return _KodeProduk
        End Get
        Set(ByVal value As String)
            _KodeProduk = value
        End Set
    End Property
    Public ReadOnly Property KodeProdukIsNull() As Boolean
        Get
            Return CBool(IIf(KodeProduk Is Nothing, True, False))
        End Get
    End Property
    Public Property KodeLayanan() As String
        Get
            Return _KodeLayanan
        End Get
        Set(ByVal value As String)
            _KodeLayanan = value
        End Set
    End Property
    Public ReadOnly Property KodeLayananIsNull() As Boolean
        Get
            Return CBool(IIf(KodeLayanan Is Nothing, True, False))
        End Get
    End Property
    Public Property BeratMin() As Decimal?
        Get
            Return _BeratMin
        End Get
        Set(ByVal value As Decimal?)
            _BeratMin = value
        End Set
    End Property
    Public ReadOnly Property BeratMinIsNull() As Boolean
        Get
            ' For a Decimal? the Is Nothing test is true exactly when the nullable has no value,
            ' so 0 or any negative weight counts as present.
            Return CBool(IIf(BeratMin Is Nothing, True, False))
        End Get
    End Property
    Public Property BeratMax() As Decimal?
        Get
            Return _BeratMax
        End Get
        Set(ByVal value As Decimal?)
            _BeratMax = value
        End Set
    End Property
    Public ReadOnly Property BeratMaxIsNull() As Boolean
        Get
            Return CBool(IIf(BeratMax Is Nothing, True, False))
        End Get
    End Property
    Public Property TarifMinDokumen() As Decimal?
        Get
            Return _TarifMinDokumen
        End Get
        Set(ByVal value As Decimal?)
            _TarifMinDokumen = value
        End Set
    End Property
    Public ReadOnly Property TarifMinDokumenIsNull() As Boolean
        Get
            Return CBool(IIf(TarifMinDokumen Is Nothing, True, False))
        End Get
    End Property
    Public Property HargaPerKg() As Decimal?
        Get
            Return _HargaPerKg
        End Get
        Set(ByVal value As Decimal?)
            _HargaPerKg = value
        End Set
    End Property
    Public ReadOnly Property HargaPerKgIsNull() As Boolean
        Get
            Return CBool(IIf(HargaPerKg Is Nothing, True, False))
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
            Return CBool(IIf(CB Is Nothing, True, False))
        End Get
    End Property
    Public Property CO() As DateTime?
        Get
            Return _CO
        End Get
        Set(ByVal value As DateTime?)
            _CO = value
        End Set
    End Property
    Public ReadOnly Property COIsNull() As Boolean
        Get
            Return CBool(IIf(CO Is Nothing, True, False))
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
            Return CBool(IIf(MB Is Nothing, True, False))
        End Get
    End Property
    Public Property MO() As DateTime?
        Get
            Return _MO
        End Get
        Set(ByVal value As DateTime?)
            _MO = value
        End Set
    End Property
    Public ReadOnly Property MOIsNull() As Boolean
        Get
            Return CBool(IIf(MO Is Nothing, True, False))
        End Get
    End Property
    Public Property HargaPer5Kg() As Decimal?
        Get
            Return _HargaPer5Kg
        End Get
        Set(ByVal value As Decimal?)
            _HargaPer5Kg = value
        End Set
    End Property
    Public ReadOnly Property HargaPer5KgIsNull() As Boolean
        Get
            Return CBool(IIf(HargaPer5Kg Is Nothing, True, False))
        End Get
    End Property
    Public Property FlagPrice() As Boolean
        Get
            Return _FlagPrice
        End Get
        Set(ByVal value As Boolean)
            _FlagPrice = value
        End Set
    End Property
    Public ReadOnly Property FlagPriceIsNull() As Boolean
        Get
            Return CBool(IIf(CObj(FlagPrice) Is Nothing, True, False))
        End Get
    End Property
    ''' <summary>
    ''' The array always has 15 slots: slot 0, then the fourteen values from KodePickup to FlagPrice
    ''' in the order their fields are declared, so a consumer must expect its columns in this same
    ''' order and any reordering here shifts every later value into the wrong column.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' Slot 0 is always Nothing, so Id never reaches the array whatever value it holds.
            Return New Object() { _
                Nothing, _
                IIf(KodePickup Is Nothing, DBNull.Value, KodePickup), _
                IIf(KodeDestinasi Is Nothing, DBNull.Value, KodeDestinasi), _
                IIf(KodeProduk Is Nothing, DBNull.Value, KodeProduk), _
                IIf(KodeLayanan Is Nothing, DBNull.Value, KodeLayanan), _
                IIf(BeratMin Is Nothing, DBNull.Value, BeratMin), _
                IIf(BeratMax Is Nothing, DBNull.Value, BeratMax), _
                IIf(TarifMinDokumen Is Nothing, DBNull.Value, TarifMinDokumen), _
                IIf(HargaPerKg Is Nothing, DBNull.Value, HargaPerKg), _
                IIf(CB Is Nothing, DBNull.Value, CB), _
                IIf(CO Is Nothing, DBNull.Value, CO), _
                IIf(MB Is Nothing, DBNull.Value, MB), _
                IIf(MO Is Nothing, DBNull.Value, MO), _
                IIf(HargaPer5Kg Is Nothing, DBNull.Value, HargaPer5Kg), _
                IIf(CObj(FlagPrice) Is Nothing, DBNull.Value, FlagPrice) _
                }
        End Get
    End Property
End Class
