'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Administration_RuteLayananRow
	
	''' <summary>
	''' All sixteen fields start as Nothing. In RowArray, six of them are not turned into
	''' DBNull.Value: KodeRute, KodeTipeBus, Origin, Destination, CB and CO.
	''' </summary>
	Private _KodeRute As String = Nothing
	
	Private _KodeTipeBus As String = Nothing
	
	Private _Origin As String = Nothing
	
	Private _Destination As String = Nothing
	
	''' <summary>
	''' HargaRekomendasi, PotonganHarga, UangMakan and UangBekal are nullable Decimals, so each can
	''' be missing as well as zero, and each maps to DBNull.Value when missing.
	''' </summary>
	Private _HargaRekomendasi As Decimal? = Nothing
	
	Private _PotonganHarga As Decimal? = Nothing
	
	Private _Catatan As String = Nothing
	
	Private _Catatan2 As String = Nothing
	
	''' <summary>
	''' LamaPerjalanan is typed Date?, so any value it holds is a full date-time rather than a
	''' TimeSpan. It has no value until set.
	''' </summary>
	Private _LamaPerjalanan As Date? = Nothing
	
	Private _UangMakan As Decimal? = Nothing
	
	Private _UangBekal As Decimal? = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	''' <summary>
	''' ShortTrip is the last field and fills the last array element, index 15.
	''' </summary>
	Private _ShortTrip As String = Nothing
	
	Public Property KodeRute As String
		Get
			Return Me._KodeRute
		End Get
		Set
			Me._KodeRute = value
		End Set
	End Property
	
	''' <summary>
	''' Each IsNull property here is equivalent to testing its own field against Nothing. The
	''' IIf-and-CBool wrapping adds no extra condition.
	''' </summary>
	Public ReadOnly Property KodeRuteIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeRute Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeTipeBus As String
		Get
			Return Me._KodeTipeBus
		End Get
		Set
			Me._KodeTipeBus = value
		End Set
	End Property
	
	Public ReadOnly Property KodeTipeBusIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeTipeBus Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Origin As String
		Get
			Return Me._Origin
		End Get
		Set
			Me._Origin = value
		End Set
	End Property
	
	Public ReadOnly Property OriginIsNull As Boolean
		Get
			Return CBool(IIf((Me.Origin Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Destination As String
		Get
			Return Me._Destination
		End Get
		Set
			Me._Destination = value
		End Set
	End Property
	
	Public ReadOnly Property DestinationIsNull As Boolean
		Get
			Return CBool(IIf((Me.Destination Is Nothing), True, False))
		End Get
	End Property
	
	Public Property HargaRekomendasi As Decimal?
		Get
			Return Me._HargaRekomendasi
		End Get
		Set
			Me._HargaRekomendasi = value
		End Set
	End Property
	
	Public ReadOnly Property HargaRekomendasiIsNull As Boolean
		Get
			Return CBool(IIf((Me.HargaRekomendasi Is Nothing), True, False))
		End Get
	End Property
	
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
	
	Public Property Catatan2 As String
		Get
			Return Me._Catatan2
		End Get
		Set
			Me._Catatan2 = value
		End Set
	End Property
	
	Public ReadOnly Property Catatan2IsNull As Boolean
		Get
			Return CBool(IIf((Me.Catatan2 Is Nothing), True, False))
		End Get
	End Property
	
	Public Property LamaPerjalanan As Date?
		Get
			Return Me._LamaPerjalanan
		End Get
		Set
			Me._LamaPerjalanan = value
		End Set
	End Property
	
	Public ReadOnly Property LamaPerjalananIsNull As Boolean
		Get
			Return CBool(IIf((Me.LamaPerjalanan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property UangMakan As Decimal?
		Get
			Return Me._UangMakan
		End Get
		Set
			Me._UangMakan = value
		End Set
	End Property
	
	Public ReadOnly Property UangMakanIsNull As Boolean
		Get
			Return CBool(IIf((Me.UangMakan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property UangBekal As Decimal?
		Get
			Return Me._UangBekal
		End Get
		Set
			Me._UangBekal = value
		End Set
	End Property
	
	Public ReadOnly Property UangBekalIsNull As Boolean
		Get
			Return CBool(IIf((Me.UangBekal Is Nothing), True, False))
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
	
	Public Property ShortTrip As String
		Get
			Return Me._ShortTrip
		End Get
		Set
			Me._ShortTrip = value
		End Set
	End Property
	
	Public ReadOnly Property ShortTripIsNull As Boolean
		Get
			Return CBool(IIf((Me.ShortTrip Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' Returns sixteen elements: KodeRute 0, KodeTipeBus 1, Origin 2, Destination 3,
	''' HargaRekomendasi 4, PotonganHarga 5, Catatan 6, Catatan2 7, LamaPerjalanan 8, UangMakan 9,
	''' UangBekal 10, CB 11, CO 12, MB 13, MO 14, ShortTrip 15. Elements 0-3, 11 and 12 are placed
	''' as they are, so an unset one appears as Nothing, and CO without a value boxes to Nothing
	''' too. The other ten become DBNull.Value when unset. Example: with CO and MO both unset,
	''' element 12 is Nothing while element 14 is DBNull.Value. Code reading the array must handle
	''' both forms.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			Return New Object() { _
					Me.KodeRute, _
					Me.KodeTipeBus, _
					Me.Origin, _
					Me.Destination, _
					IIf((Me.HargaRekomendasi Is Nothing), System.DBNull.Value, CObj(Me.HargaRekomendasi)), _
					IIf((Me.PotonganHarga Is Nothing), System.DBNull.Value, CObj(Me.PotonganHarga)), _
					IIf((Me.Catatan Is Nothing), System.DBNull.Value, CObj(Me.Catatan)), _
					IIf((Me.Catatan2 Is Nothing), System.DBNull.Value, CObj(Me.Catatan2)), _
					IIf((Me.LamaPerjalanan Is Nothing), System.DBNull.Value, CObj(Me.LamaPerjalanan)), _
					IIf((Me.UangMakan Is Nothing), System.DBNull.Value, CObj(Me.UangMakan)), _
					IIf((Me.UangBekal Is Nothing), System.DBNull.Value, CObj(Me.UangBekal)), _
					Me.CB, _
					Me.CO, _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO)), _
					IIf((Me.ShortTrip Is Nothing), System.DBNull.Value, CObj(Me.ShortTrip))}
		End Get
	End Property
	
End Class
