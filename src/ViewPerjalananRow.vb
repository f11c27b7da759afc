' Holds one row of trip data as thirty independent, individually nullable values and hands it back
' as a flat object array. Each value is kept in a private field that starts as Nothing, exposed
' through a plain get/set property, and paired with a read-only IsNull property that reports
' whether that value is currently Nothing. RowArray reads the properties rather than the fields,
' and it turns most missing values into DBNull.Value so the array can be used where database-style
' nulls are expected. No property checks or changes its input, and no value depends on another, so
' callers may set them in any order.
Imports System
Imports System.ServiceModel

''' <summary>
''' Instances are mutable and declare no constructor, so a row is built with the default constructor
''' and filled by assigning properties one at a time; no setter raises a change notification or
''' touches any other field.
''' </summary>
Public Class ViewPerjalananRow
    ''' <summary>
    ''' Every field is set to Nothing explicitly. A freshly created row therefore reports True from
    ''' every IsNull property and yields either DBNull.Value or Nothing in every slot of RowArray.
    ''' </summary>
    Private _KodePerjalanan As String = Nothing
    Private _KodeRute As String = Nothing
    Private _KodeBus As String = Nothing
    Private _KodeDriver As String = Nothing
    Private _KodeDriver2 As String = Nothing
    Private _KodeKenek As String = Nothing
    ''' <summary>
    ''' Nullable DateTime fields use Nothing for a missing time rather than DateTime.MinValue, which
    ''' lets the IsNull checks and RowArray tell an unset time from a real one.
    ''' </summary>
    Private _WaktuKeberangkatan As DateTime? = Nothing
    Private _WaktuSampai As DateTime? = Nothing
    Private _Catatan As String = Nothing
    Private _CB As String = Nothing
    Private _CO As DateTime? = Nothing
    Private _MB As String = Nothing
    Private _MO As DateTime? = Nothing
    Private _NamaSupir As String = Nothing
    Private _NamaKenek As String = Nothing
    Private _ServiceRoute As String = Nothing
    ''' <summary>
    ''' Harga and Diskon are Nullable Decimal, so zero is a real value and not the same as missing.
    ''' A Diskon of 0 makes DiskonIsNull False and appears in RowArray as a boxed 0D, not as DBNull.
    ''' </summary>
    Private _Harga As Decimal? = Nothing
    Private _Diskon As Decimal? = Nothing
    Private _NoPlatKendaraan As String = Nothing
    Private _Status As String = Nothing
    Private _KodeRestoran As String = Nothing
    Private _WaktuTibaRestoran As DateTime? = Nothing
    Private _KodeJadwalRute As String = Nothing
    Private _Origin As String = Nothing
    Private _OriginRegion As String = Nothing
    Private _Destination As String = Nothing
    Private _DestinationRegion As String = Nothing
    Private _KodeDestinasi As String = Nothing
    ''' <summary>
    ''' Unlike the DateTime? fields, this one and NextDay are stored as String, so their content is
    ''' kept exactly as given and no date parsing or range check takes place.
    ''' </summary>
    Private _WaktuSampaiRestoranCirebon As String = Nothing
    Private _NextDay As String = Nothing

    ''' <summary>
    ''' Setters store the incoming reference directly. An empty string is kept as an empty string
    ''' and does not count as missing, so KodePerjalananIsNull is False for "".
    ''' </summary>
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
            ' IIf evaluates both branches and returns Object, so the Boolean is boxed and then
            ' converted back on return. Because both branches are literals, the result equals the
            ' comparison itself. Every IsNull property below follows this pattern.
            Return IIf(KodePerjalanan Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeRute() As String
        Get
            Return _KodeRute
        End Get
        Set(ByVal value As String)
            _KodeRute = value
        End Set
    End Property
    Public ReadOnly Property KodeRuteIsNull() As Boolean
        Get
            Return IIf(KodeRute Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeBus() As String
        Get
            Return _KodeBus
        End Get
        Set(ByVal value As String)
            _KodeBus = value
        End Set
    End Property
    Public ReadOnly Property KodeBusIsNull() As Boolean
        Get
            Return IIf(KodeBus Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeDriver() As String
        Get
            Return _KodeDriver
        End Get
        Set(ByVal value As String)
            _KodeDriver = value
        End Set
    End Property
    Public ReadOnly Property KodeDriverIsNull() As Boolean
        Get
            Return IIf(KodeDriver Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' KodeDriver2 is independent of KodeDriver: either may be set without the other. Both are
    ''' placed into RowArray without conversion, at indexes 3 and 4.
    ''' </summary>
    Public Property KodeDriver2() As String
        Get
            Return _KodeDriver2
        End Get
        Set(ByVal value As String)
            _KodeDriver2 = value
        End Set
    End Property
    Public ReadOnly Property KodeDriver2IsNull() As Boolean
        Get
            Return IIf(KodeDriver2 Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeKenek() As String
        Get
            Return _KodeKenek
        End Get
        Set(ByVal value As String)
            _KodeKenek = value
        End Set
    End Property
    Public ReadOnly Property KodeKenekIsNull() As Boolean
        Get
            Return IIf(KodeKenek Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' For a Nullable property, Is Nothing is true exactly when HasValue is False.
    ''' WaktuKeberangkatanIsNull therefore turns False as soon as any DateTime is assigned,
    ''' including DateTime.MinValue.
    ''' </summary>
    Public Property WaktuKeberangkatan() As DateTime?
        Get
            Return _WaktuKeberangkatan
        End Get
        Set(ByVal value As DateTime?)
            _WaktuKeberangkatan = value
        End Set
    End Property
    Public ReadOnly Property WaktuKeberangkatanIsNull() As Boolean
        Get
            Return IIf(WaktuKeberangkatan Is Nothing, True, False)
        End Get
    End Property
    Public Property WaktuSampai() As DateTime?
        Get
            Return _WaktuSampai
        End Get
        Set(ByVal value As DateTime?)
            _WaktuSampai = value
        End Set
    End Property
    Public ReadOnly Property WaktuSampaiIsNull() As Boolean
        Get
            Return IIf(WaktuSampai Is Nothing, True, False)
        End Get
    End Property
    Public Property Catatan() As String
        Get
            Return _Catatan
        End Get
        Set(ByVal value As String)
            _Catatan = value
        End Set
    End Property
    Public ReadOnly Property CatatanIsNull() As Boolean
        Get
            Return IIf(Catatan Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' CB, CO, MB and MO follow the same pattern as the other pairs. CB and MB hold strings and CO
    ''' and MO hold nullable DateTimes, and RowArray maps Nothing to DBNull.Value for all four.
    ''' </summary>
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
            Return IIf(MO Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' NamaSupir and NamaKenek are stored alongside KodeDriver and KodeKenek but are not derived
    ''' from them. Since the class performs no lookup, names and codes can disagree if they are set
    ''' that way.
    ''' </summary>
    Public Property NamaSupir() As String
        Get
            Return _NamaSupir
        End Get
        Set(ByVal value As String)
            _NamaSupir = value
        End Set
    End Property
    Public ReadOnly Property NamaSupirIsNull() As Boolean
        Get
            Return IIf(NamaSupir Is Nothing, True, False)
        End Get
    End Property
    Public Property NamaKenek() As String
        Get
            Return _NamaKenek
        End Get
        Set(ByVal value As String)
            _NamaKenek = value
        End Set
    End Property
    Public ReadOnly Property NamaKenekIsNull() As Boolean
        Get
            Return IIf(NamaKenek Is Nothing, True, False)
        End Get
    End Property
    Public Property ServiceRoute() As String
        Get
            Return _ServiceRoute
        End Get
        Set(ByVal value As String)
            _ServiceRoute = value
        End Set
    End Property
    Public ReadOnly Property ServiceRouteIsNull() As Boolean
        Get
            Return IIf(ServiceRoute Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Harga is returned as the Nullable itself. Callers must check HargaIsNull or HasValue before
    ''' reading .Value, which throws when no price is set.
    ''' </summary>
    Public Property Harga() As Decimal?
        Get
            Return _Harga
        End Get
        Set(ByVal value As Decimal?)
            _Harga = value
        End Set
    End Property
    Public ReadOnly Property HargaIsNull() As Boolean
        Get
            Return IIf(Harga Is Nothing, True, False)
        End Get
    End Property
    Public Property Diskon() As Decimal?
        Get
            Return _Diskon
        End Get
        Set(ByVal value As Decimal?)
            _Diskon = value
        End Set
    End Property
    Public ReadOnly Property DiskonIsNull() As Boolean
        Get
            Return IIf(Diskon Is Nothing, True, False)
        End Get
    End Property
    Public Property NoPlatKendaraan() As String
        Get
            Return _NoPlatKendaraan
        End Get
        Set(ByVal value As String)
            _NoPlatKendaraan = value
        End Set
    End Property
    Public ReadOnly Property NoPlatKendaraanIsNull() As Boolean
        Get
            Return IIf(NoPlatKendaraan Is Nothing, True, False)
        End Get
    End Property
    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(ByVal value As String)
            _Status = value
        End Set
    End Property
    Public ReadOnly Property StatusIsNull() As Boolean
        Get
            Return IIf(Status Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeRestoran() As String
        Get
            Return _KodeRestoran
        End Get
        Set(ByVal value As String)
            _KodeRestoran = value
        End Set
    End Property
    Public ReadOnly Property KodeRestoranIsNull() As Boolean
        Get
            Return IIf(KodeRestoran Is Nothing, True, False)
        End Get
    End Property
    Public Property WaktuTibaRestoran() As DateTime?
        Get
            Return _WaktuTibaRestoran
        End Get
        Set(ByVal value As DateTime?)
            _WaktuTibaRestoran = value
        End Set
    End Property
    Public ReadOnly Property WaktuTibaRestoranIsNull() As Boolean
        Get
            Return IIf(WaktuTibaRestoran Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeJadwalRute() As String
        Get
            Return _KodeJadwalRute
        End Get
        Set(ByVal value As String)
            _KodeJadwalRute = value
        End Set
    End Property
    Public ReadOnly Property KodeJadwalRuteIsNull() As Boolean
        Get
            Return IIf(KodeJadwalRute Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Origin goes into RowArray without the DBNull substitution, so an unset Origin appears there
    ''' as Nothing rather than DBNull.Value, the same as the six leading code values.
    ''' </summary>
    Public Property Origin() As String
        Get
            Return _Origin
        End Get
        Set(ByVal value As String)
            _Origin = value
        End Set
    End Property
    Public ReadOnly Property OriginIsNull() As Boolean
        Get
            Return IIf(Origin Is Nothing, True, False)
        End Get
    End Property
    Public Property OriginRegion() As String
        Get
            Return _OriginRegion
        End Get
        Set(ByVal value As String)
            _OriginRegion = value
        End Set
    End Property
    Public ReadOnly Property OriginRegionIsNull() As Boolean
        Get
            Return IIf(OriginRegion Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Destination, like Origin, goes into RowArray unconverted at index 25, so an unset
    ''' Destination is Nothing there.
    ''' </summary>
    Public Property Destination() As String
        Get
            Return _Destination
        End Get
        Set(ByVal value As String)
            _Destination = value
        End Set
    End Property
    Public ReadOnly Property DestinationIsNull() As Boolean
        Get
            Return IIf(Destination Is Nothing, True, False)
        End Get
    End Property
    Public Property DestinationRegion() As String
        Get
            Return _DestinationRegion
        End Get
        Set(ByVal value As String)
            _DestinationRegion = value
        End Set
    End Property
    Public ReadOnly Property DestinationRegionIsNull() As Boolean
        Get
            Return IIf(DestinationRegion Is Nothing, True, False)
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
            Return IIf(KodeDestinasi Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' This value and WaktuTibaRestoran are separate fields of different types; setting one never
    ''' updates the other.
    ''' </summary>
    Public Property WaktuSampaiRestoranCirebon() As String
        Get
            Return _WaktuSampaiRestoranCirebon
        End Get
        Set(ByVal value As String)
            _WaktuSampaiRestoranCirebon = value
        End Set
    End Property
    Public ReadOnly Property WaktuSampaiRestoranCirebonIsNull() As Boolean
        Get
            Return IIf(WaktuSampaiRestoranCirebon Is Nothing, True, False)
        End Get
    End Property
    Public Property NextDay() As String
        Get
            Return _NextDay
        End Get
        Set(ByVal value As String)
            _NextDay = value
        End Set
    End Property
    ''' <summary>
    ''' NextDayIsNull is the last of the thirty IsNull checks. Like the others it looks only for
    ''' Nothing and never at the text, so an empty or blank string still counts as present.
    ''' </summary>
    Public ReadOnly Property NextDayIsNull() As Boolean
        Get
            Return IIf(NextDay Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' RowArray builds a new 30-element array on every read. Edits to a returned array never flow
    ''' back into the row, and later property changes do not appear in an array already taken.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' Positions follow field declaration order: index 0 is KodePerjalanan, 6 is
            ' WaktuKeberangkatan, 23 is Origin and 29 is NextDay, so inserting or reordering an
            ' entry shifts every later index. The first six codes, Origin and Destination are
            ' copied as they stand, while all other entries map Nothing to DBNull.Value. A
            ' Nullable with a value is boxed as its underlying type, so WaktuKeberangkatan set to
            ' 08:30 gives a boxed DateTime, and an unset one gives DBNull.Value.
            Return New Object() { _
            KodePerjalanan, _
            KodeRute, _
            KodeBus, _
            KodeDriver, _
            KodeDriver2, _
            KodeKenek, _
            IIf(WaktuKeberangkatan Is Nothing, DBNull.Value, WaktuKeberangkatan), _
            IIf(WaktuSampai Is Nothing, DBNull.Value, WaktuSampai), _
            IIf(Catatan Is Nothing, DBNull.Value, Catatan), _
            IIf(CB Is Nothing, DBNull.Value, CB), _
            IIf(CO Is Nothing, DBNull.Value, CO), _
            IIf(MB Is Nothing, DBNull.Value, MB), _
            IIf(MO Is Nothing, DBNull.Value, MO), _
            IIf(NamaSupir Is Nothing, DBNull.Value, NamaSupir), _
            IIf(NamaKenek Is Nothing, DBNull.Value, NamaKenek), _
            IIf(ServiceRoute Is Nothing, DBNull.Value, ServiceRoute), _
            IIf(Harga Is Nothing, DBNull.Value, Harga), _
            IIf(Diskon Is Nothing, DBNull.Value, Diskon), _
            IIf(NoPlatKendaraan Is Nothing, DBNull.Value, NoPlatKendaraan), _
            IIf(Status Is Nothing, DBNull.Value, Status), _
            IIf(KodeRestoran Is Nothing, DBNull.Value, KodeRestoran), _
            IIf(WaktuTibaRestoran Is Nothing, DBNull.Value, WaktuTibaRestoran), _
            IIf(KodeJadwalRute Is Nothing, DBNull.Value, KodeJadwalRute), _
            Origin, _
            IIf(OriginRegion Is Nothing, DBNull.Value, OriginRegion), _
            Destination, _
            IIf(DestinationRegion Is Nothing, DBNull.Value, DestinationRegion), _
            IIf(KodeDestinasi Is Nothing, DBNull.Value, KodeDestinasi), _
            IIf(WaktuSampaiRestoranCirebon Is Nothing, DBNull.Value, WaktuSampaiRestoranCirebon), _
            IIf(NextDay Is Nothing, DBNull.Value, NextDay) _
            }
        End Get
    End Property
End Class
