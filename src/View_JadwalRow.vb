'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class View_JadwalRow
	
	''' <summary>
	''' Every backing field starts as Nothing, and the matching IsNull property reports True until a
	''' value is assigned.
	''' </summary>
	Private _KodePerjalanan As String = Nothing
	
	Private _KodeRute As String = Nothing
	
	Private _KodeBus As String = Nothing
	
	Private _KodeDriver As String = Nothing
	
	Private _KodeKenek As String = Nothing
	
	''' <summary>
	''' Kept as Date? so that an unset time stays distinct from Date.MinValue and becomes DBNull in
	''' RowArray.
	''' </summary>
	Private _WaktuKeberangkatan As Date? = Nothing
	
	Private _WaktuSampai As Date? = Nothing
	
	Private _Catatan As String = Nothing
	
	Private _KodeDriver2 As String = Nothing
	
	Private _Status As String = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Private _OpenAPI As String = Nothing
	
	Private _KodeJadwalRute As String = Nothing
	
	Private _Tripcode As String = Nothing
	
	Private _KodeRestoran As String = Nothing
	
	Private _WaktuTibaRestoran As Date? = Nothing
	
	''' <summary>
	''' A missing price stays distinct from a price of zero. RowArray sends Nothing as DBNull.Value
	''' and 0D as 0.
	''' </summary>
	Private _Harga As Decimal? = Nothing
	
	Private _PotonganHarga As Decimal? = Nothing
	
	Private _TipeBangku As String = Nothing
	
	''' <summary>
	''' Integer? so an unset id is not confused with 0.
	''' </summary>
	Private _IdJadwal As Integer? = Nothing
	
	Private _RN As String = Nothing
	
	Private _BasedPrice As String = Nothing
	
	Public Property KodePerjalanan As String
		Get
			Return Me._KodePerjalanan
		End Get
		Set
			' The setter stores the value as given, with no trimming or checks. Assigning Nothing
			' makes KodePerjalananIsNull True again.
			Me._KodePerjalanan = value
		End Set
	End Property
	
	''' <summary>
	''' True only for Nothing. An empty string "" counts as a value, so the property is False for
	''' it.
	''' </summary>
	Public ReadOnly Property KodePerjalananIsNull As Boolean
		Get
			' IIf returns Object, which is why CBool converts the result back to Boolean.
			Return CBool(IIf((Me.KodePerjalanan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeRute As String
		Get
			Return Me._KodeRute
		End Get
		Set
			Me._KodeRute = value
		End Set
	End Property
	
	Public ReadOnly Property KodeRuteIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeRute Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeBus As String
		Get
			Return Me._KodeBus
		End Get
		Set
			Me._KodeBus = value
		End Set
	End Property
	
	Public ReadOnly Property KodeBusIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeBus Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeDriver As String
		Get
			Return Me._KodeDriver
		End Get
		Set
			Me._KodeDriver = value
		End Set
	End Property
	
	Public ReadOnly Property KodeDriverIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeDriver Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeKenek As String
		Get
			Return Me._KodeKenek
		End Get
		Set
			Me._KodeKenek = value
		End Set
	End Property
	
	Public ReadOnly Property KodeKenekIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeKenek Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' Stores any Date, time of day included. Nothing here compares it with WaktuSampai.
	''' </summary>
	Public Property WaktuKeberangkatan As Date?
		Get
			Return Me._WaktuKeberangkatan
		End Get
		Set
			Me._WaktuKeberangkatan = value
		End Set
	End Property
	
	''' <summary>
	''' For a Date?, Is Nothing tests for a missing value. It is False once any date, even
	''' Date.MinValue, has been stored.
	''' </summary>
	Public ReadOnly Property WaktuKeberangkatanIsNull As Boolean
		Get
			Return CBool(IIf((Me.WaktuKeberangkatan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property WaktuSampai As Date?
		Get
			Return Me._WaktuSampai
		End Get
		Set
			Me._WaktuSampai = value
		End Set
	End Property
	
	Public ReadOnly Property WaktuSampaiIsNull As Boolean
		Get
			Return CBool(IIf((Me.WaktuSampai Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Catatan As String
		Get
			Return Me._Catatan
		End Get
		Set
			Me._Catatan = value
		End Set
	End Property
	
	Public ReadOnly Property CatatanIsNull As Boolean
		Get
			Return CBool(IIf((Me.Catatan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeDriver2 As String
		Get
			Return Me._KodeDriver2
		End Get
		Set
			Me._KodeDriver2 = value
		End Set
	End Property
	
	Public ReadOnly Property KodeDriver2IsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeDriver2 Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Status As String
		Get
			Return Me._Status
		End Get
		Set
			Me._Status = value
		End Set
	End Property
	
	Public ReadOnly Property StatusIsNull As Boolean
		Get
			Return CBool(IIf((Me.Status Is Nothing), True, False))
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
	
	Public Property OpenAPI As String
		Get
			Return Me._OpenAPI
		End Get
		Set
			Me._OpenAPI = value
		End Set
	End Property
	
	Public ReadOnly Property OpenAPIIsNull As Boolean
		Get
			Return CBool(IIf((Me.OpenAPI Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeJadwalRute As String
		Get
			Return Me._KodeJadwalRute
		End Get
		Set
			Me._KodeJadwalRute = value
		End Set
	End Property
	
	Public ReadOnly Property KodeJadwalRuteIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeJadwalRute Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Tripcode As String
		Get
			Return Me._Tripcode
		End Get
		Set
			Me._Tripcode = value
		End Set
	End Property
	
	Public ReadOnly Property TripcodeIsNull As Boolean
		Get
			Return CBool(IIf((Me.Tripcode Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeRestoran As String
		Get
			Return Me._KodeRestoran
		End Get
		Set
			Me._KodeRestoran = value
		End Set
	End Property
	
	Public ReadOnly Property KodeRestoranIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeRestoran Is Nothing), True, False))
		End Get
	End Property
	
	Public Property WaktuTibaRestoran As Date?
		Get
			Return Me._WaktuTibaRestoran
		End Get
		Set
			Me._WaktuTibaRestoran = value
		End Set
	End Property
	
	Public ReadOnly Property WaktuTibaRestoranIsNull As Boolean
		Get
			Return CBool(IIf((Me.WaktuTibaRestoran Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Harga As Decimal?
		Get
			Return Me._Harga
		End Get
		Set
			Me._Harga = value
		End Set
	End Property
	
	''' <summary>
	''' For example, Harga = 0D gives HargaIsNull False; only Nothing gives True.
	''' </summary>
	Public ReadOnly Property HargaIsNull As Boolean
		Get
			Return CBool(IIf((Me.Harga Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' Stored independently of Harga. Nothing in this class subtracts it from Harga or checks it
	''' against Harga.
	''' </summary>
	Public Property PotonganHarga As Decimal?
		Get
			Return Me._PotonganHarga
		End Get
		Set
			Me._PotonganHarga = value
		End Set
	End Property
	
	Public ReadOnly Property PotonganHargaIsNull As Boolean
		Get
			Return CBool(IIf((Me.PotonganHarga Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TipeBangku As String
		Get
			Return Me._TipeBangku
		End Get
		Set
			Me._TipeBangku = value
		End Set
	End Property
	
	Public ReadOnly Property TipeBangkuIsNull As Boolean
		Get
			Return CBool(IIf((Me.TipeBangku Is Nothing), True, False))
		End Get
	End Property
	
	Public Property IdJadwal As Integer?
		Get
			Return Me._IdJadwal
		End Get
		Set
			Me._IdJadwal = value
		End Set
	End Property
	
	''' <summary>
	''' For example, IdJadwal = 0 gives False, because 0 is a stored value.
	''' </summary>
	Public ReadOnly Property IdJadwalIsNull As Boolean
		Get
			Return CBool(IIf((Me.IdJadwal Is Nothing), True, False))
		End Get
	End Property
	
	Public Property RN As String
		Get
			Return Me._RN
		End Get
		Set
			Me._RN = value
		End Set
	End Property
	
	Public ReadOnly Property RNIsNull As Boolean
		Get
			Return CBool(IIf((Me.RN Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' Typed String, unlike Harga and PotonganHarga, so RowArray places its text, not a number.
	''' </summary>
	Public Property BasedPrice As String
		Get
			Return Me._BasedPrice
		End Get
		Set
			Me._BasedPrice = value
		End Set
	End Property
	
	Public ReadOnly Property BasedPriceIsNull As Boolean
		Get
			Return CBool(IIf((Me.BasedPrice Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' Builds 25 values, one per field, in field-declaration order, so any consumer matching them
	''' to columns by position needs columns in that same order. Unset values become DBNull.Value,
	''' except KodePerjalanan, KodeRute and RN, which are placed as they are, so Nothing stays
	''' Nothing in those three slots.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' IIf evaluates both branches, which is harmless here since the getters have no side
			' effects. CObj boxes the underlying value, so a Harga of 1500D arrives as a boxed
			' Decimal 1500.
			Return New Object() { _
					Me.KodePerjalanan, _
					Me.KodeRute, _
					IIf((Me.KodeBus Is Nothing), System.DBNull.Value, CObj(Me.KodeBus)), _
					IIf((Me.KodeDriver Is Nothing), System.DBNull.Value, CObj(Me.KodeDriver)), _
					IIf((Me.KodeKenek Is Nothing), System.DBNull.Value, CObj(Me.KodeKenek)), _
					IIf((Me.WaktuKeberangkatan Is Nothing), System.DBNull.Value, CObj(Me.WaktuKeberangkatan)), _
					IIf((Me.WaktuSampai Is Nothing), System.DBNull.Value, CObj(Me.WaktuSampai)), _
					IIf((Me.Catatan Is Nothing), System.DBNull.Value, CObj(Me.Catatan)), _
					IIf((Me.KodeDriver2 Is Nothing), System.DBNull.Value, CObj(Me.KodeDriver2)), _
					IIf((Me.Status Is Nothing), System.DBNull.Value, CObj(Me.Status)), _
					IIf((Me.CB Is Nothing), System.DBNull.Value, CObj(Me.CB)), _
					IIf((Me.CO Is Nothing), System.DBNull.Value, CObj(Me.CO)), _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO)), _
					IIf((Me.OpenAPI Is Nothing), System.DBNull.Value, CObj(Me.OpenAPI)), _
					IIf((Me.KodeJadwalRute Is Nothing), System.DBNull.Value, CObj(Me.KodeJadwalRute)), _
					IIf((Me.Tripcode Is Nothing), System.DBNull.Value, CObj(Me.Tripcode)), _
					IIf((Me.KodeRestoran Is Nothing), System.DBNull.Value, CObj(Me.KodeRestoran)), _
					IIf((Me.WaktuTibaRestoran Is Nothing), System.DBNull.Value, CObj(Me.WaktuTibaRestoran)), _
					IIf((Me.Harga Is Nothing), System.DBNull.Value, CObj(Me.Harga)), _
					IIf((Me.PotonganHarga Is Nothing), System.DBNull.Value, CObj(Me.PotonganHarga)), _
					IIf((Me.TipeBangku Is Nothing), System.DBNull.Value, CObj(Me.TipeBangku)), _
					IIf((Me.IdJadwal Is Nothing), System.DBNull.Value, CObj(Me.IdJadwal)), _
					Me.RN, _
					IIf((Me.BasedPrice Is Nothing), System.DBNull.Value, CObj(Me.BasedPrice))}
		End Get
	End Property
	
End Class
