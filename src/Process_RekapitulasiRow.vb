'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Process_RekapitulasiRow
	
	''' <summary>
	''' Key-like first column: RowArray passes it through unchanged, so a Nothing here stays Nothing
	''' in the array instead of becoming DBNull.Value.
	''' </summary>
	Private _NoRekapitulasi As String = Nothing
	
	''' <summary>
	''' Date? is Nullable(Of Date), and Date is the same type as DateTime, so Is Nothing means no
	''' value has been assigned.
	''' </summary>
	Private _TglRekapitulasi As Date? = Nothing
	
	Private _KodeAgen As String = Nothing
	
	Private _Catatan As String = Nothing
	
	''' <summary>
	''' Declared as a plain Integer, not Integer?, so the = Nothing initializer assigns the type's
	''' default value, 0.
	''' </summary>
	Private _QtyPengiriman As Integer = Nothing
	
	Private _QtyPenerimaan As Integer = Nothing
	
	''' <summary>
	''' Decimal? lets this total be absent rather than zero.
	''' </summary>
	Private _TotalTagihanPengiriman As Decimal? = Nothing
	
	Private _TotalKomisiPenerimaan As Decimal? = Nothing
	
	''' <summary>
	''' Stored independently; nothing in this class computes it from TotalTagihanPengiriman or
	''' TotalKomisiPenerimaan or keeps it in step with them.
	''' </summary>
	Private _TotalAkhir As Decimal? = Nothing
	
	Private _TipeTransaksi As String = Nothing
	
	''' <summary>
	''' Kept as a free String; no set of allowed values is checked here.
	''' </summary>
	Private _Status As String = Nothing
	
	Private _Bukti As String = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Public Property NoRekapitulasi As String
		Get
			Return Me._NoRekapitulasi
		End Get
		Set
			Me._NoRekapitulasi = value
		End Set
	End Property
	
	Public ReadOnly Property NoRekapitulasiIsNull As Boolean
		Get
			' CBool converts IIf's Object result to Boolean explicitly, so this property does not
			' depend on implicit narrowing from Object.
			Return CBool(IIf((Me.NoRekapitulasi Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TglRekapitulasi As Date?
		Get
			Return Me._TglRekapitulasi
		End Get
		Set
			Me._TglRekapitulasi = value
		End Set
	End Property
	
	Public ReadOnly Property TglRekapitulasiIsNull As Boolean
		Get
			' On a Nullable, Is Nothing is True exactly when HasValue is False, so assigning any
			' date, even DateTime.MinValue, makes this False.
			Return CBool(IIf((Me.TglRekapitulasi Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeAgen As String
		Get
			Return Me._KodeAgen
		End Get
		Set
			Me._KodeAgen = value
		End Set
	End Property
	
	Public ReadOnly Property KodeAgenIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeAgen Is Nothing), True, False))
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
	
	Public Property QtyPengiriman As Integer
		Get
			Return Me._QtyPengiriman
		End Get
		Set
			Me._QtyPengiriman = value
		End Set
	End Property
	
	Public ReadOnly Property QtyPengirimanIsNull As Boolean
		Get
			Return CBool(IIf((CObj(Me.QtyPengiriman) Is Nothing), True, False))
		End Get
	End Property
	
	Public Property QtyPenerimaan As Integer
		Get
			Return Me._QtyPenerimaan
		End Get
		Set
			Me._QtyPenerimaan = value
		End Set
	End Property
	
	Public ReadOnly Property QtyPenerimaanIsNull As Boolean
		Get
			Return CBool(IIf((CObj(Me.QtyPenerimaan) Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TotalTagihanPengiriman As Decimal?
		Get
			Return Me._TotalTagihanPengiriman
		End Get
		Set
			Me._TotalTagihanPengiriman = value
		End Set
	End Property
	
	Public ReadOnly Property TotalTagihanPengirimanIsNull As Boolean
		Get
			' True only while the total has no value; a stored 0D counts as present and gives
			' False.
			Return CBool(IIf((Me.TotalTagihanPengiriman Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TotalKomisiPenerimaan As Decimal?
		Get
			Return Me._TotalKomisiPenerimaan
		End Get
		Set
			Me._TotalKomisiPenerimaan = value
		End Set
	End Property
	
	Public ReadOnly Property TotalKomisiPenerimaanIsNull As Boolean
		Get
			Return CBool(IIf((Me.TotalKomisiPenerimaan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TotalAkhir As Decimal?
		Get
			Return Me._TotalAkhir
		End Get
		Set
			Me._TotalAkhir = value
		End Set
	End Property
	
	Public ReadOnly Property TotalAkhirIsNull As Boolean
		Get
			' Tested separately from the other two totals, so this can be False while they are
			' still True.
			Return CBool(IIf((Me.TotalAkhir Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TipeTransaksi As String
		Get
			Return Me._TipeTransaksi
		End Get
		Set
			Me._TipeTransaksi = value
		End Set
	End Property
	
	Public ReadOnly Property TipeTransaksiIsNull As Boolean
		Get
			Return CBool(IIf((Me.TipeTransaksi Is Nothing), True, False))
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
	
	Public Property Bukti As String
		Get
			Return Me._Bukti
		End Get
		Set
			Me._Bukti = value
		End Set
	End Property
	
	Public ReadOnly Property BuktiIsNull As Boolean
		Get
			Return CBool(IIf((Me.Bukti Is Nothing), True, False))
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
	''' Builds a new 16-element Object array on every read, in the same order as the fields are
	''' declared. Positional consumers depend on that order, so inserting or reordering a column
	''' shifts every later index.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' Every entry except index 0 maps Nothing to DBNull.Value. For example, with
			' NoRekapitulasi = "R1", TotalAkhir = 250000D and TotalTagihanPengiriman unset, index
			' 0 is "R1", index 8 is a boxed 250000D and index 6 is DBNull.Value. Boxing copies the
			' value, so later property changes do not alter an array already returned.
			Return New Object() { _
					Me.NoRekapitulasi, _
					IIf((Me.TglRekapitulasi Is Nothing), System.DBNull.Value, CObj(Me.TglRekapitulasi)), _
					IIf((Me.KodeAgen Is Nothing), System.DBNull.Value, CObj(Me.KodeAgen)), _
					IIf((Me.Catatan Is Nothing), System.DBNull.Value, CObj(Me.Catatan)), _
					IIf((CObj(Me.QtyPengiriman) Is Nothing), System.DBNull.Value, CObj(Me.QtyPengiriman)), _
					IIf((CObj(Me.QtyPenerimaan) Is Nothing), System.DBNull.Value, CObj(Me.QtyPenerimaan)), _
					IIf((Me.TotalTagihanPengiriman Is Nothing), System.DBNull.Value, CObj(Me.TotalTagihanPengiriman)), _
					IIf((Me.TotalKomisiPenerimaan Is Nothing), System.DBNull.Value, CObj(Me.TotalKomisiPenerimaan)), _
					IIf((Me.TotalAkhir Is Nothing), System.DBNull.Value, CObj(Me.TotalAkhir)), _
					IIf((Me.TipeTransaksi Is Nothing), System.DBNull.Value, CObj(Me.TipeTransaksi)), _
					IIf((Me.Status Is Nothing), System.DBNull.Value, CObj(Me.Status)), _
					IIf((Me.Bukti Is Nothing), System.DBNull.Value, CObj(Me.Bukti)), _
					IIf((Me.CB Is Nothing), System.DBNull.Value, CObj(Me.CB)), _
					IIf((Me.CO Is Nothing), System.DBNull.Value, CObj(Me.CO)), _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
