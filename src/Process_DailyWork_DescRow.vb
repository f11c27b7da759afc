'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Process_DailyWork_DescRow
	
	''' <summary>
	''' Every backing field starts as Nothing, so a newly created row reports True from each IsNull
	''' property until that property is assigned.
	''' </summary>
	Private _KodePekerjaan As String = Nothing
	
	Private _KodeKerjaHarian As String = Nothing
	
	Private _UraianPekerjaan As String = Nothing
	
	Private _Sparepart As String = Nothing
	
	''' <summary>
	''' Durasi is held as a nullable Date, not a number, so RowArray receives it as a boxed Date
	''' value, or DBNull.Value when it is unset.
	''' </summary>
	Private _Durasi As Date? = Nothing
	
	Private _Keterangan As String = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Public Property KodePekerjaan As String
		Get
			Return Me._KodePekerjaan
		End Get
		Set
			Me._KodePekerjaan = value
		End Set
	End Property
	
	''' <summary>
	''' Each IsNull property tests only for Nothing, so an empty string still counts as a value:
	''' setting KodePekerjaan to an empty string makes this False.
	''' </summary>
	Public ReadOnly Property KodePekerjaanIsNull As Boolean
		Get
			' IIf returns Object, so CBool turns it back into a Boolean; the result is simply
			' whether the field is Nothing.
			Return CBool(IIf((Me.KodePekerjaan Is Nothing), True, False))
		End Get
	End Property
	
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
			Return CBool(IIf((Me.KodeKerjaHarian Is Nothing), True, False))
		End Get
	End Property
	
	Public Property UraianPekerjaan As String
		Get
			Return Me._UraianPekerjaan
		End Get
		Set
			Me._UraianPekerjaan = value
		End Set
	End Property
	
	Public ReadOnly Property UraianPekerjaanIsNull As Boolean
		Get
			Return CBool(IIf((Me.UraianPekerjaan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Sparepart As String
		Get
			Return Me._Sparepart
		End Get
		Set
			Me._Sparepart = value
		End Set
	End Property
	
	Public ReadOnly Property SparepartIsNull As Boolean
		Get
			Return CBool(IIf((Me.Sparepart Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Durasi As Date?
		Get
			Return Me._Durasi
		End Get
		Set
			Me._Durasi = value
		End Set
	End Property
	
	''' <summary>
	''' For a nullable Date, Is Nothing is True only while HasValue is False, so any Date that has
	''' been assigned counts as set, including the type's default value.
	''' </summary>
	Public ReadOnly Property DurasiIsNull As Boolean
		Get
			Return CBool(IIf((Me.Durasi Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Keterangan As String
		Get
			Return Me._Keterangan
		End Get
		Set
			Me._Keterangan = value
		End Set
	End Property
	
	Public ReadOnly Property KeteranganIsNull As Boolean
		Get
			Return CBool(IIf((Me.Keterangan Is Nothing), True, False))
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
	''' The ten values appear in the order the fields are declared, KodePekerjaan at index 0 through
	''' MO at index 9, so code that reads the array by position must follow any reordering of the
	''' fields.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' KodePekerjaan and KodeKerjaHarian are passed through unchanged, so an unset one
			' stays Nothing; the other eight fields turn Nothing into DBNull.Value. Example: with
			' only KodePekerjaan set to "A1" and Durasi set, the array is "A1", Nothing, DBNull,
			' DBNull, the boxed Date, and then five DBNull values.
			Return New Object() { _
					Me.KodePekerjaan, _
					Me.KodeKerjaHarian, _
					IIf((Me.UraianPekerjaan Is Nothing), System.DBNull.Value, CObj(Me.UraianPekerjaan)), _
					IIf((Me.Sparepart Is Nothing), System.DBNull.Value, CObj(Me.Sparepart)), _
					IIf((Me.Durasi Is Nothing), System.DBNull.Value, CObj(Me.Durasi)), _
					IIf((Me.Keterangan Is Nothing), System.DBNull.Value, CObj(Me.Keterangan)), _
					IIf((Me.CB Is Nothing), System.DBNull.Value, CObj(Me.CB)), _
					IIf((Me.CO Is Nothing), System.DBNull.Value, CObj(Me.CO)), _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
