'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Process_WorkOrderRow
	
	''' <summary>
	''' All nineteen backing fields start as Nothing. Each IsNull property reads True until its
	''' field is assigned, and becomes True again if Nothing is assigned back.
	''' </summary>
	Private _KodePerintahKerja As String = Nothing
	
	Private _TanggalJam As Date? = Nothing
	
	Private _KodeBus As String = Nothing
	
	''' <summary>
	''' Kilometer is a Decimal?, so an explicit 0 is a value (KilometerIsNull False), while an unset
	''' reading becomes DBNull.Value in RowArray.
	''' </summary>
	Private _Kilometer As Decimal? = Nothing
	
	Private _KodeMekanik As String = Nothing
	
	Private _JenisPekerjaan As String = Nothing
	
	Private _PemberiOrder As String = Nothing
	
	Private _PenerimaOrder As String = Nothing
	
	''' <summary>
	''' TanggalJamTunda1, TanggalJamTunda2 and TanggalJamSelesai are independent Date? fields.
	''' Nothing here orders them or requires one before another, so any mix of set and unset can be
	''' stored.
	''' </summary>
	Private _TanggalJamTunda1 As Date? = Nothing
	
	Private _TanggalJamTunda2 As Date? = Nothing
	
	Private _CatatanTunda As String = Nothing
	
	Private _TanggalJamSelesai As Date? = Nothing
	
	Private _CatatanSelesai As String = Nothing
	
	''' <summary>
	''' Status is free text; no set of allowed values is checked at this level.
	''' </summary>
	Private _Status As String = Nothing
	
	Private _CB As String = Nothing
	
	''' <summary>
	''' CO and MO are Date? values stored only as given; no code here fills them in when the row is
	''' created or changed.
	''' </summary>
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	''' <summary>
	''' KodeLaporan is declared last and so sits last in RowArray, at index 18, after CB, CO, MB and
	''' MO.
	''' </summary>
	Private _KodeLaporan As String = Nothing
	
	''' <summary>
	''' Like every setter here, it stores value as is, with no trimming, length check or format
	''' check.
	''' </summary>
	Public Property KodePerintahKerja As String
		Get
			Return Me._KodePerintahKerja
		End Get
		Set
			Me._KodePerintahKerja = value
		End Set
	End Property
	
	Public ReadOnly Property KodePerintahKerjaIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodePerintahKerja Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalJam As Date?
		Get
			Return Me._TanggalJam
		End Get
		Set
			Me._TanggalJam = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalJamIsNull As Boolean
		Get
			' CBool(IIf(...)) gives the same result as TanggalJam Is Nothing, which for a Date?
			' means it has no value.
			Return CBool(IIf((Me.TanggalJam Is Nothing), True, False))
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
	
	Public Property Kilometer As Decimal?
		Get
			Return Me._Kilometer
		End Get
		Set
			Me._Kilometer = value
		End Set
	End Property
	
	Public ReadOnly Property KilometerIsNull As Boolean
		Get
			Return CBool(IIf((Me.Kilometer Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeMekanik As String
		Get
			Return Me._KodeMekanik
		End Get
		Set
			Me._KodeMekanik = value
		End Set
	End Property
	
	Public ReadOnly Property KodeMekanikIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeMekanik Is Nothing), True, False))
		End Get
	End Property
	
	Public Property JenisPekerjaan As String
		Get
			Return Me._JenisPekerjaan
		End Get
		Set
			Me._JenisPekerjaan = value
		End Set
	End Property
	
	Public ReadOnly Property JenisPekerjaanIsNull As Boolean
		Get
			Return CBool(IIf((Me.JenisPekerjaan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property PemberiOrder As String
		Get
			Return Me._PemberiOrder
		End Get
		Set
			Me._PemberiOrder = value
		End Set
	End Property
	
	Public ReadOnly Property PemberiOrderIsNull As Boolean
		Get
			Return CBool(IIf((Me.PemberiOrder Is Nothing), True, False))
		End Get
	End Property
	
	Public Property PenerimaOrder As String
		Get
			Return Me._PenerimaOrder
		End Get
		Set
			Me._PenerimaOrder = value
		End Set
	End Property
	
	Public ReadOnly Property PenerimaOrderIsNull As Boolean
		Get
			Return CBool(IIf((Me.PenerimaOrder Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalJamTunda1 As Date?
		Get
			Return Me._TanggalJamTunda1
		End Get
		Set
			Me._TanggalJamTunda1 = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalJamTunda1IsNull As Boolean
		Get
			Return CBool(IIf((Me.TanggalJamTunda1 Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalJamTunda2 As Date?
		Get
			Return Me._TanggalJamTunda2
		End Get
		Set
			Me._TanggalJamTunda2 = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalJamTunda2IsNull As Boolean
		Get
			Return CBool(IIf((Me.TanggalJamTunda2 Is Nothing), True, False))
		End Get
	End Property
	
	Public Property CatatanTunda As String
		Get
			Return Me._CatatanTunda
		End Get
		Set
			Me._CatatanTunda = value
		End Set
	End Property
	
	Public ReadOnly Property CatatanTundaIsNull As Boolean
		Get
			Return CBool(IIf((Me.CatatanTunda Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalJamSelesai As Date?
		Get
			Return Me._TanggalJamSelesai
		End Get
		Set
			Me._TanggalJamSelesai = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalJamSelesaiIsNull As Boolean
		Get
			Return CBool(IIf((Me.TanggalJamSelesai Is Nothing), True, False))
		End Get
	End Property
	
	Public Property CatatanSelesai As String
		Get
			Return Me._CatatanSelesai
		End Get
		Set
			Me._CatatanSelesai = value
		End Set
	End Property
	
	Public ReadOnly Property CatatanSelesaiIsNull As Boolean
		Get
			Return CBool(IIf((Me.CatatanSelesai Is Nothing), True, False))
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
	
	Public Property KodeLaporan As String
		Get
			Return Me._KodeLaporan
		End Get
		Set
			Me._KodeLaporan = value
		End Set
	End Property
	
	''' <summary>
	''' This checks only for Nothing, so an empty string gives False and RowArray writes it as a
	''' value rather than DBNull.Value.
	''' </summary>
	Public ReadOnly Property KodeLaporanIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeLaporan Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' A new array is built on every read. Changing its elements does not alter this row's fields,
	''' and later changes to the row do not reach an array already taken.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' Nineteen values in field order. Only KodePerintahKerja passes through unchanged, so
			' if it is Nothing the array holds Nothing at index 0; every other field that is
			' Nothing becomes DBNull.Value. Worked case: TanggalJam set, Kilometer unset and
			' TanggalJamSelesai unset give a boxed DateTime at index 1 and DBNull.Value at indexes
			' 3 and 11. Set Date? and Decimal? values box as plain DateTime and Decimal. IIf
			' evaluates both branches, which is harmless because CObj of Nothing is Nothing.
			Return New Object() { _
					Me.KodePerintahKerja, _
					IIf((Me.TanggalJam Is Nothing), System.DBNull.Value, CObj(Me.TanggalJam)), _
					IIf((Me.KodeBus Is Nothing), System.DBNull.Value, CObj(Me.KodeBus)), _
					IIf((Me.Kilometer Is Nothing), System.DBNull.Value, CObj(Me.Kilometer)), _
					IIf((Me.KodeMekanik Is Nothing), System.DBNull.Value, CObj(Me.KodeMekanik)), _
					IIf((Me.JenisPekerjaan Is Nothing), System.DBNull.Value, CObj(Me.JenisPekerjaan)), _
					IIf((Me.PemberiOrder Is Nothing), System.DBNull.Value, CObj(Me.PemberiOrder)), _
					IIf((Me.PenerimaOrder Is Nothing), System.DBNull.Value, CObj(Me.PenerimaOrder)), _
					IIf((Me.TanggalJamTunda1 Is Nothing), System.DBNull.Value, CObj(Me.TanggalJamTunda1)), _
					IIf((Me.TanggalJamTunda2 Is Nothing), System.DBNull.Value, CObj(Me.TanggalJamTunda2)), _
					IIf((Me.CatatanTunda Is Nothing), System.DBNull.Value, CObj(Me.CatatanTunda)), _
					IIf((Me.TanggalJamSelesai Is Nothing), System.DBNull.Value, CObj(Me.TanggalJamSelesai)), _
					IIf((Me.CatatanSelesai Is Nothing), System.DBNull.Value, CObj(Me.CatatanSelesai)), _
					IIf((Me.Status Is Nothing), System.DBNull.Value, CObj(Me.Status)), _
					IIf((Me.CB Is Nothing), System.DBNull.Value, CObj(Me.CB)), _
					IIf((Me.CO Is Nothing), System.DBNull.Value, CObj(Me.CO)), _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO)), _
					IIf((Me.KodeLaporan Is Nothing), System.DBNull.Value, CObj(Me.KodeLaporan))}
		End Get
	End Property
	
End Class
