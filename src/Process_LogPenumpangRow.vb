'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Process_LogPenumpangRow
	
	''' <summary>
	''' Every field starts as Nothing. In RowArray, KodeLog, TanggalLog, KodeAgen, KodeBus, CB and
	''' CO pass through unchanged, so an unset one puts Nothing in its slot rather than DBNull.
	''' </summary>
	Private _KodeLog As String = Nothing
	
	Private _TanggalLog As Date? = Nothing
	
	Private _KodeAgen As String = Nothing
	
	Private _KodeBus As String = Nothing
	
	Private _KodePerjalanan As String = Nothing
	
	''' <summary>
	''' This is a nullable Integer, so zero passengers is a real value and reaches RowArray as 0;
	''' only Nothing becomes DBNull.Value.
	''' </summary>
	Private _JumlahPenumpang As Integer? = Nothing
	
	Private _Asal As String = Nothing
	
	Private _Tujuan As String = Nothing
	
	Private _Note As String = Nothing
	
	''' <summary>
	''' Lintang and Bujur are plain strings; the class neither parses nor range-checks them, and
	''' RowArray passes the text through exactly as it was set.
	''' </summary>
	Private _Lintang As String = Nothing
	
	Private _Bujur As String = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Public Property KodeLog As String
		Get
			Return Me._KodeLog
		End Get
		Set
			Me._KodeLog = value
		End Set
	End Property
	
	Public ReadOnly Property KodeLogIsNull As Boolean
		Get
			' CBool converts the Object that IIf returns. The check is for Nothing alone, so an
			' empty string is reported as set.
			Return CBool(IIf((Me.KodeLog Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalLog As Date?
		Get
			Return Me._TanggalLog
		End Get
		Set
			Me._TanggalLog = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalLogIsNull As Boolean
		Get
			' For a nullable Date, Is Nothing is True only while no value has been assigned.
			Return CBool(IIf((Me.TanggalLog Is Nothing), True, False))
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
	
	Public Property JumlahPenumpang As Integer?
		Get
			Return Me._JumlahPenumpang
		End Get
		Set
			Me._JumlahPenumpang = value
		End Set
	End Property
	
	Public ReadOnly Property JumlahPenumpangIsNull As Boolean
		Get
			' This is False for a count of 0, because zero is an assigned value.
			Return CBool(IIf((Me.JumlahPenumpang Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Asal As String
		Get
			Return Me._Asal
		End Get
		Set
			Me._Asal = value
		End Set
	End Property
	
	Public ReadOnly Property AsalIsNull As Boolean
		Get
			Return CBool(IIf((Me.Asal Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Tujuan As String
		Get
			Return Me._Tujuan
		End Get
		Set
			Me._Tujuan = value
		End Set
	End Property
	
	Public ReadOnly Property TujuanIsNull As Boolean
		Get
			Return CBool(IIf((Me.Tujuan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Note As String
		Get
			Return Me._Note
		End Get
		Set
			Me._Note = value
		End Set
	End Property
	
	Public ReadOnly Property NoteIsNull As Boolean
		Get
			Return CBool(IIf((Me.Note Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Lintang As String
		Get
			Return Me._Lintang
		End Get
		Set
			Me._Lintang = value
		End Set
	End Property
	
	Public ReadOnly Property LintangIsNull As Boolean
		Get
			' This is False for any assigned text, even text that is not a number.
			Return CBool(IIf((Me.Lintang Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Bujur As String
		Get
			Return Me._Bujur
		End Get
		Set
			Me._Bujur = value
		End Set
	End Property
	
	Public ReadOnly Property BujurIsNull As Boolean
		Get
			Return CBool(IIf((Me.Bujur Is Nothing), True, False))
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
	''' The fifteen values follow field order, KodeLog at index 0 through MO at index 14, and code
	''' that reads the array by position must keep to this order.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' Indexes 4 to 10, 13 and 14 turn Nothing into DBNull.Value; indexes 0 to 3, 11 and 12
			' do not. Example: a row with only KodeLog set to "L1" and JumlahPenumpang set to 0
			' gives "L1", Nothing three times, DBNull, 0, five DBNull values, Nothing twice, and
			' two DBNull values.
			Return New Object() { _
					Me.KodeLog, _
					Me.TanggalLog, _
					Me.KodeAgen, _
					Me.KodeBus, _
					IIf((Me.KodePerjalanan Is Nothing), System.DBNull.Value, CObj(Me.KodePerjalanan)), _
					IIf((Me.JumlahPenumpang Is Nothing), System.DBNull.Value, CObj(Me.JumlahPenumpang)), _
					IIf((Me.Asal Is Nothing), System.DBNull.Value, CObj(Me.Asal)), _
					IIf((Me.Tujuan Is Nothing), System.DBNull.Value, CObj(Me.Tujuan)), _
					IIf((Me.Note Is Nothing), System.DBNull.Value, CObj(Me.Note)), _
					IIf((Me.Lintang Is Nothing), System.DBNull.Value, CObj(Me.Lintang)), _
					IIf((Me.Bujur Is Nothing), System.DBNull.Value, CObj(Me.Bujur)), _
					Me.CB, _
					Me.CO, _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
