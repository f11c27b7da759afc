' Holds one record's values in private fields, each exposed through a read/write property and a
' paired read-only IsNull property that reports whether the value is currently Nothing. Setters
' store whatever they are given, with no validation, trimming or conversion, so Nothing stays a
' legal value and means "unset". RowArray reads the properties back in declaration order and
' replaces most unset values with DBNull.Value, producing a positional object array. Anything that
' consumes that array depends on its order, so a new field has to be added to the fields, the
' properties and the array at the same position.
Option Strict On
Option Explicit On

'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Administration_AgentRow
	
	''' <summary>
	''' Reference-type fields start as Nothing, and that initial Nothing is what the IsNull
	''' properties and RowArray treat as "no value".
	''' </summary>
	Private _KodeAgen As String = Nothing
	
	Private _NamaAgen As String = Nothing
	
	Private _LokasiAgen As String = Nothing
	
	Private _PenanggungJawab As String = Nothing
	
	Private _NoTlp As String = Nothing
	
	''' <summary>
	''' Nullable so that a missing date is Nothing rather than the default Date value, which lets
	''' TglBerlakuSertifikatIsNull and RowArray tell an unset date from a real one.
	''' </summary>
	Private _TglBerlakuSertifikat As Date? = Nothing
	
	Private _TglBerakhirSertifikat As Date? = Nothing
	
	Private _FotoSertifikat As String = Nothing
	
	Private _WarnaBangku As String = Nothing
	
	Private _KodePickup As String = Nothing
	
	''' <summary>
	''' Nullable Decimal, so an unset amount is Nothing rather than 0D and can be written out as
	''' DBNull.Value by RowArray.
	''' </summary>
	Private _Komisi As Decimal? = Nothing
	
	''' <summary>
	''' Unlike the other numeric fields this is a plain Integer starting at 0, so it always holds a
	''' number.
	''' </summary>
	Private _HandlingPassenger As Integer = 0
	
	Private _PrefixCode As String = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Private _PengirimanPaket As String = Nothing
	
	Private _PenerimaanPaket As String = Nothing
	
	''' <summary>
	''' Nullable for the same reason as _Komisi: an unset value is kept apart from 0D.
	''' </summary>
	Private _PersenPengirimanPaket As Decimal? = Nothing
	
	Private _PersenPenerimaanPaket As Decimal? = Nothing
	
	Private _KodeDestinasi As String = Nothing
	
	Private _PenjualanTiket As String = Nothing
	
	Private _Divisi As String = Nothing
	
	Private _Wilayah As String = Nothing
	
	Private _OtherFee As Decimal? = Nothing
	
	Private _FoodFee As String = Nothing
	
	Private _AgentFee As Decimal? = Nothing
	
	''' <summary>
	''' The setter copies the reference as is; an empty string is stored and is not treated as
	''' Nothing.
	''' </summary>
	Public Property KodeAgen As String
		Get
			Return Me._KodeAgen
		End Get
		Set
			Me._KodeAgen = value
		End Set
	End Property
	
	''' <summary>
	''' True exactly when KodeAgen is Nothing; the IsNull properties that follow use the same
	''' pattern for their own property.
	''' </summary>
	Public ReadOnly Property KodeAgenIsNull As Boolean
		Get
			' IIf returns Object, and Option Strict On forbids the implicit narrowing to Boolean,
			' hence the explicit CBool.
			Return CBool(IIf((Me.KodeAgen Is Nothing), True, False))
		End Get
	End Property
	
	Public Property NamaAgen As String
		Get
			Return Me._NamaAgen
		End Get
		Set
			Me._NamaAgen = value
		End Set
	End Property
	
	Public ReadOnly Property NamaAgenIsNull As Boolean
		Get
			Return CBool(IIf((Me.NamaAgen Is Nothing), True, False))
		End Get
	End Property
	
	Public Property LokasiAgen As String
		Get
			Return Me._LokasiAgen
		End Get
		Set
			Me._LokasiAgen = value
		End Set
	End Property
	
	Public ReadOnly Property LokasiAgenIsNull As Boolean
		Get
			Return CBool(IIf((Me.LokasiAgen Is Nothing), True, False))
		End Get
	End Property
	
	Public Property PenanggungJawab As String
		Get
			Return Me._PenanggungJawab
		End Get
		Set
			Me._PenanggungJawab = value
		End Set
	End Property
	
	Public ReadOnly Property PenanggungJawabIsNull As Boolean
		Get
			Return CBool(IIf((Me.PenanggungJawab Is Nothing), True, False))
		End Get
	End Property
	
	Public Property NoTlp As String
		Get
			Return Me._NoTlp
		End Get
		Set
			Me._NoTlp = value
		End Set
	End Property
	
	Public ReadOnly Property NoTlpIsNull As Boolean
		Get
			Return CBool(IIf((Me.NoTlp Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' Assigning Nothing clears the value, after which TglBerlakuSertifikatIsNull reports True.
	''' </summary>
	Public Property TglBerlakuSertifikat As Date?
		Get
			Return Me._TglBerlakuSertifikat
		End Get
		Set
			Me._TglBerlakuSertifikat = value
		End Set
	End Property
	
	Public ReadOnly Property TglBerlakuSertifikatIsNull As Boolean
		Get
			' For a Date? the Is Nothing test is True when the nullable has no value, not when it
			' holds some particular date.
			Return CBool(IIf((Me.TglBerlakuSertifikat Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TglBerakhirSertifikat As Date?
		Get
			Return Me._TglBerakhirSertifikat
		End Get
		Set
			Me._TglBerakhirSertifikat = value
		End Set
	End Property
	
	Public ReadOnly Property TglBerakhirSertifikatIsNull As Boolean
		Get
			Return CBool(IIf((Me.TglBerakhirSertifikat Is Nothing), True, False))
		End Get
	End Property
	
	Public Property FotoSertifikat As String
		Get
			Return Me._FotoSertifikat
		End Get
		Set
			Me._FotoSertifikat = value
		End Set
	End Property
	
	Public ReadOnly Property FotoSertifikatIsNull As Boolean
		Get
			Return CBool(IIf((Me.FotoSertifikat Is Nothing), True, False))
		End Get
	End Property
	
	Public Property WarnaBangku As String
		Get
			Return Me._WarnaBangku
		End Get
		Set
			Me._WarnaBangku = value
		End Set
	End Property
	
	Public ReadOnly Property WarnaBangkuIsNull As Boolean
		Get
			Return CBool(IIf((Me.WarnaBangku Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodePickup As String
		Get
			Return Me._KodePickup
		End Get
		Set
			Me._KodePickup = value
		End Set
	End Property
	
	Public ReadOnly Property KodePickupIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodePickup Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' Stores the value unchanged; no rounding or range check is applied here.
	''' </summary>
	Public Property Komisi As Decimal?
		Get
			Return Me._Komisi
		End Get
		Set
			Me._Komisi = value
		End Set
	End Property
	
	Public ReadOnly Property KomisiIsNull As Boolean
		Get
			' Same test as the date properties: True only when Komisi has no value, so a stored 0D
			' reports False.
			Return CBool(IIf((Me.Komisi Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' Any Integer is accepted, including negatives; no range check is applied.
	''' </summary>
	Public Property HandlingPassenger As Integer
		Get
			Return Me._HandlingPassenger
		End Get
		Set
			Me._HandlingPassenger = value
		End Set
	End Property
	
	Public ReadOnly Property HandlingPassengerIsNull As Boolean
		Get
			Return CBool(IIf((CObj(Me.HandlingPassenger) Is Nothing), True, False))
		End Get
	End Property
	
	Public Property PrefixCode As String
		Get
			Return Me._PrefixCode
		End Get
		Set
			Me._PrefixCode = value
		End Set
	End Property
	
	Public ReadOnly Property PrefixCodeIsNull As Boolean
		Get
			Return CBool(IIf((Me.PrefixCode Is Nothing), True, False))
		End Get
	End Property
	
	Public Property CB As String
		Get
			Return Me._CB
		End Get
		Set
			Me._CB = value
		End Set
	End Property
	
	Public ReadOnly Property CBIsNull As Boolean
		Get
			Return CBool(IIf((Me.CB Is Nothing), True, False))
		End Get
	End Property
	
	Public Property CO As Date?
		Get
			Return Me._CO
		End Get
		Set
			Me._CO = value
		End Set
	End Property
	
	Public ReadOnly Property COIsNull As Boolean
		Get
			Return CBool(IIf((Me.CO Is Nothing), True, False))
		End Get
	End Property
	
	Public Property MB As String
		Get
			Return Me._MB
		End Get
		Set
			Me._MB = value
		End Set
	End Property
	
	Public ReadOnly Property MBIsNull As Boolean
		Get
			Return CBool(IIf((Me.MB Is Nothing), True, False))
		End Get
	End Property
	
	Public Property MO As Date?
		Get
			Return Me._MO
		End Get
		Set
			Me._MO = value
		End Set
	End Property
	
	Public ReadOnly Property MOIsNull As Boolean
		Get
			Return CBool(IIf((Me.MO Is Nothing), True, False))
		End Get
	End Property
	
	Public Property PengirimanPaket As String
		Get
			Return Me._PengirimanPaket
		End Get
		Set
			Me._PengirimanPaket = value
		End Set
	End Property
	
	Public ReadOnly Property PengirimanPaketIsNull As Boolean
		Get
			Return CBool(IIf((Me.PengirimanPaket Is Nothing), True, False))
		End Get
	End Property
	
	Public Property PenerimaanPaket As String
		Get
			Return Me._PenerimaanPaket
		End Get
		Set
			Me._PenerimaanPaket = value
		End Set
	End Property
	
	Public ReadOnly Property PenerimaanPaketIsNull As Boolean
		Get
			Return CBool(IIf((Me.PenerimaanPaket Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' Stored unchanged like Komisi; no scaling or range check is applied when it is set.
	''' </summary>
	Public Property PersenPengirimanPaket As Decimal?
		Get
			Return Me._PersenPengirimanPaket
		End Get
		Set
			Me._PersenPengirimanPaket = value
		End Set
	End Property
	
	Public ReadOnly Property PersenPengirimanPaketIsNull As Boolean
		Get
			Return CBool(IIf((Me.PersenPengirimanPaket Is Nothing), True, False))
		End Get
	End Property
	
	Public Property PersenPenerimaanPaket As Decimal?
		Get
			Return Me._PersenPenerimaanPaket
		End Get
		Set
			Me._PersenPenerimaanPaket = value
		End Set
	End Property
	
	Public ReadOnly Property PersenPenerimaanPaketIsNull As Boolean
		Get
			Return CBool(IIf((Me.PersenPenerimaanPaket Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeDestinasi As String
		Get
			Return Me._KodeDestinasi
		End Get
		Set
			Me._KodeDestinasi = value
		End Set
	End Property
	
	Public ReadOnly Property KodeDestinasiIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeDestinasi Is Nothing), True, False))
		End Get
	End Property
	
	Public Property PenjualanTiket As String
		Get
			Return Me._PenjualanTiket
		End Get
		Set
			Me._PenjualanTiket = value
		End Set
	End Property
	
	Public ReadOnly Property PenjualanTiketIsNull As Boolean
		Get
			Return CBool(IIf((Me.PenjualanTiket Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Divisi As String
		Get
			Return Me._Divisi
		End Get
		Set
			Me._Divisi = value
		End Set
	End Property
	
	Public ReadOnly Property DivisiIsNull As Boolean
		Get
			Return CBool(IIf((Me.Divisi Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Wilayah As String
		Get
			Return Me._Wilayah
		End Get
		Set
			Me._Wilayah = value
		End Set
	End Property
	
	Public ReadOnly Property WilayahIsNull As Boolean
		Get
			Return CBool(IIf((Me.Wilayah Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' Stored unchanged; Nothing means no amount was given, and RowArray turns it into
	''' DBNull.Value.
	''' </summary>
	Public Property OtherFee As Decimal?
		Get
			Return Me._OtherFee
		End Get
		Set
			Me._OtherFee = value
		End Set
	End Property
	
	Public ReadOnly Property OtherFeeIsNull As Boolean
		Get
			Return CBool(IIf((Me.OtherFee Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' Typed as String rather than Decimal?, so it is passed through as text and only its presence
	''' is checked.
	''' </summary>
	Public Property FoodFee As String
		Get
			Return Me._FoodFee
		End Get
		Set
			Me._FoodFee = value
		End Set
	End Property
	
	Public ReadOnly Property FoodFeeIsNull As Boolean
		Get
			Return CBool(IIf((Me.FoodFee Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' Nullable like OtherFee; Nothing means unset and becomes DBNull.Value in RowArray.
	''' </summary>
	Public Property AgentFee As Decimal?
		Get
			Return Me._AgentFee
		End Get
		Set
			Me._AgentFee = value
		End Set
	End Property
	
	Public ReadOnly Property AgentFeeIsNull As Boolean
		Get
			Return CBool(IIf((Me.AgentFee Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' A new array is built on every read, so changing its elements does not change this object's
	''' fields.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' Elements follow field declaration order, 28 in total, indexes 0 to 27: for example
			' Komisi sits at index 10 and AgentFee at index 27. IIf evaluates both branches, which
			' is harmless here because CObj of an empty nullable yields Nothing without throwing.
			' Example: with Komisi = 12.5D, index 10 holds the boxed Decimal 12.5; after Komisi =
			' Nothing, index 10 holds DBNull.Value. String values take the same route: NamaAgen =
			' "A" gives "A" at index 1, and Nothing gives DBNull.Value.
			Return New Object() {Me.KodeAgen, _
					IIf((Me.NamaAgen Is Nothing), System.DBNull.Value, CObj(Me.NamaAgen)), _
					IIf((Me.LokasiAgen Is Nothing), System.DBNull.Value, CObj(Me.LokasiAgen)), _
					IIf((Me.PenanggungJawab Is Nothing), System.DBNull.Value, CObj(Me.PenanggungJawab)), _
					IIf((Me.NoTlp Is Nothing), System.DBNull.Value, CObj(Me.NoTlp)), _
					IIf((Me.TglBerlakuSertifikat Is Nothing), System.DBNull.Value, CObj(Me.TglBerlakuSertifikat)), _
					IIf((Me.TglBerakhirSertifikat Is Nothing), System.DBNull.Value, CObj(Me.TglBerakhirSertifikat)), _
					IIf((Me.FotoSertifikat Is Nothing), System.DBNull.Value, CObj(Me.FotoSertifikat)), _
					IIf((Me.WarnaBangku Is Nothing), System.DBNull.Value, CObj(Me.WarnaBangku)), _
					IIf((Me.KodePickup Is Nothing), System.DBNull.Value, CObj(Me.KodePickup)), _
					IIf((Me.Komisi Is Nothing), System.DBNull.Value, CObj(Me.Komisi)), _
					IIf((CObj(Me.HandlingPassenger) Is Nothing), System.DBNull.Value, CObj(Me.HandlingPassenger)), _
					IIf((Me.PrefixCode Is Nothing), System.DBNull.Value, CObj(Me.PrefixCode)), _
					Me.CB, _
					Me.CO, _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO)), _
					IIf((Me.PengirimanPaket Is Nothing), System.DBNull.Value, CObj(Me.PengirimanPaket)), _
					IIf((Me.PenerimaanPaket Is Nothing), System.DBNull.Value, CObj(Me.PenerimaanPaket)), _
					IIf((Me.PersenPengirimanPaket Is Nothing), System.DBNull.Value, CObj(Me.PersenPengirimanPaket)), _
					IIf((Me.PersenPenerimaanPaket Is Nothing), System.DBNull.Value, CObj(Me.PersenPenerimaanPaket)), _
					IIf((Me.KodeDestinasi Is Nothing), System.DBNull.Value, CObj(Me.KodeDestinasi)), _
					IIf((Me.PenjualanTiket Is Nothing), System.DBNull.Value, CObj(Me.PenjualanTiket)), _
					IIf((Me.Divisi Is Nothing), System.DBNull.Value, CObj(Me.Divisi)), _
					IIf((Me.Wilayah Is Nothing), System.DBNull.Value, CObj(Me.Wilayah)), _
					IIf((Me.OtherFee Is Nothing), System.DBNull.Value, CObj(Me.OtherFee)), _
					IIf((Me.FoodFee Is Nothing), System.DBNull.Value, CObj(Me.FoodFee)), _
					IIf((Me.AgentFee Is Nothing), System.DBNull.Value, CObj(Me.AgentFee))}
		End Get
	End Property
	
End Class
