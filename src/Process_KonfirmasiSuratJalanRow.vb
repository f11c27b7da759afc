'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Process_KonfirmasiSuratJalanRow
	
	''' <summary>
	''' All ten fields start as Nothing, and RowArray turns Nothing into DBNull.Value for every
	''' field except NoKonfirmasiSuratJalan.
	''' </summary>
	Private _NoKonfirmasiSuratJalan As String = Nothing
	
	Private _TglKonfirmasi As Date? = Nothing
	
	Private _NoSuratJalan As String = Nothing
	
	''' <summary>
	''' QtyPaket is nullable so that a missing quantity stays different from a quantity of zero: 0
	''' reaches RowArray as a boxed 0, and Nothing becomes DBNull.Value.
	''' </summary>
	Private _QtyPaket As Integer? = Nothing
	
	Private _Catatan As String = Nothing
	
	Private _KodeAgenPenerima As String = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Public Property NoKonfirmasiSuratJalan As String
		Get
			Return Me._NoKonfirmasiSuratJalan
		End Get
		Set
			Me._NoKonfirmasiSuratJalan = value
		End Set
	End Property
	
	Public ReadOnly Property NoKonfirmasiSuratJalanIsNull As Boolean
		Get
			' CBool converts the Object that IIf returns. The result is True only while the field
			' is Nothing, so an empty string counts as set.
			Return CBool(IIf((Me.NoKonfirmasiSuratJalan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TglKonfirmasi As Date?
		Get
			Return Me._TglKonfirmasi
		End Get
		Set
			Me._TglKonfirmasi = value
		End Set
	End Property
	
	Public ReadOnly Property TglKonfirmasiIsNull As Boolean
		Get
			' For a nullable Date, Is Nothing tests HasValue, so any assigned date makes this
			' False.
			Return CBool(IIf((Me.TglKonfirmasi Is Nothing), True, False))
		End Get
	End Property
	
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
			Return CBool(IIf((Me.NoSuratJalan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property QtyPaket As Integer?
		Get
			Return Me._QtyPaket
		End Get
		Set
			Me._QtyPaket = value
		End Set
	End Property
	
	Public ReadOnly Property QtyPaketIsNull As Boolean
		Get
			' Is Nothing on an Integer? tests HasValue, so QtyPaket = 0 gives False.
			Return CBool(IIf((Me.QtyPaket Is Nothing), True, False))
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
	''' The ten values follow declaration order, NoKonfirmasiSuratJalan at index 0 through MO at
	''' index 9, and code that reads the array by position must follow this order.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' Example: with NoKonfirmasiSuratJalan set to "K1", QtyPaket set to 3 and nothing else
			' set, the array is "K1", DBNull, DBNull, 3, and then six DBNull values. An unset
			' NoKonfirmasiSuratJalan is passed as Nothing, not as DBNull.
			Return New Object() { _
					Me.NoKonfirmasiSuratJalan, _
					IIf((Me.TglKonfirmasi Is Nothing), System.DBNull.Value, CObj(Me.TglKonfirmasi)), _
					IIf((Me.NoSuratJalan Is Nothing), System.DBNull.Value, CObj(Me.NoSuratJalan)), _
					IIf((Me.QtyPaket Is Nothing), System.DBNull.Value, CObj(Me.QtyPaket)), _
					IIf((Me.Catatan Is Nothing), System.DBNull.Value, CObj(Me.Catatan)), _
					IIf((Me.KodeAgenPenerima Is Nothing), System.DBNull.Value, CObj(Me.KodeAgenPenerima)), _
					IIf((Me.CB Is Nothing), System.DBNull.Value, CObj(Me.CB)), _
					IIf((Me.CO Is Nothing), System.DBNull.Value, CObj(Me.CO)), _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
