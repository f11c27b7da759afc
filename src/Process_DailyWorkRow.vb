'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Process_DailyWorkRow
	
	''' <summary>
	''' Of all fields, only this one is left out of RowArray's DBNull mapping.
	''' </summary>
	Private _KodeKerjaHarian As String = Nothing
	
	''' <summary>
	''' Apart from the Strings, every field is Date? or Decimal?. Each IsNull property here
	''' therefore reports a real absence, unlike the Integer count in Helper_SPJRow.
	''' </summary>
	Private _TanggalKerja As Date? = Nothing
	
	Private _KodeMekanik As String = Nothing
	
	Private _KodeBus As String = Nothing
	
	''' <summary>
	''' Kilometer is a Decimal?, so fractional values are kept exactly and an unknown reading stays
	''' Nothing.
	''' </summary>
	Private _Kilometer As Decimal? = Nothing
	
	''' <summary>
	''' JamMulai and JamSelesai are independent Date? values. Nothing here requires JamSelesai to
	''' fall after JamMulai.
	''' </summary>
	Private _JamMulai As Date? = Nothing
	
	Private _JamSelesai As Date? = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	''' <summary>
	''' The value passes through on get and set with no checks, as do all properties in this class.
	''' </summary>
	Public Property KodeKerjaHarian As String
		Get
			Return Me._KodeKerjaHarian
		End Get
		Set
			Me._KodeKerjaHarian = value
		End Set
	End Property
	
	Public ReadOnly Property KodeKerjaHarianIsNull As Boolean
		Get
			' This is True only when the field is Nothing. An empty string counts as set.
			Return CBool(IIf((Me.KodeKerjaHarian Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalKerja As Date?
		Get
			Return Me._TanggalKerja
		End Get
		Set
			Me._TanggalKerja = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalKerjaIsNull As Boolean
		Get
			Return CBool(IIf((Me.TanggalKerja Is Nothing), True, False))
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
	
	Public Property JamMulai As Date?
		Get
			Return Me._JamMulai
		End Get
		Set
			Me._JamMulai = value
		End Set
	End Property
	
	Public ReadOnly Property JamMulaiIsNull As Boolean
		Get
			Return CBool(IIf((Me.JamMulai Is Nothing), True, False))
		End Get
	End Property
	
	Public Property JamSelesai As Date?
		Get
			Return Me._JamSelesai
		End Get
		Set
			Me._JamSelesai = value
		End Set
	End Property
	
	Public ReadOnly Property JamSelesaiIsNull As Boolean
		Get
			Return CBool(IIf((Me.JamSelesai Is Nothing), True, False))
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
	''' The array has eleven entries, from index 0 KodeKerjaHarian to index 10 MO, in field
	''' declaration order. Every entry except index 0 maps a missing value to DBNull.Value.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' KodeKerjaHarian goes in unmapped, so a row without one puts Nothing, not DBNull, at
			' index 0. A present Kilometer of 12.5 lands at index 4 as a boxed Decimal.
			Return New Object() { _
					Me.KodeKerjaHarian, _
					IIf((Me.TanggalKerja Is Nothing), System.DBNull.Value, CObj(Me.TanggalKerja)), _
					IIf((Me.KodeMekanik Is Nothing), System.DBNull.Value, CObj(Me.KodeMekanik)), _
					IIf((Me.KodeBus Is Nothing), System.DBNull.Value, CObj(Me.KodeBus)), _
					IIf((Me.Kilometer Is Nothing), System.DBNull.Value, CObj(Me.Kilometer)), _
					IIf((Me.JamMulai Is Nothing), System.DBNull.Value, CObj(Me.JamMulai)), _
					IIf((Me.JamSelesai Is Nothing), System.DBNull.Value, CObj(Me.JamSelesai)), _
					IIf((Me.CB Is Nothing), System.DBNull.Value, CObj(Me.CB)), _
					IIf((Me.CO Is Nothing), System.DBNull.Value, CObj(Me.CO)), _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
