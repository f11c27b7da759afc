''' <summary>
''' Holds one ticket record as 29 independent values, each exposed through a read-write property
''' paired with a read-only IsNull flag that reports whether that value is Nothing. Callers may fill
''' the properties in any order, since nothing is validated, derived or cross-checked on assignment
''' and every field starts as Nothing. RowArray then packs all values into an Object array in a
''' fixed positional order, turning most unset values into DBNull.Value so the array carries
''' ADO.NET-style nulls. The IsNull flags and RowArray read the properties at call time and keep no
''' state of their own.
''' </summary>
Public Class ViewTicketRow
    ''' <summary>
    ''' Every backing field starts as Nothing, so a new instance reports True from each IsNull
    ''' property until the matching setter runs; strings and Nullable value types both use Nothing
    ''' as the unset marker.
    ''' </summary>
    Private _KodeTiket As String = Nothing
    Private _KodePerjalanan As String = Nothing
    Private _NomorBangku As String = Nothing
    Private _NamaPenumpang As String = Nothing
    Private _NoHP As String = Nothing
    ''' <summary>
    ''' Harga is a Nullable Decimal rather than Decimal so an unset price stays distinguishable from
    ''' a price of zero; a value of 0D counts as set, and HargaIsNull then returns False.
    ''' </summary>
    Private _Harga As Decimal? = Nothing
    Private _ScanTiket As String = Nothing
    ''' <summary>
    ''' TanggalScan and the other DateTime? fields follow the same rule: Nothing means unset, while
    ''' any DateTime, including DateTime.MinValue, counts as present.
    ''' </summary>
    Private _TanggalScan As DateTime? = Nothing
    Private _KodePickup As String = Nothing
    Private _KodeDestinasi As String = Nothing
    Private _KodeAgen As String = Nothing
    Private _CB As String = Nothing
    Private _CO As DateTime? = Nothing
    Private _MB As String = Nothing
    Private _MO As DateTime? = Nothing
    Private _WaktuKeberangkatan As DateTime? = Nothing
    Private _PickupPoint As String = Nothing
    Private _DestinationPoint As String = Nothing
    Private _NamaAgen As String = Nothing
    Private _ServiceRoute As String = Nothing
    Private _KodeRute As String = Nothing
    Private _KodeTipeBus As String = Nothing
    Private _NamaTipeBus As String = Nothing
    Private _Route As String = Nothing
    Private _Catatan As String = Nothing
    Private _NoPlatKendaraan As String = Nothing
    Private _JudulMenu As String = Nothing
    Private _BookingId As String = Nothing
    Private _WaktuSampai As DateTime? = Nothing
    ''' <summary>
    ''' This setter and all those below store the value exactly as given, with no trimming or
    ''' validation, so an empty string is kept as a set value and is never treated like Nothing.
    ''' </summary>
    Public Property KodeTiket As String
        Get
            Return _KodeTiket
        End Get
        Set(value As String)
            _KodeTiket = value
        End Set
    End Property
    ''' <summary>
    ''' IIf evaluates both branches and returns Object, which is converted back to Boolean here; the
    ''' result equals a plain Is Nothing test, so an empty string yields False and only an
    ''' unassigned or Nothing value yields True.
    ''' </summary>
    Public ReadOnly Property KodeTiketIsNull As Boolean
        Get
            Return IIf(KodeTiket Is Nothing, True, False)
        End Get
    End Property
    Public Property KodePerjalanan As String
        Get
            Return _KodePerjalanan
        End Get
        Set(value As String)
            _KodePerjalanan = value
        End Set
    End Property
    Public ReadOnly Property KodePerjalananIsNull As Boolean
        Get
            Return IIf(KodePerjalanan Is Nothing, True, False)
        End Get
    End Property
    Public Property NomorBangku As String
        Get
            Return _NomorBangku
        End Get
        Set(value As String)
            _NomorBangku = value
        End Set
    End Property
    Public ReadOnly Property NomorBangkuIsNull As Boolean
        Get
            Return IIf(NomorBangku Is Nothing, True, False)
        End Get
    End Property
    Public Property NamaPenumpang As String
        Get
            Return _NamaPenumpang
        End Get
        Set(value As String)
            _NamaPenumpang = value
        End Set
    End Property
    Public ReadOnly Property NamaPenumpangIsNull As Boolean
        Get
            Return IIf(NamaPenumpang Is Nothing, True, False)
        End Get
    End Property
    Public Property NoHP As String
        Get
            Return _NoHP
        End Get
        Set(value As String)
            _NoHP = value
        End Set
    End Property
    Public ReadOnly Property NoHPIsNull As Boolean
        Get
            Return IIf(NoHP Is Nothing, True, False)
        End Get
    End Property
    Public Property Harga As Decimal?
        Get
            Return _Harga
        End Get
        Set(value As Decimal?)
            _Harga = value
        End Set
    End Property
    Public ReadOnly Property HargaIsNull As Boolean
        Get
            ' For a Nullable Decimal, Is Nothing is True exactly when HasValue is False, so Harga
            ' = 0D gives False while Harga = Nothing gives True.
            Return IIf(Harga Is Nothing, True, False)
        End Get
    End Property
    Public Property ScanTiket As String
        Get
            Return _ScanTiket
        End Get
        Set(value As String)
            _ScanTiket = value
        End Set
    End Property
    Public ReadOnly Property ScanTiketIsNull As Boolean
        Get
            ' The Me qualifier reads the same ScanTiket property as the unqualified form used by
            ' the other flags, so this check behaves identically to them.
            Return IIf(Me.ScanTiket Is Nothing, True, False)
        End Get
    End Property
    Public Property TanggalScan As DateTime?
        Get
            Return _TanggalScan
        End Get
        Set(value As DateTime?)
            _TanggalScan = value
        End Set
    End Property
    Public ReadOnly Property TanggalScanIsNull As Boolean
        Get
            Return IIf(TanggalScan Is Nothing, True, False)
        End Get
    End Property
    Public Property KodePickup As String
        Get
            Return _KodePickup
        End Get
        Set(value As String)
            _KodePickup = value
        End Set
    End Property
    Public ReadOnly Property KodePickupIsNull As Boolean
        Get
            Return IIf(KodePickup Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeDestinasi As String
        Get
            Return _KodeDestinasi
        End Get
        Set(value As String)
            _KodeDestinasi = value
        End Set
    End Property
    Public ReadOnly Property KodeDestinasiIsNull As Boolean
        Get
            Return IIf(KodeDestinasi Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeAgen As String
        Get
            Return _KodeAgen
        End Get
        Set(value As String)
            _KodeAgen = value
        End Set
    End Property
    Public ReadOnly Property KodeAgenIsNull As Boolean
        Get
            Return IIf(KodeAgen Is Nothing, True, False)
        End Get
    End Property
    Public Property CB As String
        Get
            Return _CB
        End Get
        Set(value As String)
            _CB = value
        End Set
    End Property
    ''' <summary>
    ''' Like every other flag, CBIsNull mirrors the current state of CB without storage of its own,
    ''' so it changes as soon as CB is assigned or reset to Nothing.
    ''' </summary>
    Public ReadOnly Property CBIsNull As Boolean
        Get
            Return IIf(CB Is Nothing, True, False)
        End Get
    End Property
    Public Property CO As DateTime?
        Get
            Return _CO
        End Get
        Set(value As DateTime?)
            _CO = value
        End Set
    End Property
    Public ReadOnly Property COIsNull As Boolean
        Get
            Return IIf(CO Is Nothing, True, False)
        End Get
    End Property
    Public Property MB As String
        Get
            Return _MB
        End Get
        Set(value As String)
            _MB = value
        End Set
    End Property
    Public ReadOnly Property MBIsNull As Boolean
        Get
            Return IIf(MB Is Nothing, True, False)
        End Get
    End Property
    Public Property MO As DateTime?
        Get
            Return _MO
        End Get
        Set(value As DateTime?)
            _MO = value
        End Set
    End Property
    Public ReadOnly Property MOIsNull As Boolean
        Get
            Return IIf(MO Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' WaktuKeberangkatan and WaktuSampai are stored independently; nothing in this class checks
    ''' their order or computes a duration between them.
    ''' </summary>
    Public Property WaktuKeberangkatan As DateTime?
        Get
            Return _WaktuKeberangkatan
        End Get
        Set(value As DateTime?)
            _WaktuKeberangkatan = value
        End Set
    End Property
    Public ReadOnly Property WaktuKeberangkatanIsNull As Boolean
        Get
            Return IIf(WaktuKeberangkatan Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' PickupPoint is one of the seven values RowArray copies without DBNull conversion, so an
    ''' unset PickupPoint reaches the array as Nothing rather than DBNull.Value.
    ''' </summary>
    Public Property PickupPoint As String
        Get
            Return _PickupPoint
        End Get
        Set(value As String)
            _PickupPoint = value
        End Set
    End Property
    Public ReadOnly Property PickupPointIsNull As Boolean
        Get
            Return IIf(PickupPoint Is Nothing, True, False)
        End Get
    End Property
    Public Property DestinationPoint As String
        Get
            Return _DestinationPoint
        End Get
        Set(value As String)
            _DestinationPoint = value
        End Set
    End Property
    Public ReadOnly Property DestinationPointIsNull As Boolean
        Get
            Return IIf(DestinationPoint Is Nothing, True, False)
        End Get
    End Property
    Public Property NamaAgen As String
        Get
            Return _NamaAgen
        End Get
        Set(value As String)
            _NamaAgen = value
        End Set
    End Property
    Public ReadOnly Property NamaAgenIsNull As Boolean
        Get
            Return IIf(NamaAgen Is Nothing, True, False)
        End Get
    End Property
    Public Property ServiceRoute As String
        Get
            Return _ServiceRoute
        End Get
        Set(value As String)
            _ServiceRoute = value
        End Set
    End Property
    Public ReadOnly Property ServiceRouteIsNull As Boolean
        Get
            Return IIf(ServiceRoute Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeRute As String
        Get
            Return _KodeRute
        End Get
        Set(value As String)
            _KodeRute = value
        End Set
    End Property
    Public ReadOnly Property KodeRuteIsNull As Boolean
        Get
            Return IIf(KodeRute Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeTipeBus As String
        Get
            Return _KodeTipeBus
        End Get
        Set(value As String)
            _KodeTipeBus = value
        End Set
    End Property
    Public ReadOnly Property KodeTipeBusIsNull As Boolean
        Get
            Return IIf(KodeTipeBus Is Nothing, True, False)
        End Get
    End Property
    Public Property NamaTipeBus As String
        Get
            Return _NamaTipeBus
        End Get
        Set(value As String)
            _NamaTipeBus = value
        End Set
    End Property
    Public ReadOnly Property NamaTipeBusIsNull As Boolean
        Get
            Return IIf(NamaTipeBus Is Nothing, True, False)
        End Get
    End Property
    Public Property Route As String
        Get
            Return _Route
        End Get
        Set(value As String)
            _Route = value
        End Set
    End Property
    Public ReadOnly Property RouteIsNull As Boolean
        Get
            Return IIf(Route Is Nothing, True, False)
        End Get
    End Property
    Public Property Catatan As String
        Get
            Return _Catatan
        End Get
        Set(value As String)
            _Catatan = value
        End Set
    End Property
    Public ReadOnly Property CatatanIsNull As Boolean
        Get
            Return IIf(Catatan Is Nothing, True, False)
        End Get
    End Property
    Public Property NoPlatKendaraan As String
        Get
            Return _NoPlatKendaraan
        End Get
        Set(value As String)
            _NoPlatKendaraan = value
        End Set
    End Property
    Public ReadOnly Property NoPlatKendaraanIsNull As Boolean
        Get
            Return IIf(NoPlatKendaraan Is Nothing, True, False)
        End Get
    End Property
    Public Property JudulMenu As String
        Get
            Return _JudulMenu
        End Get
        Set(value As String)
            _JudulMenu = value
        End Set
    End Property
    Public ReadOnly Property JudulMenuIsNull As Boolean
        Get
            Return IIf(JudulMenu Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' BookingId is kept as a String, so its text, including leading zeros or letters, is stored
    ''' and returned unchanged and never parsed.
    ''' </summary>
    Public Property BookingId As String
        Get
            Return _BookingId
        End Get
        Set(value As String)
            _BookingId = value
        End Set
    End Property
    Public ReadOnly Property BookingIdIsNull As Boolean
        Get
            Return IIf(BookingId Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' WaktuSampai is the last element of RowArray at index 28; appending a new value after it
    ''' keeps existing positions, whereas inserting one earlier shifts every later index.
    ''' </summary>
    Public Property WaktuSampai As DateTime?
        Get
            Return _WaktuSampai
        End Get
        Set(value As DateTime?)
            _WaktuSampai = value
        End Set
    End Property
    Public ReadOnly Property WaktuSampaiIsNull As Boolean
        Get
            Return IIf(WaktuSampai Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Builds a new array on every read, so edits to a returned array never flow back into the
    ''' properties and two reads give distinct arrays. Positions are fixed by the order written
    ''' below, zero-based: KodeTiket is index 0, Harga index 5, WaktuKeberangkatan index 15 and
    ''' WaktuSampai index 28; any code reading the array by position depends on this order.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' Most values pass through IIf so Nothing becomes DBNull.Value; the exceptions are
            ' KodeTiket, KodePerjalanan and NomorBangku at indexes 0 to 2, PickupPoint and
            ' DestinationPoint at 16 and 17, and KodeRute and KodeTipeBus at 20 and 21, which are
            ' placed as-is and appear as Nothing when unset. For example, with Harga = 150000D
            ' index 5 holds a boxed Decimal 150000, and with Harga unset it holds DBNull.Value; a
            ' set DateTime? likewise arrives boxed as a plain DateTime.
            Return New Object() {KodeTiket, KodePerjalanan, NomorBangku, IIf(NamaPenumpang Is Nothing, DBNull.Value, NamaPenumpang), IIf(NoHP Is Nothing, DBNull.Value, NoHP), IIf(Harga Is Nothing, DBNull.Value, Harga), IIf(Me.ScanTiket Is Nothing, DBNull.Value, Me.ScanTiket), IIf(TanggalScan Is Nothing, DBNull.Value, TanggalScan), IIf(KodePickup Is Nothing, DBNull.Value, KodePickup), IIf(KodeDestinasi Is Nothing, DBNull.Value, KodeDestinasi), IIf(KodeAgen Is Nothing, DBNull.Value, KodeAgen), IIf(CB Is Nothing, DBNull.Value, CB), IIf(CO Is Nothing, DBNull.Value, CO), IIf(MB Is Nothing, DBNull.Value, MB), IIf(MO Is Nothing, DBNull.Value, MO), IIf(WaktuKeberangkatan Is Nothing, DBNull.Value, WaktuKeberangkatan), PickupPoint, DestinationPoint, IIf(NamaAgen Is Nothing, DBNull.Value, NamaAgen), IIf(ServiceRoute Is Nothing, DBNull.Value, ServiceRoute), KodeRute, KodeTipeBus, IIf(NamaTipeBus Is Nothing, DBNull.Value, NamaTipeBus), IIf(Route Is Nothing, DBNull.Value, Route), IIf(Catatan Is Nothing, DBNull.Value, Catatan), IIf(NoPlatKendaraan Is Nothing, DBNull.Value, NoPlatKendaraan), IIf(JudulMenu Is Nothing, DBNull.Value, JudulMenu), IIf(BookingId Is Nothing, DBNull.Value, BookingId), IIf(WaktuSampai Is Nothing, DBNull.Value, WaktuSampai)}
        End Get
    End Property
End Class
