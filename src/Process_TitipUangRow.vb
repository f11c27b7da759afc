'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Process_TitipUangRow
	
	''' <summary>
	''' Every backing field starts as Nothing, so a new row reports True from each IsNull property
	''' until that field is assigned.
	''' </summary>
	Private _KodeTitip As String = Nothing
	
	''' <summary>
	''' TanggalTitip is a Date?, so TanggalTitipIsNull is True only while it has no value; a set
	''' Date.MinValue still counts as a value.
	''' </summary>
	Private _TanggalTitip As Date? = Nothing
	
	Private _KodePenitip As String = Nothing
	
	Private _KodePerjalanan As String = Nothing
	
	''' <summary>
	''' Nullable, so an amount of 0 is a real value (NominalTitipIsNull False), and only an unset
	''' amount becomes DBNull.Value in RowArray.
	''' </summary>
	Private _NominalTitip As Decimal? = Nothing
	
	Private _Note As String = Nothing
	
	Private _KodePenerima As String = Nothing
	
	Private _KodeReferensiTitip As String = Nothing
	
	Private _Lintang As String = Nothing
	
	Private _Bujur As String = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	''' <summary>
	''' Setters store the value as given, with no trimming or validation, so an empty string counts
	''' as a value and leaves KodeTitipIsNull False.
	''' </summary>
	Public Property KodeTitip As String
		Get
			Return Me._KodeTitip
		End Get
		Set
			Me._KodeTitip = value
		End Set
	End Property
	
	Public ReadOnly Property KodeTitipIsNull As Boolean
		Get
			' IIf returns Object, so CBool converts the boxed True or False back to Boolean; the
			' result equals KodeTitip Is Nothing.
			Return CBool(IIf((Me.KodeTitip Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalTitip As Date?
		Get
			Return Me._TanggalTitip
		End Get
		Set
			Me._TanggalTitip = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalTitipIsNull As Boolean
		Get
			Return CBool(IIf((Me.TanggalTitip Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodePenitip As String
		Get
			Return Me._KodePenitip
		End Get
		Set
			Me._KodePenitip = value
		End Set
	End Property
	
	Public ReadOnly Property KodePenitipIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodePenitip Is Nothing), True, False))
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
	
	Public Property NominalTitip As Decimal?
		Get
			Return Me._NominalTitip
		End Get
		Set
			Me._NominalTitip = value
		End Set
	End Property
	
	Public ReadOnly Property NominalTitipIsNull As Boolean
		Get
			Return CBool(IIf((Me.NominalTitip Is Nothing), True, False))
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
	
	Public Property KodePenerima As String
		Get
			Return Me._KodePenerima
		End Get
		Set
			Me._KodePenerima = value
		End Set
	End Property
	
	Public ReadOnly Property KodePenerimaIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodePenerima Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeReferensiTitip As String
		Get
			Return Me._KodeReferensiTitip
		End Get
		Set
			Me._KodeReferensiTitip = value
		End Set
	End Property
	
	Public ReadOnly Property KodeReferensiTitipIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeReferensiTitip Is Nothing), True, False))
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
	''' Builds a new array with one entry per field, fourteen in all, in the same order the fields
	''' are declared.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' The first four values go in unchanged, so a missing KodeTitip, KodePenitip or
			' KodePerjalanan, or an unset TanggalTitip, appears as Nothing. Each later field
			' becomes DBNull.Value when Nothing. A set nullable boxes as its underlying type:
			' NominalTitip = 250000 puts a boxed Decimal 250000 at index 4, while an unset
			' NominalTitip puts DBNull.Value there. IIf evaluates both branches, which is harmless
			' here because CObj of Nothing is just Nothing.
			Return New Object() { _
					Me.KodeTitip, _
					Me.TanggalTitip, _
					Me.KodePenitip, _
					Me.KodePerjalanan, _
					IIf((Me.NominalTitip Is Nothing), System.DBNull.Value, CObj(Me.NominalTitip)), _
					IIf((Me.Note Is Nothing), System.DBNull.Value, CObj(Me.Note)), _
					IIf((Me.KodePenerima Is Nothing), System.DBNull.Value, CObj(Me.KodePenerima)), _
					IIf((Me.KodeReferensiTitip Is Nothing), System.DBNull.Value, CObj(Me.KodeReferensiTitip)), _
					IIf((Me.Lintang Is Nothing), System.DBNull.Value, CObj(Me.Lintang)), _
					IIf((Me.Bujur Is Nothing), System.DBNull.Value, CObj(Me.Bujur)), _
					IIf((Me.CB Is Nothing), System.DBNull.Value, CObj(Me.CB)), _
					IIf((Me.CO Is Nothing), System.DBNull.Value, CObj(Me.CO)), _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
