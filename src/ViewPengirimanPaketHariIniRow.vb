Imports System.Data.SqlClient
''' <summary>
''' One shipment as a plain record with settable fields. Each field has an IsNull companion, and
''' RowArray flattens all fields into one positional row.
''' </summary>
Public Class ViewPengirimanPaketHariIniRow
    ''' <summary>
    ''' Every field starts as Nothing, and no setter checks or trims its value, so callers fill a
    ''' row one property at a time. RowArray copies NoPengiriman into index 0 without the IIf
    ''' wrapper, so an unset shipment number reaches that column as Nothing itself rather than as
    ''' DBNull.Value.
    ''' </summary>
    Dim _NoPengiriman As String = Nothing
    ''' <summary>
    ''' A Nullable with no value here means no shipment date. RowArray turns that state into
    ''' DBNull.Value at index 1, and a set date arrives there as a plain DateTime.
    ''' </summary>
    Dim _TglPengiriman As Nullable(Of DateTime) = Nothing
    Dim _TipeCustomer As String = Nothing
    Dim _NamaCustomer As String = Nothing
    Dim _NamaPenerima As String = Nothing
    Dim _AlamatPenerima As String = Nothing
    Dim _KodePickup As String = Nothing
    ''' <summary>
    ''' PickupPoint goes into RowArray unwrapped, like DestinationPoint, NamaProduk, FlagProduk,
    ''' PaketKonten, NamaAgenPembuat and NamaAgenPenerima. When unset, each of their columns
    ''' receives Nothing rather than DBNull.Value, unlike their neighbours wrapped in IIf.
    ''' </summary>
    Dim _PickupPoint As String = Nothing
    Dim _KodeDestinasi As String = Nothing
    Dim _DestinationPoint As String = Nothing
    Dim _KodeProduk As String = Nothing
    Dim _NamaProduk As String = Nothing
    Dim _FlagProduk As String = Nothing
    ''' <summary>
    ''' Assigning Nothing to an Integer gives 0, so Qty starts at 0 rather than empty.
    ''' </summary>
    Dim _Qty As Integer = Nothing
    ''' <summary>
    ''' BeratFinal is also placed in RowArray unwrapped, at index 14. An empty Nullable boxes to
    ''' Nothing, so an unknown weight reaches the column as Nothing, while a weight such as 2.5
    ''' arrives as a Decimal.
    ''' </summary>
    Dim _BeratFinal As Nullable(Of Decimal) = Nothing
    Dim _PaketKonten As String = Nothing
    ''' <summary>
    ''' Unlike BeratFinal, this cost is wrapped in IIf in RowArray, so an unset cost becomes
    ''' DBNull.Value at index 16.
    ''' </summary>
    Dim _TotalBiayaKirim As Nullable(Of Decimal) = Nothing
    Dim _KodeAgen As String = Nothing
    Dim _NamaAgenPembuat As String = Nothing
    Dim _KodeAgenPenerima As String = Nothing
    Dim _NamaAgenPenerima As String = Nothing
    Dim _FlagKoli As String = Nothing
    ''' <summary>
    ''' As with Qty, Nothing on an Integer gives 0, so KoliAkhir starts at 0.
    ''' </summary>
    Dim _KoliAkhir As Integer = Nothing

    ''' <summary>
    ''' Each property reads and writes its backing field directly, with no change notification. A
    ''' caller that has already built RowArray keeps the old values until it reads RowArray again.
    ''' </summary>
    Public Property NoPengiriman() As String
        Get
            Return Me._NoPengiriman
        End Get
        Set(ByVal Value As String)
            ' The reference is stored as given. Assigning Nothing later returns the field to the
            ' unset state, while assigning an empty string keeps it set.
            Me._NoPengiriman = Value
        End Set
    End Property
    ''' <summary>
    ''' True only when the value is Nothing. An empty string counts as a value and gives False. The
    ''' other string IsNull properties follow the same rule.
    ''' </summary>
    Public ReadOnly Property NoPengirimanIsNull() As Boolean
        Get
            ' IIf yields Object, and the return narrows it to Boolean, which compiles only with
            ' Option Strict Off. Every IsNull property in the class relies on the same narrowing.
            Return IIf(Me.NoPengiriman Is Nothing, True, False)
        End Get
    End Property
    Public Property TglPengiriman() As Nullable(Of DateTime)
        Get
            Return Me._TglPengiriman
        End Get
        Set(ByVal Value As Nullable(Of DateTime))
            ' Assigning Nothing here leaves the Nullable without a value. TglPengirimanIsNull then
            ' reports True again.
            Me._TglPengiriman = Value
        End Set
    End Property
    ''' <summary>
    ''' For a Nullable, Is Nothing is True exactly when no value has been set. BeratFinalIsNull and
    ''' TotalBiayaKirimIsNull work the same way.
    ''' </summary>
    Public ReadOnly Property TglPengirimanIsNull() As Boolean
        Get
            Return IIf(Me.TglPengiriman Is Nothing, True, False)
        End Get
    End Property
    Public Property TipeCustomer() As String
        Get
            Return Me._TipeCustomer
        End Get
        Set(ByVal Value As String)
            Me._TipeCustomer = Value
        End Set
    End Property
    Public ReadOnly Property TipeCustomerIsNull() As Boolean
        Get
            Return IIf(Me.TipeCustomer Is Nothing, True, False)
        End Get
    End Property
    Public Property NamaCustomer() As String
        Get
            Return Me._NamaCustomer
        End Get
        Set(ByVal Value As String)
            Me._NamaCustomer = Value
        End Set
    End Property
    Public ReadOnly Property NamaCustomerIsNull() As Boolean
        Get
            Return IIf(Me.NamaCustomer Is Nothing, True, False)
        End Get
    End Property
    Public Property NamaPenerima() As String
        Get
            Return Me._NamaPenerima
        End Get
        Set(ByVal Value As String)
            Me._NamaPenerima = Value
        End Set
    End Property
    Public ReadOnly Property NamaPenerimaIsNull() As Boolean
        Get
            Return IIf(Me.NamaPenerima Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' AlamatPenerima is wrapped in IIf in RowArray at index 5, so an unset address becomes
    ''' DBNull.Value there.
    ''' </summary>
    Public Property AlamatPenerima() As String
        Get
            Return Me._AlamatPenerima
        End Get
        Set(ByVal Value As String)
            Me._AlamatPenerima = Value
        End Set
    End Property
    Public ReadOnly Property AlamatPenerimaIsNull() As Boolean
        Get
            Return IIf(Me.AlamatPenerima Is Nothing, True, False)
        End Get
    End Property
    Public Property KodePickup() As String
        Get
            Return Me._KodePickup
        End Get
        Set(ByVal Value As String)
            Me._KodePickup = Value
        End Set
    End Property
    Public ReadOnly Property KodePickupIsNull() As Boolean
        Get
            Return IIf(Me.KodePickup Is Nothing, True, False)
        End Get
    End Property
    Public Property PickupPoint() As String
        Get
            Return Me._PickupPoint
        End Get
        Set(ByVal Value As String)
            Me._PickupPoint = Value
        End Set
    End Property
    Public ReadOnly Property PickupPointIsNull() As Boolean
        Get
            Return IIf(Me.PickupPoint Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeDestinasi() As String
        Get
            Return Me._KodeDestinasi
        End Get
        Set(ByVal Value As String)
            Me._KodeDestinasi = Value
        End Set
    End Property
    Public ReadOnly Property KodeDestinasiIsNull() As Boolean
        Get
            Return IIf(Me.KodeDestinasi Is Nothing, True, False)
        End Get
    End Property
    Public Property DestinationPoint() As String
        Get
            Return Me._DestinationPoint
        End Get
        Set(ByVal Value As String)
            Me._DestinationPoint = Value
        End Set
    End Property
    Public ReadOnly Property DestinationPointIsNull() As Boolean
        Get
            Return IIf(Me.DestinationPoint Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' KodeProduk sits at index 10 of RowArray and is wrapped, while the NamaProduk and FlagProduk
    ''' entries that follow it are not.
    ''' </summary>
    Public Property KodeProduk() As String
        Get
            Return Me._KodeProduk
        End Get
        Set(ByVal Value As String)
            Me._KodeProduk = Value
        End Set
    End Property
    Public ReadOnly Property KodeProdukIsNull() As Boolean
        Get
            Return IIf(Me.KodeProduk Is Nothing, True, False)
        End Get
    End Property
    Public Property NamaProduk() As String
        Get
            Return Me._NamaProduk
        End Get
        Set(ByVal Value As String)
            Me._NamaProduk = Value
        End Set
    End Property
    Public ReadOnly Property NamaProdukIsNull() As Boolean
        Get
            Return IIf(Me.NamaProduk Is Nothing, True, False)
        End Get
    End Property
    Public Property FlagProduk() As String
        Get
            Return Me._FlagProduk
        End Get
        Set(ByVal Value As String)
            Me._FlagProduk = Value
        End Set
    End Property
    Public ReadOnly Property FlagProdukIsNull() As Boolean
        Get
            Return IIf(Me.FlagProduk Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Any Integer is accepted, including 0 and negatives. Because the field starts at 0, a row
    ''' whose Qty was never assigned looks the same as one explicitly set to 0, and both reach index
    ''' 13 of RowArray as a boxed 0.
    ''' </summary>
    Public Property Qty() As Integer
        Get
            Return Me._Qty
        End Get
        Set(ByVal Value As Integer)
            Me._Qty = Value
        End Set
    End Property
    Public ReadOnly Property QtyIsNull() As Boolean
        Get
            ' CObj boxes the Integer into a new object, and a boxed Integer is never Nothing. So
            ' this returns False for every row, including one where Qty was never assigned.
            Return IIf(CObj(Me.Qty) Is Nothing, True, False)
        End Get
    End Property
    Public Property BeratFinal() As Nullable(Of Decimal)
        Get
            Return Me._BeratFinal
        End Get
        Set(ByVal Value As Nullable(Of Decimal))
            Me._BeratFinal = Value
        End Set
    End Property
    Public ReadOnly Property BeratFinalIsNull() As Boolean
        Get
            Return IIf(Me.BeratFinal Is Nothing, True, False)
        End Get
    End Property
    Public Property PaketKonten() As String
        Get
            Return Me._PaketKonten
        End Get
        Set(ByVal Value As String)
            Me._PaketKonten = Value
        End Set
    End Property
    Public ReadOnly Property PaketKontenIsNull() As Boolean
        Get
            Return IIf(Me.PaketKonten Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' RowArray reads this through its Nullable. A set cost such as 12500.00 is boxed as its
    ''' Decimal value, and an empty one is replaced by DBNull.Value.
    ''' </summary>
    Public Property TotalBiayaKirim() As Nullable(Of Decimal)
        Get
            Return Me._TotalBiayaKirim
        End Get
        Set(ByVal Value As Nullable(Of Decimal))
            Me._TotalBiayaKirim = Value
        End Set
    End Property
    Public ReadOnly Property TotalBiayaKirimIsNull() As Boolean
        Get
            Return IIf(Me.TotalBiayaKirim Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' KodeAgen is wrapped in RowArray at index 17, but NamaAgenPembuat right after it at index 18
    ''' is not. A row with an unknown agent can therefore hold DBNull.Value and Nothing side by
    ''' side.
    ''' </summary>
    Public Property KodeAgen() As String
        Get
            Return Me._KodeAgen
        End Get
        Set(ByVal Value As String)
            Me._KodeAgen = Value
        End Set
    End Property
    Public ReadOnly Property KodeAgenIsNull() As Boolean
        Get
            Return IIf(Me.KodeAgen Is Nothing, True, False)
        End Get
    End Property
    Public Property NamaAgenPembuat() As String
        Get
            Return Me._NamaAgenPembuat
        End Get
        Set(ByVal Value As String)
            Me._NamaAgenPembuat = Value
        End Set
    End Property
    Public ReadOnly Property NamaAgenPembuatIsNull() As Boolean
        Get
            Return IIf(Me.NamaAgenPembuat Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' KodeAgenPenerima follows the same pattern at indexes 19 and 20. The code is wrapped and
    ''' becomes DBNull.Value when unset, while NamaAgenPenerima passes through as is.
    ''' </summary>
    Public Property KodeAgenPenerima() As String
        Get
            Return Me._KodeAgenPenerima
        End Get
        Set(ByVal Value As String)
            Me._KodeAgenPenerima = Value
        End Set
    End Property
    Public ReadOnly Property KodeAgenPenerimaIsNull() As Boolean
        Get
            Return IIf(Me.KodeAgenPenerima Is Nothing, True, False)
        End Get
    End Property
    Public Property NamaAgenPenerima() As String
        Get
            Return Me._NamaAgenPenerima
        End Get
        Set(ByVal Value As String)
            Me._NamaAgenPenerima = Value
        End Set
    End Property
    Public ReadOnly Property NamaAgenPenerimaIsNull() As Boolean
        Get
            Return IIf(Me.NamaAgenPenerima Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' FlagKoli fills index 21 of RowArray and is wrapped, so an unset flag becomes DBNull.Value.
    ''' </summary>
    Public Property FlagKoli() As String
        Get
            Return Me._FlagKoli
        End Get
        Set(ByVal Value As String)
            Me._FlagKoli = Value
        End Set
    End Property
    Public ReadOnly Property FlagKoliIsNull() As Boolean
        Get
            Return IIf(Me.FlagKoli Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' KoliAkhir is the last entry of RowArray, at index 22, and always arrives as a boxed Integer.
    ''' A never-assigned value appears there as 0.
    ''' </summary>
    Public Property KoliAkhir() As Integer
        Get
            Return Me._KoliAkhir
        End Get
        Set(ByVal Value As Integer)
            ' As with Qty, every Integer is accepted, and setting 0 cannot be told apart from
            ' leaving the field at its starting value.
            Me._KoliAkhir = Value
        End Set
    End Property
    Public ReadOnly Property KoliAkhirIsNull() As Boolean
        Get
            ' The boxed Integer is never Nothing, so, like QtyIsNull, this returns False for every
            ' row whatever KoliAkhir holds.
            Return IIf(CObj(Me.KoliAkhir) Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Positions in this array are column positions in the row it fills. Inserting, removing or
    ''' reordering an entry shifts every later column, so the receiving table's columns must change
    ''' in step. There are twenty-three entries, one per field, in the order the fields are
    ''' declared.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' IIf returns Object and evaluates both branches before choosing. Here both branches
            ' are plain property reads, so evaluating both has no side effect. A Nullable that
            ' holds a value boxes to its underlying DateTime or Decimal, so a cost of 12500.00
            ' arrives as a Decimal, not as a Nullable wrapper. Entries wrapped in IIf become
            ' DBNull.Value when empty, which is how a data row stores a missing value.
            Return New Object() {	NoPengiriman	,IIf(Me.TglPengiriman Is Nothing, DBNull.Value, Me.TglPengiriman)	,IIf(Me.TipeCustomer Is Nothing, DBNull.Value, Me.TipeCustomer)	,IIf(Me.NamaCustomer Is Nothing, DBNull.Value, Me.NamaCustomer)	,IIf(Me.NamaPenerima Is Nothing, DBNull.Value, Me.NamaPenerima)	,	IIf(Me.AlamatPenerima Is Nothing, DBNull.Value, Me.AlamatPenerima)	,IIf(Me.KodePickup Is Nothing, DBNull.Value, Me.KodePickup)	,	PickupPoint	,	IIf(Me.KodeDestinasi Is Nothing, DBNull.Value, Me.KodeDestinasi)	,	DestinationPoint	,IIf(Me.KodeProduk Is Nothing, DBNull.Value, Me.KodeProduk)	,	NamaProduk	,	FlagProduk	,	Qty	,	BeratFinal	,	PaketKonten	,IIf(Me.TotalBiayaKirim Is Nothing, DBNull.Value, Me.TotalBiayaKirim)	,IIf(Me.KodeAgen Is Nothing, DBNull.Value, Me.KodeAgen)	,	NamaAgenPembuat	,IIf(Me.KodeAgenPenerima Is Nothing, DBNull.Value, Me.KodeAgenPenerima)	,	NamaAgenPenerima	,IIf(Me.FlagKoli Is Nothing, DBNull.Value, Me.FlagKoli)	,	KoliAkhir	}
        End Get
    End Property
End Class ' ViewPengirimanPaketHariIniRow
