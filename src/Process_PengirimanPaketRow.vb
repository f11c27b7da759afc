''' <summary>
''' Carries one shipment record as settable properties. Each property has a matching IsNull flag,
''' and RowArray lays all the values out as one row. Nothing here checks values or derives one from
''' another: totals, weights and commissions hold whatever the caller assigns.
''' </summary>
Public Class Process_PengirimanPaketRow
    ''' <summary>
    ''' This is the only field that RowArray does not map to DBNull.Value, so a row built before it
    ''' is set carries Nothing in its first slot.
    ''' </summary>
    Private _NoPengiriman As String = Nothing
    ''' <summary>
    ''' NoPengiriman sits in slot 0 of RowArray. The setter takes any string as given, including
    ''' empty or whitespace-only text, and nothing else in the class derives it or checks it.
    ''' </summary>
    Public Property NoPengiriman() As String
        Get
            Return _NoPengiriman
        End Get
        Set(ByVal value As String)
            ' Value and the parameter value are the same identifier, because Visual Basic names
            ' ignore case. The same spelling recurs in every setter below.
            _NoPengiriman = Value
        End Set
    End Property
    ''' <summary>
    ''' Only Nothing counts as null here. An empty string is a set value, reports False, and is
    ''' written to the row as an empty string rather than DBNull.Value. The same holds for every
    ''' String property below.
    ''' </summary>
    Public ReadOnly Property NoPengirimanIsNull() As Boolean
        Get
            ' CBool of IIf gives the same result as the bare Is Nothing test. The IIf only boxes
            ' and unboxes the Boolean.
            Return CBool(IIf(NoPengiriman Is Nothing, True, False))
        End Get
    End Property
    ''' <summary>
    ''' For a Nullable, Is Nothing tests HasValue, so TglPengiriman reports null only while it has
    ''' no value. The same holds for every DateTime? and Decimal? property below.
    ''' </summary>
    Private _TglPengiriman As DateTime? = Nothing
    ''' <summary>
    ''' TglPengiriman sits in slot 1 of RowArray. A set value is boxed as a plain DateTime, and an
    ''' unset one becomes DBNull.Value there.
    ''' </summary>
    Public Property TglPengiriman() As DateTime?
        Get
            Return _TglPengiriman
        End Get
        Set(ByVal value As DateTime?)
            ' Assigning Nothing here empties the Nullable. After that, TglPengirimanIsNull returns
            ' True and slot 1 of RowArray becomes DBNull.Value again.
            _TglPengiriman = Value
        End Set
    End Property
    Public ReadOnly Property TglPengirimanIsNull() As Boolean
        Get
            ' The test goes through the TglPengiriman property rather than the field, so this flag
            ' always agrees with what the getter returns.
            Return CBool(IIf(TglPengiriman Is Nothing, True, False))
        End Get
    End Property
    Private _TipeCustomer As String = Nothing
    ''' <summary>
    ''' TipeCustomer fills slot 2 of RowArray. The setter does not limit it to any fixed set of
    ''' codes, so any string is kept.
    ''' </summary>
    Public Property TipeCustomer() As String
        Get
            Return _TipeCustomer
        End Get
        Set(ByVal value As String)
            _TipeCustomer = Value
        End Set
    End Property
    Public ReadOnly Property TipeCustomerIsNull() As Boolean
        Get
            Return CBool(IIf(TipeCustomer Is Nothing, True, False))
        End Get
    End Property
    Private _KodeCustomer As String = Nothing
    ''' <summary>
    ''' KodeCustomer fills slot 3 of RowArray. It is a free string, and nothing here ties it to
    ''' TipeCustomer or NamaCustomer.
    ''' </summary>
    Public Property KodeCustomer() As String
        Get
            Return _KodeCustomer
        End Get
        Set(ByVal value As String)
            _KodeCustomer = Value
        End Set
    End Property
    Public ReadOnly Property KodeCustomerIsNull() As Boolean
        Get
            Return CBool(IIf(KodeCustomer Is Nothing, True, False))
        End Get
    End Property
    Private _NamaCustomer As String = Nothing
    ''' <summary>
    ''' NamaCustomer fills slot 4 of RowArray. It is stored exactly as assigned, with no trimming or
    ''' length limit in this class.
    ''' </summary>
    Public Property NamaCustomer() As String
        Get
            Return _NamaCustomer
        End Get
        Set(ByVal value As String)
            _NamaCustomer = Value
        End Set
    End Property
    Public ReadOnly Property NamaCustomerIsNull() As Boolean
        Get
            Return CBool(IIf(NamaCustomer Is Nothing, True, False))
        End Get
    End Property
    Private _AlamatCustomer As String = Nothing
    ''' <summary>
    ''' AlamatCustomer fills slot 5 of RowArray. Multi-line text is stored unchanged, because the
    ''' setter is a plain assignment.
    ''' </summary>
    Public Property AlamatCustomer() As String
        Get
            Return _AlamatCustomer
        End Get
        Set(ByVal value As String)
            _AlamatCustomer = Value
        End Set
    End Property
    Public ReadOnly Property AlamatCustomerIsNull() As Boolean
        Get
            Return CBool(IIf(AlamatCustomer Is Nothing, True, False))
        End Get
    End Property
    Private _TelpCustomer As String = Nothing
    ''' <summary>
    ''' TelpCustomer is a String, not a number, so leading zeros and separators survive into slot 6
    ''' of RowArray.
    ''' </summary>
    Public Property TelpCustomer() As String
        Get
            Return _TelpCustomer
        End Get
        Set(ByVal value As String)
            _TelpCustomer = Value
        End Set
    End Property
    Public ReadOnly Property TelpCustomerIsNull() As Boolean
        Get
            Return CBool(IIf(TelpCustomer Is Nothing, True, False))
        End Get
    End Property
    Private _Email As String = Nothing
    ''' <summary>
    ''' Email fills slot 7 of RowArray. No format check is made, so any string, including one with
    ''' no at sign, is kept.
    ''' </summary>
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = Value
        End Set
    End Property
    Public ReadOnly Property EmailIsNull() As Boolean
        Get
            Return CBool(IIf(Email Is Nothing, True, False))
        End Get
    End Property
    Private _PIC As String = Nothing
    ''' <summary>
    ''' PIC fills slot 8 of RowArray. Setting it back to Nothing makes PICIsNull return True and
    ''' puts DBNull.Value in that slot.
    ''' </summary>
    Public Property PIC() As String
        Get
            Return _PIC
        End Get
        Set(ByVal value As String)
            _PIC = Value
        End Set
    End Property
    Public ReadOnly Property PICIsNull() As Boolean
        Get
            Return CBool(IIf(PIC Is Nothing, True, False))
        End Get
    End Property
    Private _NamaPenerima As String = Nothing
    ''' <summary>
    ''' NamaPenerima fills slot 9 of RowArray. It is independent of NamaCustomer, so both can hold
    ''' the same text or differ freely.
    ''' </summary>
    Public Property NamaPenerima() As String
        Get
            Return _NamaPenerima
        End Get
        Set(ByVal value As String)
            _NamaPenerima = Value
        End Set
    End Property
    Public ReadOnly Property NamaPenerimaIsNull() As Boolean
        Get
            Return CBool(IIf(NamaPenerima Is Nothing, True, False))
        End Get
    End Property
    Private _AlamatPenerima As String = Nothing
    ''' <summary>
    ''' AlamatPenerima fills slot 10 of RowArray and is stored as assigned, with no link to
    ''' AlamatCustomer.
    ''' </summary>
    Public Property AlamatPenerima() As String
        Get
            Return _AlamatPenerima
        End Get
        Set(ByVal value As String)
            _AlamatPenerima = Value
        End Set
    End Property
    Public ReadOnly Property AlamatPenerimaIsNull() As Boolean
        Get
            Return CBool(IIf(AlamatPenerima Is Nothing, True, False))
        End Get
    End Property
    Private _TelpPenerima As String = Nothing
    ''' <summary>
    ''' TelpPenerima fills slot 11 of RowArray. Like TelpCustomer, it is text, so its digits and
    ''' formatting are not altered.
    ''' </summary>
    Public Property TelpPenerima() As String
        Get
            Return _TelpPenerima
        End Get
        Set(ByVal value As String)
            _TelpPenerima = Value
        End Set
    End Property
    Public ReadOnly Property TelpPenerimaIsNull() As Boolean
        Get
            Return CBool(IIf(TelpPenerima Is Nothing, True, False))
        End Get
    End Property
    Private _KodePickup As String = Nothing
    ''' <summary>
    ''' KodePickup fills slot 12 of RowArray. Nothing compares it with KodeDestinasi, so the two may
    ''' even be equal.
    ''' </summary>
    Public Property KodePickup() As String
        Get
            Return _KodePickup
        End Get
        Set(ByVal value As String)
            _KodePickup = Value
        End Set
    End Property
    Public ReadOnly Property KodePickupIsNull() As Boolean
        Get
            Return CBool(IIf(KodePickup Is Nothing, True, False))
        End Get
    End Property
    Private _KodeDestinasi As String = Nothing
    ''' <summary>
    ''' KodeDestinasi fills slot 13 of RowArray and is stored as a free string.
    ''' </summary>
    Public Property KodeDestinasi() As String
        Get
            Return _KodeDestinasi
        End Get
        Set(ByVal value As String)
            _KodeDestinasi = Value
        End Set
    End Property
    Public ReadOnly Property KodeDestinasiIsNull() As Boolean
        Get
            Return CBool(IIf(KodeDestinasi Is Nothing, True, False))
        End Get
    End Property
    Private _KodeProduk As String = Nothing
    ''' <summary>
    ''' KodeProduk fills slot 14 of RowArray. This class does not relate it to KodeLayanan.
    ''' </summary>
    Public Property KodeProduk() As String
        Get
            Return _KodeProduk
        End Get
        Set(ByVal value As String)
            _KodeProduk = Value
        End Set
    End Property
    Public ReadOnly Property KodeProdukIsNull() As Boolean
        Get
            Return CBool(IIf(KodeProduk Is Nothing, True, False))
        End Get
    End Property
    Private _KodeLayanan As String = Nothing
    ''' <summary>
    ''' KodeLayanan fills slot 15 of RowArray. An unset value there becomes DBNull.Value, while an
    ''' empty string stays an empty string.
    ''' </summary>
    Public Property KodeLayanan() As String
        Get
            Return _KodeLayanan
        End Get
        Set(ByVal value As String)
            _KodeLayanan = Value
        End Set
    End Property
    Public ReadOnly Property KodeLayananIsNull() As Boolean
        Get
            Return CBool(IIf(KodeLayanan Is Nothing, True, False))
        End Get
    End Property
    Private _PaketKonten As String = Nothing
    ''' <summary>
    ''' PaketKonten fills slot 16 of RowArray. It is free text with no length limit enforced here.
    ''' </summary>
    Public Property PaketKonten() As String
        Get
            Return _PaketKonten
        End Get
        Set(ByVal value As String)
            _PaketKonten = Value
        End Set
    End Property
    Public ReadOnly Property PaketKontenIsNull() As Boolean
        Get
            Return CBool(IIf(PaketKonten Is Nothing, True, False))
        End Get
    End Property
    ''' <summary>
    ''' Unset and an explicit 0 cannot be told apart, because the field starts at 0 rather than
    ''' Nothing.
    ''' </summary>
    Private _Qty As Integer = 0
    ''' <summary>
    ''' Qty fills slot 17 of RowArray as a boxed Integer. The setter accepts any Integer, negatives
    ''' included.
    ''' </summary>
    Public Property Qty() As Integer
        Get
            Return _Qty
        End Get
        Set(ByVal value As Integer)
            ' No range check applies, so Qty = -3 is stored and written to the row as -3.
            _Qty = Value
        End Set
    End Property
    ''' <summary>
    ''' Qty is a plain Integer, and boxing it with CObj never yields Nothing. This property
    ''' therefore always returns False, and RowArray always writes Qty as a number, which is 0 when
    ''' it was never set.
    ''' </summary>
    Public ReadOnly Property QtyIsNull() As Boolean
        Get
            Return CBool(IIf(CObj(Qty) Is Nothing, True, False))
        End Get
    End Property
    ''' <summary>
    ''' Like Qty, this starts at 0 and has no unset state of its own.
    ''' </summary>
    Private _Koli As Integer = 0
    ''' <summary>
    ''' Koli fills slot 18 of RowArray as a boxed Integer. It has no link to Qty, PengaliKoli or
    ''' FlagKoli.
    ''' </summary>
    Public Property Koli() As Integer
        Get
            Return _Koli
        End Get
        Set(ByVal value As Integer)
            ' Any Integer is accepted here, including 0 and negative counts.
            _Koli = Value
        End Set
    End Property
    ''' <summary>
    ''' Koli is a plain Integer, so this behaves like QtyIsNull: it always returns False, and
    ''' RowArray always writes Koli as a number.
    ''' </summary>
    Public ReadOnly Property KoliIsNull() As Boolean
        Get
            Return CBool(IIf(CObj(Koli) Is Nothing, True, False))
        End Get
    End Property
    ''' <summary>
    ''' This one is Double? while the other numeric measures are Decimal?, so RowArray puts a boxed
    ''' Double in its slot.
    ''' </summary>
    Private _PengaliKoli As Double? = Nothing
    ''' <summary>
    ''' PengaliKoli fills slot 19 of RowArray. Because it is a Double, a value such as 0.1 is kept
    ''' as the nearest binary Double and not as the exact decimal that the Decimal fields would
    ''' hold.
    ''' </summary>
    Public Property PengaliKoli() As Double?
        Get
            Return _PengaliKoli
        End Get
        Set(ByVal value As Double?)
            ' Assigning Nothing clears PengaliKoli, so slot 19 of RowArray turns back to
            ' DBNull.Value.
            _PengaliKoli = Value
        End Set
    End Property
    Public ReadOnly Property PengaliKoliIsNull() As Boolean
        Get
            Return CBool(IIf(PengaliKoli Is Nothing, True, False))
        End Get
    End Property
    Private _FlagKoli As String = Nothing
    ''' <summary>
    ''' FlagKoli fills slot 20 of RowArray. It is a String, so any text counts as a flag value, and
    ''' the class does not compare it with Koli.
    ''' </summary>
    Public Property FlagKoli() As String
        Get
            Return _FlagKoli
        End Get
        Set(ByVal value As String)
            _FlagKoli = Value
        End Set
    End Property
    Public ReadOnly Property FlagKoliIsNull() As Boolean
        Get
            Return CBool(IIf(FlagKoli Is Nothing, True, False))
        End Get
    End Property
    Private _Berat As Decimal? = Nothing
    ''' <summary>
    ''' Berat fills slot 21 of RowArray. Decimal keeps its scale, so assigning 2.50D puts a boxed
    ''' 2.50 in the row, not 2.5.
    ''' </summary>
    Public Property Berat() As Decimal?
        Get
            Return _Berat
        End Get
        Set(ByVal value As Decimal?)
            ' No sign or range check applies, so a zero or negative weight is stored as given.
            _Berat = Value
        End Set
    End Property
    Public ReadOnly Property BeratIsNull() As Boolean
        Get
            Return CBool(IIf(Berat Is Nothing, True, False))
        End Get
    End Property
    Private _Panjang As Decimal? = Nothing
    ''' <summary>
    ''' Panjang fills slot 22 of RowArray. This is one of the three dimension values, each stored on
    ''' its own.
    ''' </summary>
    Public Property Panjang() As Decimal?
        Get
            Return _Panjang
        End Get
        Set(ByVal value As Decimal?)
            _Panjang = Value
        End Set
    End Property
    Public ReadOnly Property PanjangIsNull() As Boolean
        Get
            Return CBool(IIf(Panjang Is Nothing, True, False))
        End Get
    End Property
    Private _Lebar As Decimal? = Nothing
    ''' <summary>
    ''' Lebar fills slot 23 of RowArray. Setting it alone leaves Panjang and Tinggi unset, so those
    ''' slots stay DBNull.Value.
    ''' </summary>
    Public Property Lebar() As Decimal?
        Get
            Return _Lebar
        End Get
        Set(ByVal value As Decimal?)
            _Lebar = Value
        End Set
    End Property
    Public ReadOnly Property LebarIsNull() As Boolean
        Get
            Return CBool(IIf(Lebar Is Nothing, True, False))
        End Get
    End Property
    Private _Tinggi As Decimal? = Nothing
    ''' <summary>
    ''' Tinggi fills slot 24 of RowArray. Any Decimal is accepted, with no unit conversion in this
    ''' class.
    ''' </summary>
    Public Property Tinggi() As Decimal?
        Get
            Return _Tinggi
        End Get
        Set(ByVal value As Decimal?)
            _Tinggi = Value
        End Set
    End Property
    Public ReadOnly Property TinggiIsNull() As Boolean
        Get
            Return CBool(IIf(Tinggi Is Nothing, True, False))
        End Get
    End Property
    ''' <summary>
    ''' Stored as given. Nothing in this class computes it from Panjang, Lebar and Tinggi, so
    ''' changing those does not update it.
    ''' </summary>
    Private _BeratDimensi As Decimal? = Nothing
    ''' <summary>
    ''' BeratDimensi fills slot 25 of RowArray. Panjang = 10D, Lebar = 10D and Tinggi = 10D with
    ''' this left unset still writes DBNull.Value here.
    ''' </summary>
    Public Property BeratDimensi() As Decimal?
        Get
            Return _BeratDimensi
        End Get
        Set(ByVal value As Decimal?)
            _BeratDimensi = Value
        End Set
    End Property
    Public ReadOnly Property BeratDimensiIsNull() As Boolean
        Get
            Return CBool(IIf(BeratDimensi Is Nothing, True, False))
        End Get
    End Property
    ''' <summary>
    ''' Stored as given. This class does not pick between Berat and BeratDimensi, so it can disagree
    ''' with both if the caller does not keep it in step.
    ''' </summary>
    Private _BeratFinal As Decimal? = Nothing
    ''' <summary>
    ''' BeratFinal fills slot 26 of RowArray. With Berat = 3D, BeratDimensi = 5D and this unset,
    ''' slots 21, 25 and 26 hold 3, 5 and DBNull.Value.
    ''' </summary>
    Public Property BeratFinal() As Decimal?
        Get
            Return _BeratFinal
        End Get
        Set(ByVal value As Decimal?)
            _BeratFinal = Value
        End Set
    End Property
    Public ReadOnly Property BeratFinalIsNull() As Boolean
        Get
            Return CBool(IIf(BeratFinal Is Nothing, True, False))
        End Get
    End Property
    Private _Asuransi As String = Nothing
    ''' <summary>
    ''' Asuransi fills slot 27 of RowArray. It is a free String, so any text counts as set, whatever
    ''' it says.
    ''' </summary>
    Public Property Asuransi() As String
        Get
            Return _Asuransi
        End Get
        Set(ByVal value As String)
            _Asuransi = Value
        End Set
    End Property
    Public ReadOnly Property AsuransiIsNull() As Boolean
        Get
            Return CBool(IIf(Asuransi Is Nothing, True, False))
        End Get
    End Property
    Private _NilaiBarang As Decimal? = Nothing
    ''' <summary>
    ''' NilaiBarang fills slot 28 of RowArray as a boxed Decimal when set. No minimum or maximum is
    ''' enforced.
    ''' </summary>
    Public Property NilaiBarang() As Decimal?
        Get
            Return _NilaiBarang
        End Get
        Set(ByVal value As Decimal?)
            _NilaiBarang = Value
        End Set
    End Property
    Public ReadOnly Property NilaiBarangIsNull() As Boolean
        Get
            Return CBool(IIf(NilaiBarang Is Nothing, True, False))
        End Get
    End Property
    ''' <summary>
    ''' Held apart from NilaiBarang and Asuransi. Nothing here ties the three together, so setting
    ''' Asuransi alone leaves this unset.
    ''' </summary>
    Private _BiayaAsuransi As Decimal? = Nothing
    ''' <summary>
    ''' BiayaAsuransi fills slot 29 of RowArray. NilaiBarang = 1000D with this unset still gives
    ''' DBNull.Value in slot 29.
    ''' </summary>
    Public Property BiayaAsuransi() As Decimal?
        Get
            Return _BiayaAsuransi
        End Get
        Set(ByVal value As Decimal?)
            _BiayaAsuransi = Value
        End Set
    End Property
    Public ReadOnly Property BiayaAsuransiIsNull() As Boolean
        Get
            Return CBool(IIf(BiayaAsuransi Is Nothing, True, False))
        End Get
    End Property
    Private _PersenDiskon As Decimal? = Nothing
    ''' <summary>
    ''' PersenDiskon fills slot 30 of RowArray. No range is enforced, so values such as 150 or -5
    ''' are stored unchanged.
    ''' </summary>
    Public Property PersenDiskon() As Decimal?
        Get
            Return _PersenDiskon
        End Get
        Set(ByVal value As Decimal?)
            _PersenDiskon = Value
        End Set
    End Property
    Public ReadOnly Property PersenDiskonIsNull() As Boolean
        Get
            Return CBool(IIf(PersenDiskon Is Nothing, True, False))
        End Get
    End Property
    ''' <summary>
    ''' The class keeps the percentage and the amount as separate values and does not check one
    ''' against the other. This also applies to DiskonSpesial and PersenDiskonSpesial.
    ''' </summary>
    Private _Diskon As Decimal? = Nothing
    ''' <summary>
    ''' Diskon fills slot 31 of RowArray. PersenDiskon = 10D with Diskon unset gives 10 in slot 30
    ''' and DBNull.Value in slot 31.
    ''' </summary>
    Public Property Diskon() As Decimal?
        Get
            Return _Diskon
        End Get
        Set(ByVal value As Decimal?)
            _Diskon = Value
        End Set
    End Property
    Public ReadOnly Property DiskonIsNull() As Boolean
        Get
            Return CBool(IIf(Diskon Is Nothing, True, False))
        End Get
    End Property
    Private _PersenDiskonSpesial As Decimal? = Nothing
    ''' <summary>
    ''' PersenDiskonSpesial fills slot 32 of RowArray. It is kept apart from PersenDiskon, so both
    ''' can be set at once.
    ''' </summary>
    Public Property PersenDiskonSpesial() As Decimal?
        Get
            Return _PersenDiskonSpesial
        End Get
        Set(ByVal value As Decimal?)
            _PersenDiskonSpesial = Value
        End Set
    End Property
    Public ReadOnly Property PersenDiskonSpesialIsNull() As Boolean
        Get
            Return CBool(IIf(PersenDiskonSpesial Is Nothing, True, False))
        End Get
    End Property
    Private _DiskonSpesial As Decimal? = Nothing
    ''' <summary>
    ''' DiskonSpesial fills slot 33 of RowArray and is stored as given, with no link to Diskon.
    ''' </summary>
    Public Property DiskonSpesial() As Decimal?
        Get
            Return _DiskonSpesial
        End Get
        Set(ByVal value As Decimal?)
            _DiskonSpesial = Value
        End Set
    End Property
    Public ReadOnly Property DiskonSpesialIsNull() As Boolean
        Get
            Return CBool(IIf(DiskonSpesial Is Nothing, True, False))
        End Get
    End Property
    Private _BiayaKirimDasar As Decimal? = Nothing
    ''' <summary>
    ''' BiayaKirimDasar fills slot 34 of RowArray. Changing it does not touch either total that
    ''' follows.
    ''' </summary>
    Public Property BiayaKirimDasar() As Decimal?
        Get
            Return _BiayaKirimDasar
        End Get
        Set(ByVal value As Decimal?)
            _BiayaKirimDasar = Value
        End Set
    End Property
    Public ReadOnly Property BiayaKirimDasarIsNull() As Boolean
        Get
            Return CBool(IIf(BiayaKirimDasar Is Nothing, True, False))
        End Get
    End Property
    ''' <summary>
    ''' TotalBiayaTanpaAsuransi and TotalBiayaKirim are plain stored totals. No sum of
    ''' BiayaKirimDasar, the discounts or BiayaAsuransi is formed in this class.
    ''' </summary>
    Private _TotalBiayaTanpaAsuransi As Decimal? = Nothing
    ''' <summary>
    ''' TotalBiayaTanpaAsuransi fills slot 35 of RowArray. It keeps whatever was assigned last, even
    ''' after the component amounts change.
    ''' </summary>
    Public Property TotalBiayaTanpaAsuransi() As Decimal?
        Get
            Return _TotalBiayaTanpaAsuransi
        End Get
        Set(ByVal value As Decimal?)
            _TotalBiayaTanpaAsuransi = Value
        End Set
    End Property
    Public ReadOnly Property TotalBiayaTanpaAsuransiIsNull() As Boolean
        Get
            Return CBool(IIf(TotalBiayaTanpaAsuransi Is Nothing, True, False))
        End Get
    End Property
    Private _TotalBiayaKirim As Decimal? = Nothing
    ''' <summary>
    ''' TotalBiayaKirim fills slot 36 of RowArray. BiayaKirimDasar = 100D and BiayaAsuransi = 5D
    ''' still leave this slot at DBNull.Value until it is assigned.
    ''' </summary>
    Public Property TotalBiayaKirim() As Decimal?
        Get
            Return _TotalBiayaKirim
        End Get
        Set(ByVal value As Decimal?)
            _TotalBiayaKirim = Value
        End Set
    End Property
    Public ReadOnly Property TotalBiayaKirimIsNull() As Boolean
        Get
            Return CBool(IIf(TotalBiayaKirim Is Nothing, True, False))
        End Get
    End Property
    Private _KodeStatus As String = Nothing
    ''' <summary>
    ''' KodeStatus fills slot 37 of RowArray. Any string is accepted, and changing it triggers
    ''' nothing else in the class.
    ''' </summary>
    Public Property KodeStatus() As String
        Get
            Return _KodeStatus
        End Get
        Set(ByVal value As String)
            _KodeStatus = Value
        End Set
    End Property
    Public ReadOnly Property KodeStatusIsNull() As Boolean
        Get
            Return CBool(IIf(KodeStatus Is Nothing, True, False))
        End Get
    End Property
    Private _KodeAgen As String = Nothing
    ''' <summary>
    ''' KodeAgen fills slot 38 of RowArray. It is separate from KodeAgenPenerima at slot 45.
    ''' </summary>
    Public Property KodeAgen() As String
        Get
            Return _KodeAgen
        End Get
        Set(ByVal value As String)
            _KodeAgen = Value
        End Set
    End Property
    Public ReadOnly Property KodeAgenIsNull() As Boolean
        Get
            Return CBool(IIf(KodeAgen Is Nothing, True, False))
        End Get
    End Property
    Private _PersenKomisiPengiriman As Decimal? = Nothing
    ''' <summary>
    ''' PersenKomisiPengiriman fills slot 39 of RowArray. No bounds are checked on the percentage.
    ''' </summary>
    Public Property PersenKomisiPengiriman() As Decimal?
        Get
            Return _PersenKomisiPengiriman
        End Get
        Set(ByVal value As Decimal?)
            _PersenKomisiPengiriman = Value
        End Set
    End Property
    Public ReadOnly Property PersenKomisiPengirimanIsNull() As Boolean
        Get
            Return CBool(IIf(PersenKomisiPengiriman Is Nothing, True, False))
        End Get
    End Property
    ''' <summary>
    ''' Kept apart from PersenKomisiPengiriman with no link between them. The two komisi pairs for
    ''' kenek and penerimaan that follow work the same way.
    ''' </summary>
    Private _NilaiKomisiPengiriman As Decimal? = Nothing
    ''' <summary>
    ''' NilaiKomisiPengiriman fills slot 40 of RowArray. PersenKomisiPengiriman = 5D leaves this
    ''' slot at DBNull.Value unless it is also assigned.
    ''' </summary>
    Public Property NilaiKomisiPengiriman() As Decimal?
        Get
            Return _NilaiKomisiPengiriman
        End Get
        Set(ByVal value As Decimal?)
            _NilaiKomisiPengiriman = Value
        End Set
    End Property
    Public ReadOnly Property NilaiKomisiPengirimanIsNull() As Boolean
        Get
            Return CBool(IIf(NilaiKomisiPengiriman Is Nothing, True, False))
        End Get
    End Property
    Private _CB As String = Nothing
    ''' <summary>
    ''' CB fills slot 41 of RowArray as a String, and an unset value becomes DBNull.Value.
    ''' </summary>
    Public Property CB() As String
        Get
            Return _CB
        End Get
        Set(ByVal value As String)
            _CB = Value
        End Set
    End Property
    Public ReadOnly Property CBIsNull() As Boolean
        Get
            Return CBool(IIf(CB Is Nothing, True, False))
        End Get
    End Property
    Private _CO As DateTime? = Nothing
    ''' <summary>
    ''' CO fills slot 42 of RowArray as a boxed DateTime, or DBNull.Value when it has no value.
    ''' </summary>
    Public Property CO() As DateTime?
        Get
            Return _CO
        End Get
        Set(ByVal value As DateTime?)
            _CO = Value
        End Set
    End Property
    Public ReadOnly Property COIsNull() As Boolean
        Get
            Return CBool(IIf(CO Is Nothing, True, False))
        End Get
    End Property
    Private _MB As String = Nothing
    ''' <summary>
    ''' MB fills slot 43 of RowArray as a String, with the same rule that only Nothing counts as
    ''' unset.
    ''' </summary>
    Public Property MB() As String
        Get
            Return _MB
        End Get
        Set(ByVal value As String)
            _MB = Value
        End Set
    End Property
    Public ReadOnly Property MBIsNull() As Boolean
        Get
            Return CBool(IIf(MB Is Nothing, True, False))
        End Get
    End Property
    Private _MO As DateTime? = Nothing
    ''' <summary>
    ''' MO fills slot 44 of RowArray. Nothing in the class sets CO or MO by itself, so both change
    ''' only by explicit assignment.
    ''' </summary>
    Public Property MO() As DateTime?
        Get
            Return _MO
        End Get
        Set(ByVal value As DateTime?)
            _MO = Value
        End Set
    End Property
    Public ReadOnly Property MOIsNull() As Boolean
        Get
            Return CBool(IIf(MO Is Nothing, True, False))
        End Get
    End Property
    Private _KodeAgenPenerima As String = Nothing
    ''' <summary>
    ''' KodeAgenPenerima fills slot 45 of RowArray and is stored as given, with no check against
    ''' KodeAgen.
    ''' </summary>
    Public Property KodeAgenPenerima() As String
        Get
            Return _KodeAgenPenerima
        End Get
        Set(ByVal value As String)
            _KodeAgenPenerima = Value
        End Set
    End Property
    Public ReadOnly Property KodeAgenPenerimaIsNull() As Boolean
        Get
            Return CBool(IIf(KodeAgenPenerima Is Nothing, True, False))
        End Get
    End Property
    Private _KodeKenek As String = Nothing
    ''' <summary>
    ''' KodeKenek fills slot 46 of RowArray. It is a free string, as are the kenek confirmation and
    ''' recap fields after it.
    ''' </summary>
    Public Property KodeKenek() As String
        Get
            Return _KodeKenek
        End Get
        Set(ByVal value As String)
            _KodeKenek = Value
        End Set
    End Property
    Public ReadOnly Property KodeKenekIsNull() As Boolean
        Get
            Return CBool(IIf(KodeKenek Is Nothing, True, False))
        End Get
    End Property
    Private _NoSuratJalan As String = Nothing
    ''' <summary>
    ''' NoSuratJalan fills slot 47 of RowArray. An empty string here reaches the row as an empty
    ''' string.
    ''' </summary>
    Public Property NoSuratJalan() As String
        Get
            Return _NoSuratJalan
        End Get
        Set(ByVal value As String)
            _NoSuratJalan = Value
        End Set
    End Property
    Public ReadOnly Property NoSuratJalanIsNull() As Boolean
        Get
            Return CBool(IIf(NoSuratJalan Is Nothing, True, False))
        End Get
    End Property
    Private _NoKonfirmasiKenek As String = Nothing
    ''' <summary>
    ''' NoKonfirmasiKenek fills slot 48 of RowArray and is independent of KodeKenek.
    ''' </summary>
    Public Property NoKonfirmasiKenek() As String
        Get
            Return _NoKonfirmasiKenek
        End Get
        Set(ByVal value As String)
            _NoKonfirmasiKenek = Value
        End Set
    End Property
    Public ReadOnly Property NoKonfirmasiKenekIsNull() As Boolean
        Get
            Return CBool(IIf(NoKonfirmasiKenek Is Nothing, True, False))
        End Get
    End Property
    Private _NoKonfirmasiSuratJalan As String = Nothing
    ''' <summary>
    ''' NoKonfirmasiSuratJalan fills slot 49 of RowArray. It is not compared with NoSuratJalan.
    ''' </summary>
    Public Property NoKonfirmasiSuratJalan() As String
        Get
            Return _NoKonfirmasiSuratJalan
        End Get
        Set(ByVal value As String)
            _NoKonfirmasiSuratJalan = Value
        End Set
    End Property
    Public ReadOnly Property NoKonfirmasiSuratJalanIsNull() As Boolean
        Get
            Return CBool(IIf(NoKonfirmasiSuratJalan Is Nothing, True, False))
        End Get
    End Property
    Private _PersenKomisiKenek As Decimal? = Nothing
    ''' <summary>
    ''' PersenKomisiKenek fills slot 50 of RowArray. Any Decimal, including one above 100, is
    ''' accepted.
    ''' </summary>
    Public Property PersenKomisiKenek() As Decimal?
        Get
            Return _PersenKomisiKenek
        End Get
        Set(ByVal value As Decimal?)
            _PersenKomisiKenek = Value
        End Set
    End Property
    Public ReadOnly Property PersenKomisiKenekIsNull() As Boolean
        Get
            Return CBool(IIf(PersenKomisiKenek Is Nothing, True, False))
        End Get
    End Property
    Private _NilaiKomisiKenek As Decimal? = Nothing
    ''' <summary>
    ''' NilaiKomisiKenek fills slot 51 of RowArray and holds only what the caller assigns.
    ''' </summary>
    Public Property NilaiKomisiKenek() As Decimal?
        Get
            Return _NilaiKomisiKenek
        End Get
        Set(ByVal value As Decimal?)
            _NilaiKomisiKenek = Value
        End Set
    End Property
    Public ReadOnly Property NilaiKomisiKenekIsNull() As Boolean
        Get
            Return CBool(IIf(NilaiKomisiKenek Is Nothing, True, False))
        End Get
    End Property
    Private _PersenKomisiPenerimaan As Decimal? = Nothing
    ''' <summary>
    ''' PersenKomisiPenerimaan fills slot 52 of RowArray. No range check applies.
    ''' </summary>
    Public Property PersenKomisiPenerimaan() As Decimal?
        Get
            Return _PersenKomisiPenerimaan
        End Get
        Set(ByVal value As Decimal?)
            _PersenKomisiPenerimaan = Value
        End Set
    End Property
    Public ReadOnly Property PersenKomisiPenerimaanIsNull() As Boolean
        Get
            Return CBool(IIf(PersenKomisiPenerimaan Is Nothing, True, False))
        End Get
    End Property
    Private _NilaiKomisiPenerimaan As Decimal? = Nothing
    ''' <summary>
    ''' NilaiKomisiPenerimaan fills slot 53 of RowArray. Assigning Nothing returns that slot to
    ''' DBNull.Value.
    ''' </summary>
    Public Property NilaiKomisiPenerimaan() As Decimal?
        Get
            Return _NilaiKomisiPenerimaan
        End Get
        Set(ByVal value As Decimal?)
            _NilaiKomisiPenerimaan = Value
        End Set
    End Property
    Public ReadOnly Property NilaiKomisiPenerimaanIsNull() As Boolean
        Get
            Return CBool(IIf(NilaiKomisiPenerimaan Is Nothing, True, False))
        End Get
    End Property
    Private _NoRekapitulasiKenek As String = Nothing
    ''' <summary>
    ''' NoRekapitulasiKenek fills slot 54 of RowArray. It starts as Nothing, so a new object writes
    ''' DBNull.Value here.
    ''' </summary>
    Public Property NoRekapitulasiKenek() As String
        Get
            Return _NoRekapitulasiKenek
        End Get
        Set(ByVal value As String)
            _NoRekapitulasiKenek = Value
        End Set
    End Property
    Public ReadOnly Property NoRekapitulasiKenekIsNull() As Boolean
        Get
            Return CBool(IIf(NoRekapitulasiKenek Is Nothing, True, False))
        End Get
    End Property
    ''' <summary>
    ''' Each recap group is three independent strings (number, flag and TutupData), and none of them
    ''' is checked against the others here. This holds for the kenek, pengiriman and penerimaan
    ''' groups.
    ''' </summary>
    Private _FlagRekapitulasiKenek As String = Nothing
    ''' <summary>
    ''' FlagRekapitulasiKenek fills slot 55 of RowArray. Any string is accepted as the flag.
    ''' </summary>
    Public Property FlagRekapitulasiKenek() As String
        Get
            Return _FlagRekapitulasiKenek
        End Get
        Set(ByVal value As String)
            _FlagRekapitulasiKenek = Value
        End Set
    End Property
    Public ReadOnly Property FlagRekapitulasiKenekIsNull() As Boolean
        Get
            Return CBool(IIf(FlagRekapitulasiKenek Is Nothing, True, False))
        End Get
    End Property
    Private _TutupDataKenek As String = Nothing
    ''' <summary>
    ''' TutupDataKenek fills slot 56 of RowArray. Setting it does not lock the other properties,
    ''' because every setter stays open.
    ''' </summary>
    Public Property TutupDataKenek() As String
        Get
            Return _TutupDataKenek
        End Get
        Set(ByVal value As String)
            _TutupDataKenek = Value
        End Set
    End Property
    Public ReadOnly Property TutupDataKenekIsNull() As Boolean
        Get
            Return CBool(IIf(TutupDataKenek Is Nothing, True, False))
        End Get
    End Property
    Private _NoRekapitulasiPengiriman As String = Nothing
    ''' <summary>
    ''' NoRekapitulasiPengiriman fills slot 57 of RowArray. It is stored as given.
    ''' </summary>
    Public Property NoRekapitulasiPengiriman() As String
        Get
            Return _NoRekapitulasiPengiriman
        End Get
        Set(ByVal value As String)
            _NoRekapitulasiPengiriman = Value
        End Set
    End Property
    Public ReadOnly Property NoRekapitulasiPengirimanIsNull() As Boolean
        Get
            Return CBool(IIf(NoRekapitulasiPengiriman Is Nothing, True, False))
        End Get
    End Property
    Private _FlagRekapitulasiPengiriman As String = Nothing
    ''' <summary>
    ''' FlagRekapitulasiPengiriman fills slot 58 of RowArray. Setting it alone leaves slots 57 and
    ''' 59 as they were.
    ''' </summary>
    Public Property FlagRekapitulasiPengiriman() As String
        Get
            Return _FlagRekapitulasiPengiriman
        End Get
        Set(ByVal value As String)
            _FlagRekapitulasiPengiriman = Value
        End Set
    End Property
    Public ReadOnly Property FlagRekapitulasiPengirimanIsNull() As Boolean
        Get
            Return CBool(IIf(FlagRekapitulasiPengiriman Is Nothing, True, False))
        End Get
    End Property
    Private _TutupDataPengiriman As String = Nothing
    ''' <summary>
    ''' TutupDataPengiriman fills slot 59 of RowArray. Like every String here, it can be reset to
    ''' Nothing at any time.
    ''' </summary>
    Public Property TutupDataPengiriman() As String
        Get
            Return _TutupDataPengiriman
        End Get
        Set(ByVal value As String)
            _TutupDataPengiriman = Value
        End Set
    End Property
    Public ReadOnly Property TutupDataPengirimanIsNull() As Boolean
        Get
            Return CBool(IIf(TutupDataPengiriman Is Nothing, True, False))
        End Get
    End Property
    Private _NoRekapitulasiPenerimaan As String = Nothing
    ''' <summary>
    ''' NoRekapitulasiPenerimaan fills slot 60 of RowArray. It has no tie to the kenek or pengiriman
    ''' recap numbers.
    ''' </summary>
    Public Property NoRekapitulasiPenerimaan() As String
        Get
            Return _NoRekapitulasiPenerimaan
        End Get
        Set(ByVal value As String)
            _NoRekapitulasiPenerimaan = Value
        End Set
    End Property
    Public ReadOnly Property NoRekapitulasiPenerimaanIsNull() As Boolean
        Get
            Return CBool(IIf(NoRekapitulasiPenerimaan Is Nothing, True, False))
        End Get
    End Property
    Private _FlagRekapitulasiPenerimaan As String = Nothing
    ''' <summary>
    ''' FlagRekapitulasiPenerimaan fills slot 61 of RowArray and accepts any string.
    ''' </summary>
    Public Property FlagRekapitulasiPenerimaan() As String
        Get
            Return _FlagRekapitulasiPenerimaan
        End Get
        Set(ByVal value As String)
            _FlagRekapitulasiPenerimaan = Value
        End Set
    End Property
    Public ReadOnly Property FlagRekapitulasiPenerimaanIsNull() As Boolean
        Get
            Return CBool(IIf(FlagRekapitulasiPenerimaan Is Nothing, True, False))
        End Get
    End Property
    Private _TutupDataPenerimaan As String = Nothing
    ''' <summary>
    ''' TutupDataPenerimaan fills slot 62, the last entry of RowArray. A property added after it
    ''' would take slot 63.
    ''' </summary>
    Public Property TutupDataPenerimaan() As String
        Get
            Return _TutupDataPenerimaan
        End Get
        Set(ByVal value As String)
            _TutupDataPenerimaan = Value
        End Set
    End Property
    Public ReadOnly Property TutupDataPenerimaanIsNull() As Boolean
        Get
            Return CBool(IIf(TutupDataPenerimaan Is Nothing, True, False))
        End Get
    End Property
    ''' <summary>
    ''' Builds a fresh array on each read from the current property values, so later changes to this
    ''' object do not reach an array already taken. The entries line up with the class's columns
    ''' only by position.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' Entries are positional and follow declaration order, 63 in all (indexes 0 to 62), so
            ' adding, removing or reordering a property shifts every later entry and its consumer
            ' must change with it. Every entry except the first turns an unset value into
            ' DBNull.Value. A set Nullable is boxed as its underlying type: Berat = 2.5D gives a
            ' boxed Decimal 2.5, and an unset Berat gives DBNull.Value. NoPengiriman is placed as
            ' is, so when it is unset the first entry is Nothing rather than DBNull.Value. IIf
            ' evaluates both branches every time; that costs nothing here because each branch only
            ' reads a field.
            Return {NoPengiriman, CObj(IIf(TglPengiriman Is Nothing, DBNull.Value, TglPengiriman)), CObj(IIf(TipeCustomer Is Nothing, DBNull.Value, TipeCustomer)), CObj(IIf(KodeCustomer Is Nothing, DBNull.Value, KodeCustomer)), CObj(IIf(NamaCustomer Is Nothing, DBNull.Value, NamaCustomer)), CObj(IIf(AlamatCustomer Is Nothing, DBNull.Value, AlamatCustomer)), CObj(IIf(TelpCustomer Is Nothing, DBNull.Value, TelpCustomer)), CObj(IIf(Email Is Nothing, DBNull.Value, Email)), CObj(IIf(PIC Is Nothing, DBNull.Value, PIC)), CObj(IIf(NamaPenerima Is Nothing, DBNull.Value, NamaPenerima)), CObj(IIf(AlamatPenerima Is Nothing, DBNull.Value, AlamatPenerima)), CObj(IIf(TelpPenerima Is Nothing, DBNull.Value, TelpPenerima)), CObj(IIf(KodePickup Is Nothing, DBNull.Value, KodePickup)), CObj(IIf(KodeDestinasi Is Nothing, DBNull.Value, KodeDestinasi)), CObj(IIf(KodeProduk Is Nothing, DBNull.Value, KodeProduk)), CObj(IIf(KodeLayanan Is Nothing, DBNull.Value, KodeLayanan)), CObj(IIf(PaketKonten Is Nothing, DBNull.Value, PaketKonten)), CObj(IIf(CObj(Qty) Is Nothing, DBNull.Value, Qty)), CObj(IIf(CObj(Koli) Is Nothing, DBNull.Value, Koli)), CObj(IIf(PengaliKoli Is Nothing, DBNull.Value, PengaliKoli)), CObj(IIf(FlagKoli Is Nothing, DBNull.Value, FlagKoli)), CObj(IIf(Berat Is Nothing, DBNull.Value, Berat)), CObj(IIf(Panjang Is Nothing, DBNull.Value, Panjang)), CObj(IIf(Lebar Is Nothing, DBNull.Value, Lebar)), CObj(IIf(Tinggi Is Nothing, DBNull.Value, Tinggi)), CObj(IIf(BeratDimensi Is Nothing, DBNull.Value, BeratDimensi)), CObj(IIf(BeratFinal Is Nothing, DBNull.Value, BeratFinal)), CObj(IIf(Asuransi Is Nothing, DBNull.Value, Asuransi)), CObj(IIf(NilaiBarang Is Nothing, DBNull.Value, NilaiBarang)), CObj(IIf(BiayaAsuransi Is Nothing, DBNull.Value, BiayaAsuransi)), CObj(IIf(PersenDiskon Is Nothing, DBNull.Value, PersenDiskon)), CObj(IIf(Diskon Is Nothing, DBNull.Value, Diskon)), CObj(IIf(PersenDiskonSpesial Is Nothing, DBNull.Value, PersenDiskonSpesial)), CObj(IIf(DiskonSpesial Is Nothing, DBNull.Value, DiskonSpesial)), CObj(IIf(BiayaKirimDasar Is Nothing, DBNull.Value, BiayaKirimDasar)), CObj(IIf(TotalBiayaTanpaAsuransi Is Nothing, DBNull.Value, TotalBiayaTanpaAsuransi)), CObj(IIf(TotalBiayaKirim Is Nothing, DBNull.Value, TotalBiayaKirim)), CObj(IIf(KodeStatus Is Nothing, DBNull.Value, KodeStatus)), CObj(IIf(KodeAgen Is Nothing, DBNull.Value, KodeAgen)), CObj(IIf(PersenKomisiPengiriman Is Nothing, DBNull.Value, PersenKomisiPengiriman)), CObj(IIf(NilaiKomisiPengiriman Is Nothing, DBNull.Value, NilaiKomisiPengiriman)), CObj(IIf(CB Is Nothing, DBNull.Value, CB)), CObj(IIf(CO Is Nothing, DBNull.Value, CO)), CObj(IIf(MB Is Nothing, DBNull.Value, MB)), CObj(IIf(MO Is Nothing, DBNull.Value, MO)), CObj(IIf(KodeAgenPenerima Is Nothing, DBNull.Value, KodeAgenPenerima)), CObj(IIf(KodeKenek Is Nothing, DBNull.Value, KodeKenek)), CObj(IIf(NoSuratJalan Is Nothing, DBNull.Value, NoSuratJalan)), CObj(IIf(NoKonfirmasiKenek Is Nothing, DBNull.Value, NoKonfirmasiKenek)), CObj(IIf(NoKonfirmasiSuratJalan Is Nothing, DBNull.Value, NoKonfirmasiSuratJalan)), CObj(IIf(PersenKomisiKenek Is Nothing, DBNull.Value, PersenKomisiKenek)), CObj(IIf(NilaiKomisiKenek Is Nothing, DBNull.Value, NilaiKomisiKenek)), CObj(IIf(PersenKomisiPenerimaan Is Nothing, DBNull.Value, PersenKomisiPenerimaan)), CObj(IIf(NilaiKomisiPenerimaan Is Nothing, DBNull.Value, NilaiKomisiPenerimaan)), CObj(IIf(NoRekapitulasiKenek Is Nothing, DBNull.Value, NoRekapitulasiKenek)), CObj(IIf(FlagRekapitulasiKenek Is Nothing, DBNull.Value, FlagRekapitulasiKenek)), CObj(IIf(TutupDataKenek Is Nothing, DBNull.Value, TutupDataKenek)), CObj(IIf(NoRekapitulasiPengiriman Is Nothing, DBNull.Value, NoRekapitulasiPengiriman)), CObj(IIf(FlagRekapitulasiPengiriman Is Nothing, DBNull.Value, FlagRekapitulasiPengiriman)), CObj(IIf(TutupDataPengiriman Is Nothing, DBNull.Value, TutupDataPengiriman)), CObj(IIf(NoRekapitulasiPenerimaan Is Nothing, DBNull.Value, NoRekapitulasiPenerimaan)), CObj(IIf(FlagRekapitulasiPenerimaan Is Nothing, DBNull.Value, FlagRekapitulasiPenerimaan)), CObj(IIf(TutupDataPenerimaan Is Nothing, DBNull.Value, TutupDataPenerimaan))}
        End Get
    End Property
End Class
