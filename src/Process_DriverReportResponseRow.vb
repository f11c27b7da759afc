'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Process_DriverReportResponseRow
	
	''' <summary>
	''' Every field begins as Nothing, and each IsNull property reports True until its field is
	''' assigned; an empty string or a zero amount counts as assigned.
	''' </summary>
	Private _KodeRespon As String = Nothing
	
	Private _TanggalRespon As Date? = Nothing
	
	Private _KodeLaporan As String = Nothing
	
	Private _UraianRespon As String = Nothing
	
	''' <summary>
	''' Biaya is a nullable Decimal, so zero is a real amount distinct from Nothing. RowArray passes
	''' 0 as a boxed 0 and Nothing as DBNull.Value.
	''' </summary>
	Private _Biaya As Decimal? = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Public Property KodeRespon As String
		Get
			Return Me._KodeRespon
		End Get
		Set
			Me._KodeRespon = value
		End Set
	End Property
	
	Public ReadOnly Property KodeResponIsNull As Boolean
		Get
			' CBool converts the Object that IIf returns, and the test is for Nothing alone.
			Return CBool(IIf((Me.KodeRespon Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalRespon As Date?
		Get
			Return Me._TanggalRespon
		End Get
		Set
			Me._TanggalRespon = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalResponIsNull As Boolean
		Get
			Return CBool(IIf((Me.TanggalRespon Is Nothing), True, False))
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
	
	Public ReadOnly Property KodeLaporanIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeLaporan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property UraianRespon As String
		Get
			Return Me._UraianRespon
		End Get
		Set
			Me._UraianRespon = value
		End Set
	End Property
	
	Public ReadOnly Property UraianResponIsNull As Boolean
		Get
			Return CBool(IIf((Me.UraianRespon Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Biaya As Decimal?
		Get
			Return Me._Biaya
		End Get
		Set
			Me._Biaya = value
		End Set
	End Property
	
	Public ReadOnly Property BiayaIsNull As Boolean
		Get
			Return CBool(IIf((Me.Biaya Is Nothing), True, False))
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
	''' The nine values follow field order, KodeRespon at index 0 through MO at index 8.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' Only Biaya, MB and MO are converted from Nothing to DBNull.Value. KodeRespon,
			' TanggalRespon, KodeLaporan, UraianRespon, CB and CO are placed unchanged, so an
			' unset one appears as Nothing, and a set TanggalRespon or CO appears as a boxed Date.
			' Example: a row with no fields set gives Nothing at indexes 0 to 3, 5 and 6, and
			' DBNull at indexes 4, 7 and 8.
			Return New Object() { _
					Me.KodeRespon, _
					Me.TanggalRespon, _
					Me.KodeLaporan, _
					Me.UraianRespon, _
					IIf((Me.Biaya Is Nothing), System.DBNull.Value, CObj(Me.Biaya)), _
					Me.CB, _
					Me.CO, _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
