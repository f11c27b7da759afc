''' <summary>
''' Holds one record of twenty-three values, each kept in a private field and exposed through a
''' read/write property with no validation. Each property has a paired read-only IsNull flag that
''' tests the current value against Nothing. RowArray packs all values, in field declaration order,
''' into a new Object array on every read. Some values are replaced with DBNull.Value when unset,
''' and others are passed through as they are. Setters only overwrite their field, so properties can
''' be assigned in any order before RowArray is read.
''' </summary>
Public Class ViewPengirimanPaketRiwayatRow
    ''' <summary>
    ''' String fields start as Nothing, so a newly created row reports True from every string IsNull
    ''' property until a value is assigned.
    ''' </summary>
    Private _NoPengiriman As String = Nothing
    ''' <summary>
    ''' A nullable Date assigned Nothing has no value, and Is Nothing on it is True until a date is
    ''' set.
    ''' </summary>
    Private _TglPengiriman As Date? = Nothing
    Private _TipeCustomer As String = Nothing
    Private _NamaCustomer As String = Nothing
    Private _NamaPenerima As String = Nothing
    Private _AlamatPenerima As String = Nothing
    Private _KodePickup As String = Nothing
    Private _PickupPoint As String = Nothing
    Private _KodeDestinasi As String = Nothing
    Private _DestinationPoint As String = Nothing
    Private _KodeProduk As String = Nothing
    Private _NamaProduk As String = Nothing
    Private _FlagProduk As String = Nothing
    ''' <summary>
    ''' Assigning Nothing to an Int32 stores 0, so Qty starts at 0 rather than at an unset state.
    ''' </summary>
    Private _Qty As Int32 = Nothing
    ''' <summary>
    ''' BeratFinal and TotalBiayaKirim are nullable, so unlike Qty and KoliAkhir they can hold "no
    ''' value" distinct from 0.
    ''' </summary>
    Private _BeratFinal As Decimal? = Nothing
    Private _PaketKonten As String = Nothing
    Private _TotalBiayaKirim As Decimal? = Nothing
    Private _KodeAgen As String = Nothing
    Private _NamaAgenPembuat As String = Nothing
    Private _KodeAgenPenerima As String = Nothing
    Private _NamaAgenPenerima As String = Nothing
    Private _FlagKoli As String = Nothing
    ''' <summary>
    ''' Like _Qty, this Int32 starts at 0 because Nothing converts to the type's default.
    ''' </summary>
    Private _KoliAkhir As Int32 = Nothing

    Public Property NoPengiriman() As String
        Get
            Return _NoPengiriman
        End Get
        Set(ByVal value As String)
            _NoPengiriman = value
        End Set
    End Property
    ''' <summary>
    ''' Every IsNull property in this class follows this pattern: IIf returns an Object, which is
    ''' converted back to Boolean on return.
    ''' </summary>
    Public ReadOnly Property NoPengirimanIsNull() As Boolean
        Get
            ' Both IIf branches are constants, so evaluating both has no side effect; the result
            ' equals the plain Is Nothing test.
            Return IIf(Me.NoPengiriman Is Nothing, True, False)
        End Get
    End Property
    Public Property TglPengiriman() As Date?
        Get
            Return _TglPengiriman
        End Get
        Set(ByVal value As Date?)
            _TglPengiriman = value
        End Set
    End Property
    Public ReadOnly Property TglPengirimanIsNull() As Boolean
        Get
            ' For Date?, Is Nothing is True exactly when the nullable has no value, so a set date
            ' such as midnight still reports False.
            Return IIf(Me.TglPengiriman Is Nothing, True, False)
        End Get
    End Property
    Public Property TipeCustomer() As String
        Get
            Return _TipeCustomer
        End Get
        Set(ByVal value As String)
            _TipeCustomer = value
        End Set
    End Property
    Public ReadOnly Property TipeCustomerIsNull() As Boolean
        Get
            Return IIf(Me.TipeCustomer Is Nothing, True, False)
        End Get
    End Property
    Public Property NamaCustomer() As String
        Get
            Return _NamaCustomer
        End Get
        Set(ByVal value As String)
            _NamaCustomer = value
        End Set
    End Property
    Public ReadOnly Property NamaCustomerIsNull() As Boolean
        Get
            Return IIf(Me.NamaCustomer Is Nothing, True, False)
        End Get
    End Property
    Public Property NamaPenerima() As String
        Get
            Return _NamaPenerima
        End Get
        Set(ByVal value As String)
            _NamaPenerima = value
        End Set
    End Property
    Public ReadOnly Property NamaPenerimaIsNull() As Boolean
        Get
            Return IIf(Me.NamaPenerima Is Nothing, True, False)
        End Get
    End Property
    Public Property AlamatPenerima() As String
        Get
            Return _AlamatPenerima
        End Get
        Set(ByVal value As String)
            _AlamatPenerima = value
        End Set
    End Property
    Public ReadOnly Property AlamatPenerimaIsNull() As Boolean
        Get
            Return IIf(Me.AlamatPenerima Is Nothing, True, False)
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
            Return IIf(Me.KodePickup Is Nothing, True, False)
        End Get
    End Property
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
            Return IIf(Me.KodeDestinasi Is Nothing, True, False)
        End Get
    End Property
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
            Return IIf(Me.KodeProduk Is Nothing, True, False)
        End Get
    End Property
    Public Property NamaProduk() As String
        Get
            Return _NamaProduk
        End Get
        Set(ByVal value As String)
            _NamaProduk = value
        End Set
    End Property
    Public ReadOnly Property NamaProdukIsNull() As Boolean
        Get
            Return IIf(Me.NamaProduk Is Nothing, True, False)
        End Get
    End Property
    Public Property FlagProduk() As String
        Get
            Return _FlagProduk
        End Get
        Set(ByVal value As String)
            _FlagProduk = value
        End Set
    End Property
    Public ReadOnly Property FlagProdukIsNull() As Boolean
        Get
            Return IIf(Me.FlagProduk Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Qty is a plain Int32 with no unset state; any value, including 0 or a negative number, is
    ''' stored unchanged.
    ''' </summary>
    Public Property Qty() As Int32
        Get
            Return _Qty
        End Get
        Set(ByVal value As Int32)
            _Qty = value
        End Set
    End Property
    Public ReadOnly Property QtyIsNull() As Boolean
        Get
            ' CObj boxes the Int32, and a boxed value is never Nothing, so this returns False for
            ' every Qty, including 0.
            Return IIf(CObj(Me.Qty) Is Nothing, True, False)
        End Get
    End Property
    Public Property BeratFinal() As Decimal?
        Get
            Return _BeratFinal
        End Get
        Set(ByVal value As Decimal?)
            _BeratFinal = value
        End Set
    End Property
    Public ReadOnly Property BeratFinalIsNull() As Boolean
        Get
            ' True only when BeratFinal holds no value; a stored weight of 0 reports False.
            Return IIf(Me.BeratFinal Is Nothing, True, False)
        End Get
    End Property
    Public Property PaketKonten() As String
        Get
            Return _PaketKonten
        End Get
        Set(ByVal value As String)
            _PaketKonten = value
        End Set
    End Property
    Public ReadOnly Property PaketKontenIsNull() As Boolean
        Get
            Return IIf(Me.PaketKonten Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Being nullable, TotalBiayaKirim is the one amount that RowArray can turn into DBNull.Value
    ''' when unset.
    ''' </summary>
    Public Property TotalBiayaKirim() As Decimal?
        Get
            Return _TotalBiayaKirim
        End Get
        Set(ByVal value As Decimal?)
            _TotalBiayaKirim = value
        End Set
    End Property
    Public ReadOnly Property TotalBiayaKirimIsNull() As Boolean
        Get
            ' Same nullable test as BeratFinalIsNull: a total of 0 is a value and reports False.
            Return IIf(Me.TotalBiayaKirim Is Nothing, True, False)
        End Get
    End Property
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
    Public Property NamaAgenPembuat() As String
        Get
            Return _NamaAgenPembuat
        End Get
        Set(ByVal value As String)
            _NamaAgenPembuat = value
        End Set
    End Property
    Public ReadOnly Property NamaAgenPembuatIsNull() As Boolean
        Get
            Return IIf(Me.NamaAgenPembuat Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeAgenPenerima() As String
        Get
            Return _KodeAgenPenerima
        End Get
        Set(ByVal value As String)
            _KodeAgenPenerima = value
        End Set
    End Property
    Public ReadOnly Property KodeAgenPenerimaIsNull() As Boolean
        Get
            Return IIf(Me.KodeAgenPenerima Is Nothing, True, False)
        End Get
    End Property
    Public Property NamaAgenPenerima() As String
        Get
            Return _NamaAgenPenerima
        End Get
        Set(ByVal value As String)
            _NamaAgenPenerima = value
        End Set
    End Property
    Public ReadOnly Property NamaAgenPenerimaIsNull() As Boolean
        Get
            Return IIf(Me.NamaAgenPenerima Is Nothing, True, False)
        End Get
    End Property
    Public Property FlagKoli() As String
        Get
            Return _FlagKoli
        End Get
        Set(ByVal value As String)
            _FlagKoli = value
        End Set
    End Property
    Public ReadOnly Property FlagKoliIsNull() As Boolean
        Get
            Return IIf(Me.FlagKoli Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' KoliAkhir behaves like Qty: no unset state, starting at 0.
    ''' </summary>
    Public Property KoliAkhir() As Int32
        Get
            Return _KoliAkhir
        End Get
        Set(ByVal value As Int32)
            _KoliAkhir = value
        End Set
    End Property
    Public ReadOnly Property KoliAkhirIsNull() As Boolean
        Get
            ' As with QtyIsNull, the boxed Int32 is never Nothing, so this returns False for every
            ' KoliAkhir value.
            Return IIf(CObj(Me.KoliAkhir) Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' A new array is built on each read, so later changes to the row's properties do not alter an
    ''' array already returned.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' The element order matches the field declarations: index 0 is NoPengiriman, 13 is
            ' Qty, 16 is TotalBiayaKirim and 22 is KoliAkhir. Unset TglPengiriman, TipeCustomer,
            ' NamaCustomer, NamaPenerima, AlamatPenerima, KodePickup, KodeDestinasi, KodeProduk,
            ' TotalBiayaKirim, KodeAgen, KodeAgenPenerima and FlagKoli become DBNull.Value.
            ' NoPengiriman, PickupPoint, DestinationPoint, NamaProduk, FlagProduk, PaketKonten,
            ' NamaAgenPembuat and NamaAgenPenerima stay Nothing when unset. An unset BeratFinal
            ' boxes to Nothing. For example, a new row yields DBNull.Value at index 16 but 0 at
            ' index 13. After TotalBiayaKirim = 15000, index 16 holds a boxed Decimal 15000. Qty
            ' and KoliAkhir can never become DBNull.Value.
            Return New Object() {Me.NoPengiriman,
                                 IIf(Me.TglPengiriman Is Nothing, DBNull.Value, Me.TglPengiriman),
                                 IIf(Me.TipeCustomer Is Nothing, DBNull.Value, Me.TipeCustomer),
                                 IIf(Me.NamaCustomer Is Nothing, DBNull.Value, Me.NamaCustomer),
                                 IIf(Me.NamaPenerima Is Nothing, DBNull.Value, Me.NamaPenerima),
                                 IIf(Me.AlamatPenerima Is Nothing, DBNull.Value, Me.AlamatPenerima),
                                 IIf(Me.KodePickup Is Nothing, DBNull.Value, Me.KodePickup),
                                 Me.PickupPoint,
                                 IIf(Me.KodeDestinasi Is Nothing, DBNull.Value, Me.KodeDestinasi),
                                 Me.DestinationPoint,
                                 IIf(Me.KodeProduk Is Nothing, DBNull.Value, Me.KodeProduk),
                                 Me.NamaProduk,
                                 Me.FlagProduk,
                                 Me.Qty,
                                 Me.BeratFinal,
                                 Me.PaketKonten,
                                 IIf(Me.TotalBiayaKirim Is Nothing, DBNull.Value, Me.TotalBiayaKirim),
                                 IIf(Me.KodeAgen Is Nothing, DBNull.Value, Me.KodeAgen),
                                 Me.NamaAgenPembuat,
                                 IIf(Me.KodeAgenPenerima Is Nothing, DBNull.Value, Me.KodeAgenPenerima),
                                 Me.NamaAgenPenerima,
                                 IIf(Me.FlagKoli Is Nothing, DBNull.Value, Me.FlagKoli),
                                 Me.KoliAkhir}
        End Get
    End Property
End Class
