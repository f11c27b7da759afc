''' <summary>
''' Holds one trip as loose, unchecked fields. A new instance starts with every field at Nothing, so
''' every IsNull property reads True until the field is set.
''' </summary>
Public Class ViewTripRow

    ''' <summary>
    ''' Backing field for index 0 of RowArray. It is copied into the array as it stands, so an unset
    ''' value appears there as Nothing rather than DBNull.Value.
    ''' </summary>
    Private _KodePerjalanan As String = Nothing
    Public Property KodePerjalanan As String
        Get
            ' IsNull and RowArray both read this property rather than the backing field, so any
            ' logic added to a getter here also changes what they report.
            Return _KodePerjalanan
        End Get
        Set(value As String)
            ' Stored without trimming or format checks. Assigning Nothing later clears the field,
            ' and KodePerjalananIsNull returns True again.
            _KodePerjalanan = value
        End Set
    End Property

    ''' <summary>
    ''' Only Nothing counts as empty here. An empty or blank string reads as present. This pattern
    ''' repeats for every field. IIf returns Object, so the result is a boxed Boolean converted back
    ''' on return, which compiles only while Option Strict is Off.
    ''' </summary>
    Public ReadOnly Property KodePerjalananIsNull As Boolean
        Get
            Return IIf(KodePerjalanan Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 1 of RowArray. It is passed through unchanged like index 0, so an unset value reaches
    ''' the array as Nothing.
    ''' </summary>
    Private _KodeRute As String = Nothing
    Public Property KodeRute As String
        Get
            ' RowArray builds a new array on every read through these getters, so a later change
            ' to KodeRute shows only in arrays taken after it.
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

    ''' <summary>
    ''' Index 2 of RowArray, with the same Nothing pass-through as indices 0 and 1.
    ''' </summary>
    Private _KodeBus As String = Nothing
    Public Property KodeBus As String
        Get
            Return _KodeBus
        End Get
        Set(value As String)
            _KodeBus = value
        End Set
    End Property

    Public ReadOnly Property KodeBusIsNull As Boolean
        Get
            Return IIf(KodeBus Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 3 of RowArray. It is passed through unchanged, so a missing value is Nothing in the
    ''' array.
    ''' </summary>
    Private _KodeDriver As String = Nothing
    Public Property KodeDriver As String
        Get
            Return _KodeDriver
        End Get
        Set(value As String)
            _KodeDriver = value
        End Set
    End Property

    Public ReadOnly Property KodeDriverIsNull As Boolean
        Get
            Return IIf(KodeDriver Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 4 of RowArray. Nothing in this class compares it with KodeDriver, so both may hold the
    ''' same code, or either may be unset on its own.
    ''' </summary>
    Private _KodeDriver2 As String = Nothing
    Public Property KodeDriver2 As String
        Get
            Return _KodeDriver2
        End Get
        Set(value As String)
            _KodeDriver2 = value
        End Set
    End Property

    Public ReadOnly Property KodeDriver2IsNull As Boolean
        Get
            ' Reads only KodeDriver2, so a row with KodeDriver set and KodeDriver2 unset still
            ' reports True here.
            Return IIf(KodeDriver2 Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 5 of RowArray, and the last of the six leading entries written without DBNull.Value
    ''' substitution.
    ''' </summary>
    Private _KodeKenek As String = Nothing
    Public Property KodeKenek As String
        Get
            Return _KodeKenek
        End Get
        Set(value As String)
            _KodeKenek = value
        End Set
    End Property

    Public ReadOnly Property KodeKenekIsNull As Boolean
        Get
            Return IIf(KodeKenek Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 6 of RowArray. After WaktuKeberangkatan = Nothing the entry reads DBNull.Value. After
    ''' it is set to a date, the entry holds that Date boxed.
    ''' </summary>
    Private _WaktuKeberangkatan As System.Nullable(Of Date) = Nothing
    Public Property WaktuKeberangkatan As System.Nullable(Of Date)
        Get
            Return _WaktuKeberangkatan
        End Get
        Set(value As System.Nullable(Of Date))
            _WaktuKeberangkatan = value
        End Set
    End Property

    Public ReadOnly Property WaktuKeberangkatanIsNull As Boolean
        Get
            ' For a Nullable(Of Date), Is Nothing is True exactly when the value has no HasValue.
            ' A set value, even Date.MinValue, reads as present.
            Return IIf(WaktuKeberangkatan Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 7 of RowArray. There is no ordering check against WaktuKeberangkatan, so an arrival
    ''' earlier than the departure is stored as given.
    ''' </summary>
    Private _WaktuSampai As System.Nullable(Of Date) = Nothing
    Public Property WaktuSampai As System.Nullable(Of Date)
        Get
            Return _WaktuSampai
        End Get
        Set(value As System.Nullable(Of Date))
            _WaktuSampai = value
        End Set
    End Property

    Public ReadOnly Property WaktuSampaiIsNull As Boolean
        Get
            Return IIf(WaktuSampai Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 8 of RowArray, and the first string entry that RowArray turns into DBNull.Value when
    ''' it is Nothing.
    ''' </summary>
    Private _Catatan As String = Nothing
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

    ''' <summary>
    ''' Index 9 of RowArray, stored as a string next to the Nullable(Of Date) CO at index 10.
    ''' </summary>
    Private _CB As String = Nothing
    Public Property CB As String
        Get
            Return _CB
        End Get
        Set(value As String)
            _CB = value
        End Set
    End Property

    Public ReadOnly Property CBIsNull As Boolean
        Get
            Return IIf(CB Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 10 of RowArray. A set value is boxed as a Date, and an unset one becomes DBNull.Value.
    ''' </summary>
    Private _CO As System.Nullable(Of Date) = Nothing
    Public Property CO As System.Nullable(Of Date)
        Get
            Return _CO
        End Get
        Set(value As System.Nullable(Of Date))
            _CO = value
        End Set
    End Property

    ''' <summary>
    ''' Same Nullable check as WaktuKeberangkatanIsNull: True only while CO has no value.
    ''' </summary>
    Public ReadOnly Property COIsNull As Boolean
        Get
            Return IIf(CO Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 11 of RowArray, converted to DBNull.Value when unset.
    ''' </summary>
    Private _MB As String = Nothing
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

    ''' <summary>
    ''' Index 12 of RowArray, another Nullable(Of Date) that becomes DBNull.Value when it has no
    ''' value.
    ''' </summary>
    Private _MO As System.Nullable(Of Date) = Nothing
    Public Property MO As System.Nullable(Of Date)
        Get
            Return _MO
        End Get
        Set(value As System.Nullable(Of Date))
            _MO = value
        End Set
    End Property

    Public ReadOnly Property MOIsNull As Boolean
        Get
            Return IIf(MO Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 13 of RowArray. It is kept as free text beside KodeDriver, and nothing here keeps the
    ''' name and the code consistent.
    ''' </summary>
    Private _NamaSupir As String = Nothing
    Public Property NamaSupir As String
        Get
            Return _NamaSupir
        End Get
        Set(value As String)
            _NamaSupir = value
        End Set
    End Property

    Public ReadOnly Property NamaSupirIsNull As Boolean
        Get
            Return IIf(NamaSupir Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 14 of RowArray. It is stored separately from KodeKenek, with no link checked between
    ''' the two.
    ''' </summary>
    Private _NamaKenek As String = Nothing
    Public Property NamaKenek As String
        Get
            Return _NamaKenek
        End Get
        Set(value As String)
            _NamaKenek = value
        End Set
    End Property

    Public ReadOnly Property NamaKenekIsNull As Boolean
        Get
            Return IIf(NamaKenek Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 15 of RowArray, converted to DBNull.Value when unset.
    ''' </summary>
    Private _ServiceRoute As String = Nothing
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

    ''' <summary>
    ''' No range is enforced on Harga or Diskon. Negative or zero values are stored and written out
    ''' unchanged.
    ''' </summary>
    Private _Harga As System.Nullable(Of Decimal) = Nothing
    ''' <summary>
    ''' Index 16 of RowArray. For example, Harga = 150000D with Diskon unset gives 150000D at index
    ''' 16 and DBNull.Value at index 17. Nothing here subtracts one from the other or applies the
    ''' discount.
    ''' </summary>
    Public Property Harga As System.Nullable(Of Decimal)
        Get
            Return _Harga
        End Get
        Set(value As System.Nullable(Of Decimal))
            _Harga = value
        End Set
    End Property

    ''' <summary>
    ''' Is Nothing on a Nullable(Of Decimal) is True only without a value, so Harga = 0D makes
    ''' HargaIsNull False and puts 0D, not DBNull.Value, at index 16.
    ''' </summary>
    Public ReadOnly Property HargaIsNull As Boolean
        Get
            Return IIf(Harga Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 17 of RowArray, stored independently of Harga.
    ''' </summary>
    Private _Diskon As System.Nullable(Of Decimal) = Nothing
    Public Property Diskon As System.Nullable(Of Decimal)
        Get
            Return _Diskon
        End Get
        Set(value As System.Nullable(Of Decimal))
            _Diskon = value
        End Set
    End Property

    Public ReadOnly Property DiskonIsNull As Boolean
        Get
            Return IIf(Diskon Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 18 of RowArray, converted to DBNull.Value when unset.
    ''' </summary>
    Private _NoPlatKendaraan As String = Nothing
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

    ''' <summary>
    ''' Index 19 of RowArray. Any string is accepted, and no set of allowed values is checked here.
    ''' </summary>
    Private _Status As String = Nothing
    Public Property Status As String
        Get
            Return _Status
        End Get
        Set(value As String)
            _Status = value
        End Set
    End Property

    Public ReadOnly Property StatusIsNull As Boolean
        Get
            Return IIf(Status Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 20 of RowArray, converted to DBNull.Value when unset.
    ''' </summary>
    Private _KodeRestoran As String = Nothing
    Public Property KodeRestoran As String
        Get
            Return _KodeRestoran
        End Get
        Set(value As String)
            _KodeRestoran = value
        End Set
    End Property

    Public ReadOnly Property KodeRestoranIsNull As Boolean
        Get
            Return IIf(KodeRestoran Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 21 of RowArray, a Nullable(Of Date) that becomes DBNull.Value when unset. It is
    ''' independent of KodeRestoran, so a time can be set without a code.
    ''' </summary>
    Private _WaktuTibaRestoran As System.Nullable(Of Date) = Nothing
    Public Property WaktuTibaRestoran As System.Nullable(Of Date)
        Get
            Return _WaktuTibaRestoran
        End Get
        Set(value As System.Nullable(Of Date))
            _WaktuTibaRestoran = value
        End Set
    End Property

    Public ReadOnly Property WaktuTibaRestoranIsNull As Boolean
        Get
            Return IIf(WaktuTibaRestoran Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 22 of RowArray, converted to DBNull.Value when unset.
    ''' </summary>
    Private _KodeJadwalRute As String = Nothing
    Public Property KodeJadwalRute As String
        Get
            Return _KodeJadwalRute
        End Get
        Set(value As String)
            _KodeJadwalRute = value
        End Set
    End Property

    Public ReadOnly Property KodeJadwalRuteIsNull As Boolean
        Get
            Return IIf(KodeJadwalRute Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 23 of RowArray. It is passed through like indices 0 to 5, so a consumer reading this
    ''' slot can get Nothing where the neighbouring slots give DBNull.Value.
    ''' </summary>
    Private _Origin As String = Nothing
    Public Property Origin As String
        Get
            Return _Origin
        End Get
        Set(value As String)
            _Origin = value
        End Set
    End Property

    Public ReadOnly Property OriginIsNull As Boolean
        Get
            Return IIf(Origin Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 24 of RowArray. It is converted to DBNull.Value when unset, even though Origin beside
    ''' it is not.
    ''' </summary>
    Private _OriginRegion As String = Nothing
    Public Property OriginRegion As String
        Get
            Return _OriginRegion
        End Get
        Set(value As String)
            _OriginRegion = value
        End Set
    End Property

    Public ReadOnly Property OriginRegionIsNull As Boolean
        Get
            Return IIf(OriginRegion Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 25 of RowArray, passed through unchanged like Origin, so an unset value stays Nothing.
    ''' </summary>
    Private _Destination As String = Nothing
    Public Property Destination As String
        Get
            Return _Destination
        End Get
        Set(value As String)
            _Destination = value
        End Set
    End Property

    Public ReadOnly Property DestinationIsNull As Boolean
        Get
            Return IIf(Destination Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 26 of RowArray, converted to DBNull.Value when unset.
    ''' </summary>
    Private _DestinationRegion As String = Nothing
    Public Property DestinationRegion As String
        Get
            Return _DestinationRegion
        End Get
        Set(value As String)
            _DestinationRegion = value
        End Set
    End Property

    Public ReadOnly Property DestinationRegionIsNull As Boolean
        Get
            Return IIf(DestinationRegion Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 27 of RowArray. It is kept separate from Destination, and nothing here checks that the
    ''' two agree.
    ''' </summary>
    Private _KodeDestinasi As String = Nothing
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

    ''' <summary>
    ''' Unlike the other times, this one is kept as text. Nothing parses or checks its format, so
    ''' whatever string is set goes straight into the row.
    ''' </summary>
    Private _WaktuSampaiRestoranCirebon As String = Nothing
    ''' <summary>
    ''' Index 28 of RowArray. A set value lands in the array as a String, unlike the Date entries at
    ''' indices 6, 7, 10, 12 and 21.
    ''' </summary>
    Public Property WaktuSampaiRestoranCirebon As String
        Get
            Return _WaktuSampaiRestoranCirebon
        End Get
        Set(value As String)
            _WaktuSampaiRestoranCirebon = value
        End Set
    End Property

    Public ReadOnly Property WaktuSampaiRestoranCirebonIsNull As Boolean
        Get
            Return IIf(WaktuSampaiRestoranCirebon Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' NextDay is a plain string, not a Boolean. Any value, including an empty string, counts as
    ''' present.
    ''' </summary>
    Private _NextDay As String = Nothing
    ''' <summary>
    ''' Index 29 of RowArray, converted to DBNull.Value when unset.
    ''' </summary>
    Public Property NextDay As String
        Get
            Return _NextDay
        End Get
        Set(value As String)
            _NextDay = value
        End Set
    End Property

    Public ReadOnly Property NextDayIsNull As Boolean
        Get
            Return IIf(NextDay Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 30, the last entry of RowArray. Appending a new field after it keeps indices 0 to 30
    ''' where consumers read them.
    ''' </summary>
    Private _TipeBangku As String = Nothing
    Public Property TipeBangku As String
        Get
            Return _TipeBangku
        End Get
        Set(value As String)
            _TipeBangku = value
        End Set
    End Property

    Public ReadOnly Property TipeBangkuIsNull As Boolean
        Get
            Return IIf(TipeBangku Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' The array has no column names, so any consumer can only match values by position. The order
    ''' below is the contract: 31 entries, starting with KodePerjalanan at index 0 and ending with
    ''' TipeBangku at index 30. Inserting, removing or reordering an entry shifts every later value
    ''' into the wrong column.
    ''' </summary>
    ReadOnly Property RowArray() As Object()
        Get
            ' KodePerjalanan, KodeRute, KodeBus, KodeDriver, KodeDriver2, KodeKenek, Origin and
            ' Destination go in as they stand, with no DBNull.Value substitution. An unset one of
            ' these stays Nothing in the array. All other entries turn Nothing into DBNull.Value.
            ' A set Nullable value is boxed as its plain type, so WaktuKeberangkatan becomes a
            ' Date and Harga a Decimal. IIf evaluates both branches every time, which costs
            ' nothing here because the branches only read fields.
            Return New Object() _
            {KodePerjalanan, _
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
             IIf(NextDay Is Nothing, DBNull.Value, NextDay), _
             IIf(TipeBangku Is Nothing, DBNull.Value, TipeBangku)}
        End Get
    End Property

End Class
