'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Process_SuratJalanRow
	
	''' <summary>
	''' Passed to RowArray's first slot as is, so an unset number appears there as Nothing rather
	''' than DBNull.Value.
	''' </summary>
	Private _NoSuratJalan As String = Nothing
	
	''' <summary>
	''' Date? is Nullable(Of DateTime); it stays without a value until one is assigned.
	''' </summary>
	Private _TglSuratJalan As Date? = Nothing
	
	Private _KodeDestinasi As String = Nothing
	
	Private _KodePerjalanan As String = Nothing
	
	''' <summary>
	''' KodeAgenPembuat and KodeAgenPenerima are separate Strings; nothing here requires them to
	''' differ or to be set together.
	''' </summary>
	Private _KodeAgenPembuat As String = Nothing
	
	Private _KodeAgenPenerima As String = Nothing
	
	Private _Catatan As String = Nothing
	
	''' <summary>
	''' StatusKonfirmasiKenek and StatusKonfirmasi are stored independently; setting one never
	''' updates the other, and neither value is checked.
	''' </summary>
	Private _StatusKonfirmasiKenek As String = Nothing
	
	Private _StatusKonfirmasi As String = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Public Property NoSuratJalan As String
		Get
			Return Me._NoSuratJalan
		End Get
		Set
			Me._NoSuratJalan = value
		End Set
	End Property
	
	Public ReadOnly Property NoSuratJalanIsNull As Boolean
		Get
			' CBool makes the Object returned by IIf into a Boolean; the value is recomputed on
			' every read.
			Return CBool(IIf((Me.NoSuratJalan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TglSuratJalan As Date?
		Get
			Return Me._TglSuratJalan
		End Get
		Set
			Me._TglSuratJalan = value
		End Set
	End Property
	
	Public ReadOnly Property TglSuratJalanIsNull As Boolean
		Get
			' HasValue test on the Nullable: False once any date is assigned, and True again after
			' assigning Nothing.
			Return CBool(IIf((Me.TglSuratJalan Is Nothing), True, False))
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
	
	Public Property KodePerjalanan As String
		Get
			Return Me._KodePerjalanan
		End Get
		Set
			Me._KodePerjalanan = value
		End Set
	End Property
	
	Public ReadOnly Property KodePerjalananIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodePerjalanan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeAgenPembuat As String
		Get
			Return Me._KodeAgenPembuat
		End Get
		Set
			Me._KodeAgenPembuat = value
		End Set
	End Property
	
	Public ReadOnly Property KodeAgenPembuatIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeAgenPembuat Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeAgenPenerima As String
		Get
			Return Me._KodeAgenPenerima
		End Get
		Set
			Me._KodeAgenPenerima = value
		End Set
	End Property
	
	Public ReadOnly Property KodeAgenPenerimaIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeAgenPenerima Is Nothing), True, False))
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
	
	Public Property StatusKonfirmasiKenek As String
		Get
			Return Me._StatusKonfirmasiKenek
		End Get
		Set
			Me._StatusKonfirmasiKenek = value
		End Set
	End Property
	
	Public ReadOnly Property StatusKonfirmasiKenekIsNull As Boolean
		Get
			' Only whether this status was assigned is reported; StatusKonfirmasiIsNull is tested
			' separately and may differ.
			Return CBool(IIf((Me.StatusKonfirmasiKenek Is Nothing), True, False))
		End Get
	End Property
	
	Public Property StatusKonfirmasi As String
		Get
			Return Me._StatusKonfirmasi
		End Get
		Set
			Me._StatusKonfirmasi = value
		End Set
	End Property
	
	Public ReadOnly Property StatusKonfirmasiIsNull As Boolean
		Get
			Return CBool(IIf((Me.StatusKonfirmasi Is Nothing), True, False))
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
	
	''' <summary>
	''' Creates a new 13-element Object array on every read, with entries in field declaration
	''' order; positional readers rely on that order, so any added or moved column shifts later
	''' indices.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' All entries after index 0 turn Nothing into DBNull.Value, the ADO.NET marker for a
			' database null. With NoSuratJalan = "SJ1" and TglSuratJalan set, index 1 holds the
			' boxed date and indices 2 to 12 hold eleven DBNull.Value entries.
			Return New Object() { _
					Me.NoSuratJalan, _
					IIf((Me.TglSuratJalan Is Nothing), System.DBNull.Value, CObj(Me.TglSuratJalan)), _
					IIf((Me.KodeDestinasi Is Nothing), System.DBNull.Value, CObj(Me.KodeDestinasi)), _
					IIf((Me.KodePerjalanan Is Nothing), System.DBNull.Value, CObj(Me.KodePerjalanan)), _
					IIf((Me.KodeAgenPembuat Is Nothing), System.DBNull.Value, CObj(Me.KodeAgenPembuat)), _
					IIf((Me.KodeAgenPenerima Is Nothing), System.DBNull.Value, CObj(Me.KodeAgenPenerima)), _
					IIf((Me.Catatan Is Nothing), System.DBNull.Value, CObj(Me.Catatan)), _
					IIf((Me.StatusKonfirmasiKenek Is Nothing), System.DBNull.Value, CObj(Me.StatusKonfirmasiKenek)), _
					IIf((Me.StatusKonfirmasi Is Nothing), System.DBNull.Value, CObj(Me.StatusKonfirmasi)), _
					IIf((Me.CB Is Nothing), System.DBNull.Value, CObj(Me.CB)), _
					IIf((Me.CO Is Nothing), System.DBNull.Value, CObj(Me.CO)), _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
