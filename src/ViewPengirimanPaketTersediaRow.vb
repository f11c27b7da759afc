Imports System.Data.SqlClient
''' <summary>
''' Holds one record as twenty-one independent values, each with a read/write property and a
''' read-only IsNull check, plus RowArray, which flattens them into a positional Object array.
''' Setters do no validation or conversion, so whatever a caller assigns, including Nothing or an
''' empty string, is stored as is.
''' </summary>
Public Class ViewPengirimanPaketTersediaRow
        ''' <summary>
        ''' String fields start as Nothing, so every text IsNull check returns True until its setter
        ''' runs. An empty string is not Nothing and counts as set.
        ''' </summary>
        Private _NoPengiriman As String = Nothing
        ''' <summary>
        ''' The ? suffix makes this Nullable(Of DateTime), so Nothing here means no value rather
        ''' than DateTime.MinValue.
        ''' </summary>
        Private _TglPengiriman? As DateTime = Nothing
        Private _TipeCustomer As String = Nothing
        Private _NamaCustomer As String = Nothing
        Private _NamaPenerima As String = Nothing
        Private _AlamatPenerima As String = Nothing
        Private _TelpPenerima As String = Nothing
        Private _PickupPoint As String = Nothing
        Private _KodeDestinasi As String = Nothing
        Private _DestinationPoint As String = Nothing
        Private _NamaProduk As String = Nothing
        Private _FlagProduk As String = Nothing
        ''' <summary>
        ''' Integer is not nullable, so assigning Nothing stores 0. Through this field, a quantity
        ''' that was never set looks the same as one set to 0.
        ''' </summary>
        Private _Qty As Integer = Nothing
        ''' <summary>
        ''' This is a Nullable decimal, like _TotalBiayaKirim below, so a missing weight stays
        ''' distinct from a weight of 0.
        ''' </summary>
        Private _BeratFinal? As Decimal = Nothing
        Private _PaketKonten As String = Nothing
        Private _Asuransi As String = Nothing
        Private _TotalBiayaKirim? As Decimal = Nothing
        Private _KodeAgen As String = Nothing
        Private _NamaAgenPembuat As String = Nothing
        Private _KodeAgenPenerima As String = Nothing
        ''' <summary>
        ''' Like _Qty, this starts at 0 rather than as an empty value.
        ''' </summary>
        Private _KoliAkhir As Integer = Nothing
        ''' <summary>
        ''' RowArray copies this property into index 0 as is, without replacing Nothing by
        ''' DBNull.Value.
        ''' </summary>
        Public Property NoPengiriman As String
            Get
                Return _NoPengiriman
            End Get
            Set(value As String)
                _NoPengiriman = value
            End Set
        End Property
        ''' <summary>
        ''' IIf evaluates both branches and returns Object, which is converted back to Boolean. The
        ''' result is True only when the reference is Nothing. Every text column below repeats this
        ''' pattern.
        ''' </summary>
        Public ReadOnly Property NoPengirimanIsNull As Boolean
            Get
                Return IIf(NoPengiriman Is Nothing, True, False)
            End Get
        End Property
        Public Property TglPengiriman As DateTime?
            Get
                Return _TglPengiriman
            End Get
            Set(value As DateTime?)
                _TglPengiriman = value
            End Set
        End Property
        ''' <summary>
        ''' For a Nullable, Is Nothing is True exactly when HasValue is False. A fresh instance
        ''' returns True here, and after TglPengiriman = DateTime.Now it returns False.
        ''' </summary>
        Public ReadOnly Property TglPengirimanIsNull As Boolean
            Get
                Return IIf(TglPengiriman Is Nothing, True, False)
            End Get
        End Property
        Public Property TipeCustomer As String
            Get
                Return _TipeCustomer
            End Get
            Set(value As String)
                _TipeCustomer = value
            End Set
        End Property
        Public ReadOnly Property TipeCustomerIsNull As Boolean
            Get
                Return IIf(TipeCustomer Is Nothing, True, False)
            End Get
        End Property
        Public Property NamaCustomer As String
            Get
                Return _NamaCustomer
            End Get
            Set(value As String)
                _NamaCustomer = value
            End Set
        End Property
        Public ReadOnly Property NamaCustomerIsNull As Boolean
            Get
                Return IIf(NamaCustomer Is Nothing, True, False)
            End Get
        End Property
        Public Property NamaPenerima As String
            Get
                Return _NamaPenerima
            End Get
            Set(value As String)
                _NamaPenerima = value
            End Set
        End Property
        Public ReadOnly Property NamaPenerimaIsNull As Boolean
            Get
                Return IIf(NamaPenerima Is Nothing, True, False)
            End Get
        End Property
        Public Property AlamatPenerima As String
            Get
                Return _AlamatPenerima
            End Get
            Set(value As String)
                _AlamatPenerima = value
            End Set
        End Property
        Public ReadOnly Property AlamatPenerimaIsNull As Boolean
            Get
                Return IIf(AlamatPenerima Is Nothing, True, False)
            End Get
        End Property
        Public Property TelpPenerima As String
            Get
                Return _TelpPenerima
            End Get
            Set(value As String)
                _TelpPenerima = value
            End Set
        End Property
        Public ReadOnly Property TelpPenerimaIsNull As Boolean
            Get
                Return IIf(TelpPenerima Is Nothing, True, False)
            End Get
        End Property
        ''' <summary>
        ''' RowArray places this value at index 7 as is, so an unset pickup point appears there as
        ''' Nothing.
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
        ''' <summary>
        ''' RowArray replaces Nothing with DBNull.Value for this column but not for PickupPoint or
        ''' DestinationPoint. The IsNull check and the array literal each test Nothing on their own,
        ''' so changing what counts as missing means editing both places.
        ''' </summary>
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
        Public Property NamaProduk As String
            Get
                Return _NamaProduk
            End Get
            Set(value As String)
                _NamaProduk = value
            End Set
        End Property
        Public ReadOnly Property NamaProdukIsNull As Boolean
            Get
                Return IIf(NamaProduk Is Nothing, True, False)
            End Get
        End Property
        Public Property FlagProduk As String
            Get
                Return _FlagProduk
            End Get
            Set(value As String)
                _FlagProduk = value
            End Set
        End Property
        Public ReadOnly Property FlagProdukIsNull As Boolean
            Get
                Return IIf(FlagProduk Is Nothing, True, False)
            End Get
        End Property
        ''' <summary>
        ''' The setter accepts any Integer, including negatives, and enforces no range.
        ''' </summary>
        Public Property Qty As Integer
            Get
                Return _Qty
            End Get
            Set(value As Integer)
                _Qty = value
            End Set
        End Property
        Public ReadOnly Property QtyIsNull As Boolean
            Get
                Return IIf(CObj(Qty) Is Nothing, True, False)
            End Get
        End Property
        ''' <summary>
        ''' Assigning Nothing clears the weight. Assigning 0D stores a value, after which
        ''' BeratFinalIsNull returns False.
        ''' </summary>
        Public Property BeratFinal As Decimal?
            Get
                Return _BeratFinal
            End Get
            Set(value As Decimal?)
                _BeratFinal = value
            End Set
        End Property
        Public ReadOnly Property BeratFinalIsNull As Boolean
            Get
                Return IIf(BeratFinal Is Nothing, True, False)
            End Get
        End Property
        Public Property PaketKonten As String
            Get
                Return _PaketKonten
            End Get
            Set(value As String)
                _PaketKonten = value
            End Set
        End Property
        Public ReadOnly Property PaketKontenIsNull As Boolean
            Get
                Return IIf(PaketKonten Is Nothing, True, False)
            End Get
        End Property
        Public Property Asuransi As String
            Get
                Return _Asuransi
            End Get
            Set(value As String)
                _Asuransi = value
            End Set
        End Property
        Public ReadOnly Property AsuransiIsNull As Boolean
            Get
                Return IIf(Asuransi Is Nothing, True, False)
            End Get
        End Property
        ''' <summary>
        ''' Nothing and 0D are different states here: only Nothing makes TotalBiayaKirimIsNull True
        ''' and puts DBNull.Value into index 16 of RowArray.
        ''' </summary>
        Public Property TotalBiayaKirim As Decimal?
            Get
                Return _TotalBiayaKirim
            End Get
            Set(value As Decimal?)
                _TotalBiayaKirim = value
            End Set
        End Property
        Public ReadOnly Property TotalBiayaKirimIsNull As Boolean
            Get
                Return IIf(TotalBiayaKirim Is Nothing, True, False)
            End Get
        End Property
        ''' <summary>
        ''' RowArray writes DBNull.Value at index 17 when this is Nothing, while NamaAgenPembuat,
        ''' read right after it at index 18, is passed through unchanged.
        ''' </summary>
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
        Public Property NamaAgenPembuat As String
            Get
                Return _NamaAgenPembuat
            End Get
            Set(value As String)
                _NamaAgenPembuat = value
            End Set
        End Property
        Public ReadOnly Property NamaAgenPembuatIsNull As Boolean
            Get
                Return IIf(NamaAgenPembuat Is Nothing, True, False)
            End Get
        End Property
        Public Property KodeAgenPenerima As String
            Get
                Return _KodeAgenPenerima
            End Get
            Set(value As String)
                _KodeAgenPenerima = value
            End Set
        End Property
        Public ReadOnly Property KodeAgenPenerimaIsNull As Boolean
            Get
                Return IIf(KodeAgenPenerima Is Nothing, True, False)
            End Get
        End Property
        ''' <summary>
        ''' The value is stored and returned unchanged. It is the last element, index 20, of
        ''' RowArray.
        ''' </summary>
        Public Property KoliAkhir As Integer
            Get
                Return _KoliAkhir
            End Get
            Set(value As Integer)
                _KoliAkhir = value
            End Set
        End Property
        Public ReadOnly Property KoliAkhirIsNull As Boolean
            Get
                Return IIf(CObj(KoliAkhir) Is Nothing, True, False)
            End Get
        End Property
        ''' <summary>
        ''' A new array is built on every read. Editing the returned array does not touch the
        ''' fields, and setting a field later does not change an array already taken. Positions are
        ''' fixed by the literal and follow field declaration order, from index 0 (NoPengiriman) to
        ''' index 20 (KoliAkhir), so inserting or reordering an element shifts the indices of
        ''' everything after it.
        ''' </summary>
        Public ReadOnly Property RowArray As Object()
            Get
                ' Ten values go through IIf, which replaces Nothing with DBNull.Value:
                ' TglPengiriman, TipeCustomer, NamaCustomer, NamaPenerima, AlamatPenerima,
                ' TelpPenerima, KodeDestinasi, TotalBiayaKirim, KodeAgen and KodeAgenPenerima. The
                ' other eleven are placed as their current values. Trace with only NoPengiriman =
                ' "A1" set: index 0 holds "A1", index 1 holds DBNull.Value, index 7 holds Nothing,
                ' index 12 holds 0, and index 13 holds Nothing because an empty Nullable boxes to
                ' Nothing. Because IIf returns Object, a set date or decimal is boxed as its
                ' underlying type.
                Return New Object() {NoPengiriman, IIf(TglPengiriman Is Nothing, DBNull.Value, TglPengiriman), IIf(TipeCustomer Is Nothing, DBNull.Value, TipeCustomer), IIf(NamaCustomer Is Nothing, DBNull.Value, NamaCustomer), IIf(NamaPenerima Is Nothing, DBNull.Value, NamaPenerima), IIf(AlamatPenerima Is Nothing, DBNull.Value, AlamatPenerima), IIf(TelpPenerima Is Nothing, DBNull.Value, TelpPenerima), PickupPoint, IIf(KodeDestinasi Is Nothing, DBNull.Value, KodeDestinasi), DestinationPoint, NamaProduk, FlagProduk, Qty, BeratFinal, PaketKonten, Asuransi, IIf(TotalBiayaKirim Is Nothing, DBNull.Value, TotalBiayaKirim), IIf(KodeAgen Is Nothing, DBNull.Value, KodeAgen), NamaAgenPembuat, IIf(KodeAgenPenerima Is Nothing, DBNull.Value, KodeAgenPenerima), KoliAkhir}
            End Get
        End Property
    End Class
