Imports Microsoft.VisualBasic

''' <summary>
''' One tracking record held as plain properties, each paired with an IsNull check, plus RowArray to
''' turn the record into a positional list of values. No setter validates, trims or converts its
''' input, so a value reads back exactly as it was stored.
''' </summary>
Public Class ViewTrackingPengirimanPaketRow
    ''' <summary>
    ''' Reference-type fields start as Nothing, which is the state the IsNull properties report as
    ''' missing.
    ''' </summary>
    Dim _NoPengiriman As String = Nothing
    ''' <summary>
    ''' Every property below follows this shape: a private field, a getter and setter that pass the
    ''' value through unchanged, and a read-only IsNull check over the public getter. An IsNull
    ''' check therefore always reflects the latest assignment.
    ''' </summary>
    Public Property NoPengiriman() As String
        Get
            ' The getter returns the field with no fallback, so a record that was never filled
            ' gives Nothing here, and a caller must test NoPengirimanIsNull or check for Nothing
            ' before calling any String member on the result.
            Return _NoPengiriman
        End Get
        Set(ByVal value As String)
            ' Any string is kept as given, including an empty or all-space one. Stored "" makes
            ' NoPengirimanIsNull report False and puts "" at index 0 of RowArray, while Nothing
            ' puts Nothing at that index rather than DBNull.Value, because this slot is not
            ' wrapped in IIf.
            _NoPengiriman = value
        End Set
    End Property
    ''' <summary>
    ''' Only Nothing counts as missing here, so an empty string reports False. IIf returns Object,
    ''' and that result is turned into the Boolean return value by implicit conversion.
    ''' </summary>
    Public ReadOnly Property NoPengirimanIsNull() As Boolean
        Get
            Return IIf(NoPengiriman Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Date? starts with no value. Is Nothing on a nullable tests HasValue, so this is missing
    ''' until a date is assigned, and a later assignment of Nothing makes it missing again.
    ''' </summary>
    Dim _TglPengiriman As Date? = Nothing
    ''' <summary>
    ''' TglPengiriman fills index 1 of RowArray. While unset, that slot holds DBNull.Value; once a
    ''' date is assigned, it holds that date boxed as a plain Date rather than as a Date?.
    ''' </summary>
    Public Property TglPengiriman() As Date?
        Get
            ' The getter returns a Date?, so callers must use HasValue, Value or
            ' GetValueOrDefault. Reading Value while it is unset throws InvalidOperationException.
            Return _TglPengiriman
        End Get
        Set(ByVal value As Date?)
            ' Assigning Nothing clears the stored date, so TglPengirimanIsNull turns True again
            ' and index 1 of RowArray goes back to DBNull.Value. No range check is made, so
            ' Date.MinValue is stored and reported as a real value.
            _TglPengiriman = value
        End Set
    End Property
    Public ReadOnly Property TglPengirimanIsNull() As Boolean
        Get
            Return IIf(TglPengiriman Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' TipeCustomer fills index 2 of RowArray and is wrapped in IIf there, so Nothing becomes
    ''' DBNull.Value while an empty string stays an empty string.
    ''' </summary>
    Dim _TipeCustomer As String = Nothing
    Public Property TipeCustomer() As String
        Get
            Return _TipeCustomer
        End Get
        Set(ByVal value As String)
            ' The setter neither trims nor changes case, so " A" and "A" stay different values,
            ' both here and at index 2 of RowArray.
            _TipeCustomer = value
        End Set
    End Property
    Public ReadOnly Property TipeCustomerIsNull() As Boolean
        Get
            Return IIf(TipeCustomer Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' KodeCustomer fills index 3 of RowArray. Assigning it changes only this field, so
    ''' NamaCustomer at index 4 keeps whatever was stored there, or DBNull.Value if nothing was.
    ''' </summary>
    Dim _KodeCustomer As String = Nothing
    Public Property KodeCustomer() As String
        Get
            Return _KodeCustomer
        End Get
        Set(ByVal value As String)
            _KodeCustomer = value
        End Set
    End Property
    Public ReadOnly Property KodeCustomerIsNull() As Boolean
        Get
            Return IIf(KodeCustomer Is Nothing, True, False)
        End Get
    End Property
    Dim _NamaCustomer As String = Nothing
    Public Property NamaCustomer() As String
        Get
            Return _NamaCustomer
        End Get
        Set(ByVal value As String)
            ' No length limit is applied, so a long name goes into index 4 of RowArray at its full
            ' length, and any limit has to be enforced by whatever reads the array.
            _NamaCustomer = value
        End Set
    End Property
    Public ReadOnly Property NamaCustomerIsNull() As Boolean
        Get
            Return IIf(NamaCustomer Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' AlamatCustomer fills index 5 of RowArray, wrapped in IIf. Line breaks inside the text are
    ''' kept as they are.
    ''' </summary>
    Dim _AlamatCustomer As String = Nothing
    Public Property AlamatCustomer() As String
        Get
            Return _AlamatCustomer
        End Get
        Set(ByVal value As String)
            _AlamatCustomer = value
        End Set
    End Property
    Public ReadOnly Property AlamatCustomerIsNull() As Boolean
        Get
            Return IIf(AlamatCustomer Is Nothing, True, False)
        End Get
    End Property
    Dim _TelpCustomer As String = Nothing
    Public Property TelpCustomer() As String
        Get
            Return _TelpCustomer
        End Get
        Set(ByVal value As String)
            ' The text is stored exactly as given, with no check on which characters it contains,
            ' so "+", spaces and leading zeros all reach index 6 of RowArray unchanged.
            _TelpCustomer = value
        End Set
    End Property
    Public ReadOnly Property TelpCustomerIsNull() As Boolean
        Get
            Return IIf(TelpCustomer Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' PIC fills index 7 of RowArray and is listed there without IIf. An unset PIC therefore
    ''' appears as Nothing, while its neighbours at 6 and 8 appear as DBNull.Value; PICIsNull still
    ''' reports True in that case.
    ''' </summary>
    Dim _PIC As String = Nothing
    Public Property PIC() As String
        Get
            Return _PIC
        End Get
        Set(ByVal value As String)
            _PIC = value
        End Set
    End Property
    Public ReadOnly Property PICIsNull() As Boolean
        Get
            Return IIf(PIC Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' NamaPenerima fills index 8 of RowArray, wrapped in IIf. It is stored separately from
    ''' NamaCustomer, and setting one never fills in the other.
    ''' </summary>
    Dim _NamaPenerima As String = Nothing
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
            Return IIf(NamaPenerima Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' AlamatPenerima fills index 9 of RowArray and follows the same DBNull.Value mapping as
    ''' AlamatCustomer at index 5.
    ''' </summary>
    Dim _AlamatPenerima As String = Nothing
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
            Return IIf(AlamatPenerima Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' TelpPenerima fills index 10 of RowArray. Like TelpCustomer, it keeps its text as given, and
    ''' the two are never copied from each other.
    ''' </summary>
    Dim _TelpPenerima As String = Nothing
    Public Property TelpPenerima() As String
        Get
            Return _TelpPenerima
        End Get
        Set(ByVal value As String)
            _TelpPenerima = value
        End Set
    End Property
    Public ReadOnly Property TelpPenerimaIsNull() As Boolean
        Get
            Return IIf(TelpPenerima Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' KodePickup fills index 11 and maps Nothing to DBNull.Value. PickupPoint at index 12 maps
    ''' Nothing to Nothing. Setting one of the pair leaves the other unchanged.
    ''' </summary>
    Dim _KodePickup As String = Nothing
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
            Return IIf(KodePickup Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' PickupPoint is listed in RowArray without IIf, so when both pickup fields are unset, index
    ''' 11 holds DBNull.Value and index 12 holds Nothing.
    ''' </summary>
    Dim _PickupPoint As String = Nothing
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
            Return IIf(PickupPoint Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' KodeDestinasi fills index 13 with the IIf mapping. DestinationPoint at index 14 is listed
    ''' without IIf, the same split as the pickup pair at indexes 11 and 12.
    ''' </summary>
    Dim _KodeDestinasi As String = Nothing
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
    Dim _DestinationPoint As String = Nothing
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
            Return IIf(DestinationPoint Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' KodeProduk fills index 15, wrapped in IIf. NamaProduk at index 16 is stored separately and
    ''' never looked up from this code, so the two can disagree.
    ''' </summary>
    Dim _KodeProduk As String = Nothing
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
            Return IIf(KodeProduk Is Nothing, True, False)
        End Get
    End Property
    Dim _NamaProduk As String = Nothing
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
            Return IIf(NamaProduk Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' FlagProduk fills index 17 of RowArray without IIf. Its text is not checked against any fixed
    ''' set of values, so any string, including "", is kept.
    ''' </summary>
    Dim _FlagProduk As String = Nothing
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
            Return IIf(FlagProduk Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' KodeLayanan fills index 18 with the IIf mapping, and NamaLayanan fills index 19 without it.
    ''' When both are unset, the array holds DBNull.Value and then Nothing.
    ''' </summary>
    Dim _KodeLayanan As String = Nothing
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
            Return IIf(KodeLayanan Is Nothing, True, False)
        End Get
    End Property
    Dim _NamaLayanan As String = Nothing
    Public Property NamaLayanan() As String
        Get
            Return _NamaLayanan
        End Get
        Set(ByVal value As String)
            _NamaLayanan = value
        End Set
    End Property
    Public ReadOnly Property NamaLayananIsNull() As Boolean
        Get
            Return IIf(NamaLayanan Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' PaketKonten fills index 20 of RowArray, wrapped in IIf, and is kept as free text of any
    ''' length.
    ''' </summary>
    Dim _PaketKonten As String = Nothing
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
            Return IIf(PaketKonten Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Assigning Nothing to an Integer stores 0, so Qty starts at 0. An unset quantity and a real 0
    ''' hold the same value.
    ''' </summary>
    Dim _Qty As Integer = Nothing
    ''' <summary>
    ''' Qty fills index 21 of RowArray as a boxed Integer in every case, never DBNull.Value or
    ''' Nothing. No sign check is made, so -3 is stored and passed on as -3.
    ''' </summary>
    Public Property Qty() As Integer
        Get
            ' Returns 0 for a record that was never given a quantity, which a reader cannot tell
            ' apart from an assigned 0.
            Return _Qty
        End Get
        Set(ByVal value As Integer)
            _Qty = value
        End Set
    End Property
    ''' <summary>
    ''' CObj boxes the Integer before the Is Nothing test. A boxed Integer is an object holding a
    ''' number, 0 when Qty was never set.
    ''' </summary>
    Public ReadOnly Property QtyIsNull() As Boolean
        Get
            Return IIf(CObj(Qty) Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Like Qty, this Integer starts at 0 rather than at an empty value.
    ''' </summary>
    Dim _KoliAkhir As Integer = Nothing
    ''' <summary>
    ''' KoliAkhir fills index 22 of RowArray as a boxed Integer. No relation to Qty is enforced, so
    ''' KoliAkhir = 5 with Qty = 2 is accepted as it is.
    ''' </summary>
    Public Property KoliAkhir() As Integer
        Get
            Return _KoliAkhir
        End Get
        Set(ByVal value As Integer)
            _KoliAkhir = value
        End Set
    End Property
    Public ReadOnly Property KoliAkhirIsNull() As Boolean
        Get
            Return IIf(CObj(KoliAkhir) Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' FlagKoli fills index 23 of RowArray, wrapped in IIf, so Nothing there becomes DBNull.Value.
    ''' </summary>
    Dim _FlagKoli As String = Nothing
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
            Return IIf(FlagKoli Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Decimal? keeps "not set" apart from 0, unlike the two Integer counts. The size, weight and
    ''' money fields below all follow this pattern.
    ''' </summary>
    Dim _Berat As Decimal? = Nothing
    ''' <summary>
    ''' Berat fills index 24 of RowArray without IIf. Unset, it gives Nothing; 2.5 gives a boxed
    ''' Decimal 2.5; and 0 gives a boxed 0, with BeratIsNull False.
    ''' </summary>
    Public Property Berat() As Decimal?
        Get
            Return _Berat
        End Get
        Set(ByVal value As Decimal?)
            _Berat = value
        End Set
    End Property
    Public ReadOnly Property BeratIsNull() As Boolean
        Get
            ' A stored 0 counts as present here, because a Decimal? holding 0 has a value; only a
            ' Berat that was never set, or was set to Nothing, reports True.
            Return IIf(Berat Is Nothing, True, False)
        End Get
    End Property
    Dim _Panjang As Decimal? = Nothing
    ''' <summary>
    ''' Panjang, Lebar and Tinggi fill indexes 25, 26 and 27 of RowArray. Each is set on its own,
    ''' and no product or total of them is computed anywhere in this class.
    ''' </summary>
    Public Property Panjang() As Decimal?
        Get
            Return _Panjang
        End Get
        Set(ByVal value As Decimal?)
            _Panjang = value
        End Set
    End Property
    Public ReadOnly Property PanjangIsNull() As Boolean
        Get
            Return IIf(Panjang Is Nothing, True, False)
        End Get
    End Property
    Dim _Lebar As Decimal? = Nothing
    Public Property Lebar() As Decimal?
        Get
            Return _Lebar
        End Get
        Set(ByVal value As Decimal?)
            _Lebar = value
        End Set
    End Property
    Public ReadOnly Property LebarIsNull() As Boolean
        Get
            Return IIf(Lebar Is Nothing, True, False)
        End Get
    End Property
    Dim _Tinggi As Decimal? = Nothing
    Public Property Tinggi() As Decimal?
        Get
            Return _Tinggi
        End Get
        Set(ByVal value As Decimal?)
            _Tinggi = value
        End Set
    End Property
    Public ReadOnly Property TinggiIsNull() As Boolean
        Get
            Return IIf(Tinggi Is Nothing, True, False)
        End Get
    End Property
    Dim _BeratFinal As Decimal? = Nothing
    ''' <summary>
    ''' BeratFinal fills index 28 of RowArray and is never derived from Berat or the three values
    ''' before it. With Berat = 2 and each of those at 10, BeratFinal stays Nothing until it is
    ''' assigned.
    ''' </summary>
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
            Return IIf(BeratFinal Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Held as text, while NilaiBarang and BiayaAsuransi below are Decimal?. This field's IsNull
    ''' follows the string rule, so an empty string counts as present.
    ''' </summary>
    Dim _Asuransi As String = Nothing
    ''' <summary>
    ''' Asuransi fills index 29 of RowArray without IIf. It is never parsed, so "0", "abc" and ""
    ''' are all kept as present text.
    ''' </summary>
    Public Property Asuransi() As String
        Get
            Return _Asuransi
        End Get
        Set(ByVal value As String)
            _Asuransi = value
        End Set
    End Property
    Public ReadOnly Property AsuransiIsNull() As Boolean
        Get
            Return IIf(Asuransi Is Nothing, True, False)
        End Get
    End Property
    Dim _NilaiBarang As Decimal? = Nothing
    ''' <summary>
    ''' NilaiBarang fills index 30 and BiayaAsuransi fills index 31. Neither is computed from the
    ''' other or from Asuransi, and both show Nothing in the array when unset.
    ''' </summary>
    Public Property NilaiBarang() As Decimal?
        Get
            Return _NilaiBarang
        End Get
        Set(ByVal value As Decimal?)
            _NilaiBarang = value
        End Set
    End Property
    Public ReadOnly Property NilaiBarangIsNull() As Boolean
        Get
            Return IIf(NilaiBarang Is Nothing, True, False)
        End Get
    End Property
    Dim _BiayaAsuransi As Decimal? = Nothing
    Public Property BiayaAsuransi() As Decimal?
        Get
            Return _BiayaAsuransi
        End Get
        Set(ByVal value As Decimal?)
            _BiayaAsuransi = value
        End Set
    End Property
    Public ReadOnly Property BiayaAsuransiIsNull() As Boolean
        Get
            Return IIf(BiayaAsuransi Is Nothing, True, False)
        End Get
    End Property
    Dim _BiayaKirimDasar As Decimal? = Nothing
    ''' <summary>
    ''' BiayaKirimDasar fills index 32 and is wrapped in IIf, so an unset value becomes
    ''' DBNull.Value, while the unset Decimal? slots at 31 and 33 hold Nothing.
    ''' </summary>
    Public Property BiayaKirimDasar() As Decimal?
        Get
            Return _BiayaKirimDasar
        End Get
        Set(ByVal value As Decimal?)
            _BiayaKirimDasar = value
        End Set
    End Property
    Public ReadOnly Property BiayaKirimDasarIsNull() As Boolean
        Get
            Return IIf(BiayaKirimDasar Is Nothing, True, False)
        End Get
    End Property
    Dim _PersenDiskon As Decimal? = Nothing
    ''' <summary>
    ''' PersenDiskon fills index 33 of RowArray. No range check is made, so 150 or -5 is stored
    ''' unchanged, and assigning it does not recompute Diskon.
    ''' </summary>
    Public Property PersenDiskon() As Decimal?
        Get
            Return _PersenDiskon
        End Get
        Set(ByVal value As Decimal?)
            _PersenDiskon = value
        End Set
    End Property
    Public ReadOnly Property PersenDiskonIsNull() As Boolean
        Get
            Return IIf(PersenDiskon Is Nothing, True, False)
        End Get
    End Property
    Dim _Diskon As Decimal? = Nothing
    ''' <summary>
    ''' Diskon fills index 34 of RowArray without IIf. It is independent of PersenDiskon and of
    ''' BiayaKirimDasar.
    ''' </summary>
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
    Dim _TotalBiayaKirim As Decimal? = Nothing
    ''' <summary>
    ''' TotalBiayaKirim fills index 35 of RowArray and is never computed here. With BiayaKirimDasar
    ''' = 100 and Diskon = 10 it stays unset, and shows DBNull.Value at index 35, until a total is
    ''' assigned.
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
            Return IIf(TotalBiayaKirim Is Nothing, True, False)
        End Get
    End Property
    Dim _KodeStatus As String = Nothing
    ''' <summary>
    ''' KodeStatus fills index 36 with the IIf mapping, and NamaStatus fills index 37 without it.
    ''' Setting either one changes only its own field.
    ''' </summary>
    Public Property KodeStatus() As String
        Get
            Return _KodeStatus
        End Get
        Set(ByVal value As String)
            _KodeStatus = value
        End Set
    End Property
    Public ReadOnly Property KodeStatusIsNull() As Boolean
        Get
            Return IIf(KodeStatus Is Nothing, True, False)
        End Get
    End Property
    Dim _NamaStatus As String = Nothing
    Public Property NamaStatus() As String
        Get
            Return _NamaStatus
        End Get
        Set(ByVal value As String)
            _NamaStatus = value
        End Set
    End Property
    Public ReadOnly Property NamaStatusIsNull() As Boolean
        Get
            Return IIf(NamaStatus Is Nothing, True, False)
        End Get
    End Property
    Dim _KodeAgen As String = Nothing
    ''' <summary>
    ''' KodeAgen fills index 38, wrapped in IIf, and NamaAgen fills index 39, listed plainly. When
    ''' both are unset, they show DBNull.Value and Nothing.
    ''' </summary>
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
            Return IIf(KodeAgen Is Nothing, True, False)
        End Get
    End Property
    Dim _NamaAgen As String = Nothing
    Public Property NamaAgen() As String
        Get
            Return _NamaAgen
        End Get
        Set(ByVal value As String)
            _NamaAgen = value
        End Set
    End Property
    Public ReadOnly Property NamaAgenIsNull() As Boolean
        Get
            Return IIf(NamaAgen Is Nothing, True, False)
        End Get
    End Property
    Dim _NoSuratJalan As String = Nothing
    ''' <summary>
    ''' NoSuratJalan fills index 40 without IIf, while TglSuratJalan at index 41 is wrapped. When
    ''' both are unset, the array holds Nothing followed by DBNull.Value.
    ''' </summary>
    Public Property NoSuratJalan() As String
        Get
            Return _NoSuratJalan
        End Get
        Set(ByVal value As String)
            _NoSuratJalan = value
        End Set
    End Property
    Public ReadOnly Property NoSuratJalanIsNull() As Boolean
        Get
            Return IIf(NoSuratJalan Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Same nullable Date pattern as TglPengiriman. RowArray maps an unset value to DBNull.Value,
    ''' not to Nothing.
    ''' </summary>
    Dim _TglSuratJalan As Date? = Nothing
    Public Property TglSuratJalan() As Date?
        Get
            Return _TglSuratJalan
        End Get
        Set(ByVal value As Date?)
            _TglSuratJalan = value
        End Set
    End Property
    Public ReadOnly Property TglSuratJalanIsNull() As Boolean
        Get
            Return IIf(TglSuratJalan Is Nothing, True, False)
        End Get
    End Property
    Dim _KodeAgenPenerima As String = Nothing
    ''' <summary>
    ''' KodeAgenPenerima fills index 42 with the IIf mapping. NamaAgenPenerima at index 43 is listed
    ''' without it, so when unset it gives Nothing.
    ''' </summary>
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
            Return IIf(KodeAgenPenerima Is Nothing, True, False)
        End Get
    End Property
    Dim _NamaAgenPenerima As String = Nothing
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
            Return IIf(NamaAgenPenerima Is Nothing, True, False)
        End Get
    End Property
    Dim _NoKonfirmasiKenek As String = Nothing
    ''' <summary>
    ''' NoKonfirmasiKenek fills index 44 as a plain value, and TglKonfirmasiKenek fills index 45
    ''' through IIf. Either can be set without the other.
    ''' </summary>
    Public Property NoKonfirmasiKenek() As String
        Get
            Return _NoKonfirmasiKenek
        End Get
        Set(ByVal value As String)
            _NoKonfirmasiKenek = value
        End Set
    End Property
    Public ReadOnly Property NoKonfirmasiKenekIsNull() As Boolean
        Get
            Return IIf(NoKonfirmasiKenek Is Nothing, True, False)
        End Get
    End Property
    Dim _TglKonfirmasiKenek As Date? = Nothing
    ''' <summary>
    ''' Assigning this date does not require NoKonfirmasiKenek to be set. The two are stored and
    ''' reported independently.
    ''' </summary>
    Public Property TglKonfirmasiKenek() As Date?
        Get
            Return _TglKonfirmasiKenek
        End Get
        Set(ByVal value As Date?)
            _TglKonfirmasiKenek = value
        End Set
    End Property
    Public ReadOnly Property TglKonfirmasiKenekIsNull() As Boolean
        Get
            Return IIf(TglKonfirmasiKenek Is Nothing, True, False)
        End Get
    End Property
    Dim _NoKonfirmasiSuratJalan As String = Nothing
    ''' <summary>
    ''' NoKonfirmasiSuratJalan fills index 46 without IIf. The date at index 47 that follows it in
    ''' the array is TglKonfirmasi, which is wrapped.
    ''' </summary>
    Public Property NoKonfirmasiSuratJalan() As String
        Get
            Return _NoKonfirmasiSuratJalan
        End Get
        Set(ByVal value As String)
            _NoKonfirmasiSuratJalan = value
        End Set
    End Property
    Public ReadOnly Property NoKonfirmasiSuratJalanIsNull() As Boolean
        Get
            Return IIf(NoKonfirmasiSuratJalan Is Nothing, True, False)
        End Get
    End Property
    Dim _TglKonfirmasi As Date? = Nothing
    Public Property TglKonfirmasi() As Date?
        Get
            Return _TglKonfirmasi
        End Get
        Set(ByVal value As Date?)
            _TglKonfirmasi = value
        End Set
    End Property
    Public ReadOnly Property TglKonfirmasiIsNull() As Boolean
        Get
            Return IIf(TglKonfirmasi Is Nothing, True, False)
        End Get
    End Property
    Dim _TglStatus As Date? = Nothing
    ''' <summary>
    ''' TglStatus fills index 48, the last slot of RowArray that maps Nothing to DBNull.Value. Every
    ''' slot after it is a plain value.
    ''' </summary>
    Public Property TglStatus() As Date?
        Get
            Return _TglStatus
        End Get
        Set(ByVal value As Date?)
            _TglStatus = value
        End Set
    End Property
    Public ReadOnly Property TglStatusIsNull() As Boolean
        Get
            Return IIf(TglStatus Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Double? rather than Decimal?, so values stored here can carry binary floating-point
    ''' rounding. The Decimal? fields do not.
    ''' </summary>
    Dim _Lintang As Double? = Nothing
    ''' <summary>
    ''' Lintang fills index 49 of RowArray without IIf. No range check is made, so 200, -200 or NaN
    ''' is stored, and NaN counts as present for LintangIsNull.
    ''' </summary>
    Public Property Lintang() As Double?
        Get
            Return _Lintang
        End Get
        Set(ByVal value As Double?)
            _Lintang = value
        End Set
    End Property
    Public ReadOnly Property LintangIsNull() As Boolean
        Get
            Return IIf(Lintang Is Nothing, True, False)
        End Get
    End Property
    Dim _Bujur As Double? = Nothing
    ''' <summary>
    ''' Bujur fills index 50 of RowArray and follows the same rules as Lintang: Nothing when unset,
    ''' and any Double kept as given.
    ''' </summary>
    Public Property Bujur() As Double?
        Get
            Return _Bujur
        End Get
        Set(ByVal value As Double?)
            _Bujur = value
        End Set
    End Property
    Public ReadOnly Property BujurIsNull() As Boolean
        Get
            Return IIf(Bujur Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Last declared property and last element of RowArray. Any new field appended after it must
    ''' also be appended at the end of the array to keep the positions aligned.
    ''' </summary>
    Dim _CatatanTracking As String = Nothing
    ''' <summary>
    ''' CatatanTracking fills index 51 of RowArray as a plain value, so when unset it gives Nothing.
    ''' Its text of any length, line breaks included, is kept unchanged.
    ''' </summary>
    Public Property CatatanTracking() As String
        Get
            Return _CatatanTracking
        End Get
        Set(ByVal value As String)
            _CatatanTracking = value
        End Set
    End Property
    Public ReadOnly Property CatatanTrackingIsNull() As Boolean
        Get
            Return IIf(CatatanTracking Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Builds one positional array per read, with 52 values in the order the properties are
    ''' declared: index 0 is NoPengiriman and index 51 is CatatanTracking. Whatever consumes it
    ''' reads by position, not by name. A property added, removed or moved must go to the same
    ''' position as its column, or every later value shifts into the wrong column.
    ''' </summary>
    Public ReadOnly Property RowArray As Object()
        Get
            ' Each wrapped value becomes DBNull.Value when it is Nothing; otherwise the value goes
            ' in as it is. A Date? or Decimal? that has a value is boxed as a plain Date or
            ' Decimal. Values listed without IIf, such as PIC, PickupPoint, NamaProduk, Berat,
            ' Asuransi, Lintang and Bujur, go in as Nothing when unset, not as DBNull.Value. Qty
            ' and KoliAkhir are always numbers, 0 when unset. IIf evaluates both of its branches
            ' every time, which here only reads properties and has no side effects.
            Return New Object() {NoPengiriman, _
                                  IIf(TglPengiriman Is Nothing, DBNull.Value, TglPengiriman), _
                                  IIf(TipeCustomer Is Nothing, DBNull.Value, TipeCustomer), _
                                  IIf(KodeCustomer Is Nothing, DBNull.Value, KodeCustomer), _
                                  IIf(NamaCustomer Is Nothing, DBNull.Value, NamaCustomer), _
                                  IIf(AlamatCustomer Is Nothing, DBNull.Value, AlamatCustomer), _
                                  IIf(TelpCustomer Is Nothing, DBNull.Value, TelpCustomer), _
                                  PIC, _
                                  IIf(NamaPenerima Is Nothing, DBNull.Value, NamaPenerima), _
                                  IIf(AlamatPenerima Is Nothing, DBNull.Value, AlamatPenerima), _
                                  IIf(TelpPenerima Is Nothing, DBNull.Value, TelpPenerima), _
                                  IIf(KodePickup Is Nothing, DBNull.Value, KodePickup), _
                                  PickupPoint, _
                                  IIf(KodeDestinasi Is Nothing, DBNull.Value, KodeDestinasi), _
                                  DestinationPoint, _
                                  IIf(KodeProduk Is Nothing, DBNull.Value, KodeProduk), _
                                  NamaProduk, _
                                  FlagProduk, _
                                  IIf(KodeLayanan Is Nothing, DBNull.Value, KodeLayanan), _
                                  NamaLayanan, _
                                  IIf(PaketKonten Is Nothing, DBNull.Value, PaketKonten), _
                                  Qty, _
                                  KoliAkhir, _
                                  IIf(FlagKoli Is Nothing, DBNull.Value, FlagKoli), _
                                  Berat, _
                                  Panjang, _
                                  Lebar, _
                                  Tinggi, _
                                  BeratFinal, _
                                  Asuransi, _
                                  NilaiBarang, _
                                  BiayaAsuransi, _
                                  IIf(BiayaKirimDasar Is Nothing, DBNull.Value, BiayaKirimDasar), _
                                  PersenDiskon, _
                                  Diskon, _
                                  IIf(TotalBiayaKirim Is Nothing, DBNull.Value, TotalBiayaKirim), _
                                  IIf(KodeStatus Is Nothing, DBNull.Value, KodeStatus), _
                                  NamaStatus, _
                                  IIf(KodeAgen Is Nothing, DBNull.Value, KodeAgen), _
                                  NamaAgen, _
                                  NoSuratJalan, _
                                  IIf(TglSuratJalan Is Nothing, DBNull.Value, TglSuratJalan), _
                                  IIf(KodeAgenPenerima Is Nothing, DBNull.Value, KodeAgenPenerima), _
                                  NamaAgenPenerima, _
                                  NoKonfirmasiKenek, _
                                  IIf(TglKonfirmasiKenek Is Nothing, DBNull.Value, TglKonfirmasiKenek), _
                                  NoKonfirmasiSuratJalan, _
                                  IIf(TglKonfirmasi Is Nothing, DBNull.Value, TglKonfirmasi), _
                                  IIf(TglStatus Is Nothing, DBNull.Value, TglStatus), _
                                  Lintang, _
                                  Bujur, _
                                  CatatanTracking}
        End Get
    End Property
End Class
