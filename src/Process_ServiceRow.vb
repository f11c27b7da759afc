'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Process_ServiceRow
	
	''' <summary>
	''' First column of RowArray; it is the only entry placed there without the Nothing-to-DBNull
	''' mapping.
	''' </summary>
	Private _KodeService As String = Nothing
	
	Private _KodePerintahKerja As String = Nothing
	
	Private _KodeBus As String = Nothing
	
	Private _KodeKaryawan As String = Nothing
	
	Private _KodeLokasi As String = Nothing
	
	''' <summary>
	''' Kept as a free String; TipeService and TipeServisBerkala are separate fields and neither is
	''' derived from the other.
	''' </summary>
	Private _TipeService As String = Nothing
	
	''' <summary>
	''' Integer? rather than plain Integer, so a reading can be absent; assigning 0 still counts as
	''' a value and KilometerIsNull then returns False.
	''' </summary>
	Private _Kilometer As Integer? = Nothing
	
	''' <summary>
	''' Each Mulai/Selesai pair is stored as two unrelated Nullable dates; nothing here checks that
	''' a finish comes after its start or that both are set together.
	''' </summary>
	Private _TanggalJamInspeksiMulai As Date? = Nothing
	
	Private _TanggalJamInspeksiSelesai As Date? = Nothing
	
	Private _TanggalJamGudangMulai As Date? = Nothing
	
	Private _TanggalJamGudangSelesai As Date? = Nothing
	
	''' <summary>
	''' Holds a date separate from the TanggalJamServiceMulai/Selesai pair; setting one leaves the
	''' others untouched.
	''' </summary>
	Private _TanggalServis As Date? = Nothing
	
	Private _TanggalJamServiceMulai As Date? = Nothing
	
	Private _TanggalJamServiceSelesai As Date? = Nothing
	
	''' <summary>
	''' Independent String with no check against TipeService.
	''' </summary>
	Private _TipeServisBerkala As String = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Public Property KodeService As String
		Get
			Return Me._KodeService
		End Get
		Set
			Me._KodeService = value
		End Set
	End Property
	
	Public ReadOnly Property KodeServiceIsNull As Boolean
		Get
			' CBool turns IIf's Object result into a Boolean; the test reads through the getter,
			' so it follows the current value.
			Return CBool(IIf((Me.KodeService Is Nothing), True, False))
		End Get
	End Property
	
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
	
	Public Property KodeKaryawan As String
		Get
			Return Me._KodeKaryawan
		End Get
		Set
			Me._KodeKaryawan = value
		End Set
	End Property
	
	Public ReadOnly Property KodeKaryawanIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeKaryawan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeLokasi As String
		Get
			Return Me._KodeLokasi
		End Get
		Set
			Me._KodeLokasi = value
		End Set
	End Property
	
	Public ReadOnly Property KodeLokasiIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeLokasi Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TipeService As String
		Get
			Return Me._TipeService
		End Get
		Set
			Me._TipeService = value
		End Set
	End Property
	
	Public ReadOnly Property TipeServiceIsNull As Boolean
		Get
			Return CBool(IIf((Me.TipeService Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Kilometer As Integer?
		Get
			Return Me._Kilometer
		End Get
		Set
			Me._Kilometer = value
		End Set
	End Property
	
	Public ReadOnly Property KilometerIsNull As Boolean
		Get
			' Because Kilometer is Integer?, Is Nothing is a real HasValue test: 12500 gives
			' False, and Nothing gives True.
			Return CBool(IIf((Me.Kilometer Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalJamInspeksiMulai As Date?
		Get
			Return Me._TanggalJamInspeksiMulai
		End Get
		Set
			Me._TanggalJamInspeksiMulai = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalJamInspeksiMulaiIsNull As Boolean
		Get
			' Start and finish are tested separately, so a row can report a start while its finish
			' is still null.
			Return CBool(IIf((Me.TanggalJamInspeksiMulai Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalJamInspeksiSelesai As Date?
		Get
			Return Me._TanggalJamInspeksiSelesai
		End Get
		Set
			Me._TanggalJamInspeksiSelesai = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalJamInspeksiSelesaiIsNull As Boolean
		Get
			Return CBool(IIf((Me.TanggalJamInspeksiSelesai Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalJamGudangMulai As Date?
		Get
			Return Me._TanggalJamGudangMulai
		End Get
		Set
			Me._TanggalJamGudangMulai = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalJamGudangMulaiIsNull As Boolean
		Get
			Return CBool(IIf((Me.TanggalJamGudangMulai Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalJamGudangSelesai As Date?
		Get
			Return Me._TanggalJamGudangSelesai
		End Get
		Set
			Me._TanggalJamGudangSelesai = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalJamGudangSelesaiIsNull As Boolean
		Get
			Return CBool(IIf((Me.TanggalJamGudangSelesai Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalServis As Date?
		Get
			Return Me._TanggalServis
		End Get
		Set
			Me._TanggalServis = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalServisIsNull As Boolean
		Get
			' True until a date is assigned; any Date value, including DateTime.MinValue, makes it
			' False.
			Return CBool(IIf((Me.TanggalServis Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalJamServiceMulai As Date?
		Get
			Return Me._TanggalJamServiceMulai
		End Get
		Set
			Me._TanggalJamServiceMulai = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalJamServiceMulaiIsNull As Boolean
		Get
			Return CBool(IIf((Me.TanggalJamServiceMulai Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalJamServiceSelesai As Date?
		Get
			Return Me._TanggalJamServiceSelesai
		End Get
		Set
			Me._TanggalJamServiceSelesai = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalJamServiceSelesaiIsNull As Boolean
		Get
			Return CBool(IIf((Me.TanggalJamServiceSelesai Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TipeServisBerkala As String
		Get
			Return Me._TipeServisBerkala
		End Get
		Set
			Me._TipeServisBerkala = value
		End Set
	End Property
	
	Public ReadOnly Property TipeServisBerkalaIsNull As Boolean
		Get
			' Reports only whether the String was assigned; its content is not examined.
			Return CBool(IIf((Me.TipeServisBerkala Is Nothing), True, False))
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
	''' Returns a new 19-element Object array on each read, ordered exactly as the fields are
	''' declared. Consumers index it by position, so adding or moving a column shifts every later
	''' index.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' IIf evaluates CObj(...) even when the value is Nothing; boxing an empty Nullable
			' yields Nothing, which is then discarded, so this has no side effect. For example,
			' with KodeService = "S1", Kilometer = 12500 and nothing else set, the result is "S1",
			' five DBNull.Value, a boxed 12500 at index 6, then twelve DBNull.Value.
			Return New Object() { _
					Me.KodeService, _
					IIf((Me.KodePerintahKerja Is Nothing), System.DBNull.Value, CObj(Me.KodePerintahKerja)), _
					IIf((Me.KodeBus Is Nothing), System.DBNull.Value, CObj(Me.KodeBus)), _
					IIf((Me.KodeKaryawan Is Nothing), System.DBNull.Value, CObj(Me.KodeKaryawan)), _
					IIf((Me.KodeLokasi Is Nothing), System.DBNull.Value, CObj(Me.KodeLokasi)), _
					IIf((Me.TipeService Is Nothing), System.DBNull.Value, CObj(Me.TipeService)), _
					IIf((Me.Kilometer Is Nothing), System.DBNull.Value, CObj(Me.Kilometer)), _
					IIf((Me.TanggalJamInspeksiMulai Is Nothing), System.DBNull.Value, CObj(Me.TanggalJamInspeksiMulai)), _
					IIf((Me.TanggalJamInspeksiSelesai Is Nothing), System.DBNull.Value, CObj(Me.TanggalJamInspeksiSelesai)), _
					IIf((Me.TanggalJamGudangMulai Is Nothing), System.DBNull.Value, CObj(Me.TanggalJamGudangMulai)), _
					IIf((Me.TanggalJamGudangSelesai Is Nothing), System.DBNull.Value, CObj(Me.TanggalJamGudangSelesai)), _
					IIf((Me.TanggalServis Is Nothing), System.DBNull.Value, CObj(Me.TanggalServis)), _
					IIf((Me.TanggalJamServiceMulai Is Nothing), System.DBNull.Value, CObj(Me.TanggalJamServiceMulai)), _
					IIf((Me.TanggalJamServiceSelesai Is Nothing), System.DBNull.Value, CObj(Me.TanggalJamServiceSelesai)), _
					IIf((Me.TipeServisBerkala Is Nothing), System.DBNull.Value, CObj(Me.TipeServisBerkala)), _
					IIf((Me.CB Is Nothing), System.DBNull.Value, CObj(Me.CB)), _
					IIf((Me.CO Is Nothing), System.DBNull.Value, CObj(Me.CO)), _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
