'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Administration_BusRow
	
	''' <summary>
	''' Holds the bus key. RowArray puts it first and, unlike most fields, passes it on as it is, so
	''' an unset key appears there as Nothing rather than DBNull.Value.
	''' </summary>
	Private _KodeBus As String = Nothing
	
	Private _KodeTipeBus As String = Nothing
	
	Private _NoPlatKendaraan As String = Nothing
	
	''' <summary>
	''' Date? fields such as this one start with no value, and their IsNull properties report True
	''' until a date is assigned.
	''' </summary>
	Private _TanggalBeli As Date? = Nothing
	
	''' <summary>
	''' Integer fields start at 0 even though they are written as = Nothing, because assigning
	''' Nothing to a value type gives that type's default.
	''' </summary>
	Private _KapasitasPenumpang As Integer = Nothing
	
	Private _KapasitasBagasi As Integer = Nothing
	
	Private _Merk As String = Nothing
	
	Private _HakKepemilikan As String = Nothing
	
	Private _TanggalSTNK As Date? = Nothing
	
	Private _Status As String = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	''' <summary>
	''' Like the other Integer fields, this one cannot hold a missing value, so 0 is returned both
	''' for a real zero and for a value never assigned.
	''' </summary>
	Private _KilometerAkhir As Integer = Nothing
	
	Private _NamaPT As String = Nothing
	
	Private _BiayaPerjalananTambahan As Integer = Nothing
	
	Private _KomisiKenek As Integer = Nothing
	
	Private _SkemaBiayaPerjalanan As String = Nothing
	
	Private _PPDitambah As Integer = Nothing
	
	Private _TipeBus As String = Nothing
	
	Public Property KodeBus As String
		Get
			Return Me._KodeBus
		End Get
		Set
			' Setters store the value as given, with no check of length or format, and the
			' matching IsNull property reads it back through the getter.
			Me._KodeBus = value
		End Set
	End Property
	
	Public ReadOnly Property KodeBusIsNull As Boolean
		Get
			' True only while KodeBus is Nothing; an empty string counts as a value and gives
			' False. CBool turns the Object that IIf returns back into a Boolean.
			Return CBool(IIf((Me.KodeBus Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeTipeBus As String
		Get
			Return Me._KodeTipeBus
		End Get
		Set
			Me._KodeTipeBus = value
		End Set
	End Property
	
	Public ReadOnly Property KodeTipeBusIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeTipeBus Is Nothing), True, False))
		End Get
	End Property
	
	Public Property NoPlatKendaraan As String
		Get
			Return Me._NoPlatKendaraan
		End Get
		Set
			Me._NoPlatKendaraan = value
		End Set
	End Property
	
	Public ReadOnly Property NoPlatKendaraanIsNull As Boolean
		Get
			Return CBool(IIf((Me.NoPlatKendaraan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalBeli As Date?
		Get
			Return Me._TanggalBeli
		End Get
		Set
			Me._TanggalBeli = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalBeliIsNull As Boolean
		Get
			' Is Nothing on a Date? tests HasValue, so this is True exactly when no date has been
			' set.
			Return CBool(IIf((Me.TanggalBeli Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KapasitasPenumpang As Integer
		Get
			Return Me._KapasitasPenumpang
		End Get
		Set
			Me._KapasitasPenumpang = value
		End Set
	End Property
	
	Public ReadOnly Property KapasitasPenumpangIsNull As Boolean
		Get
			' CObj boxes the Integer into an object that is never Nothing, so this returns False
			' for every value, 0 included. The same holds for every Integer IsNull property in
			' this class.
			Return CBool(IIf((CObj(Me.KapasitasPenumpang) Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KapasitasBagasi As Integer
		Get
			Return Me._KapasitasBagasi
		End Get
		Set
			Me._KapasitasBagasi = value
		End Set
	End Property
	
	Public ReadOnly Property KapasitasBagasiIsNull As Boolean
		Get
			Return CBool(IIf((CObj(Me.KapasitasBagasi) Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Merk As String
		Get
			Return Me._Merk
		End Get
		Set
			Me._Merk = value
		End Set
	End Property
	
	Public ReadOnly Property MerkIsNull As Boolean
		Get
			Return CBool(IIf((Me.Merk Is Nothing), True, False))
		End Get
	End Property
	
	Public Property HakKepemilikan As String
		Get
			Return Me._HakKepemilikan
		End Get
		Set
			Me._HakKepemilikan = value
		End Set
	End Property
	
	Public ReadOnly Property HakKepemilikanIsNull As Boolean
		Get
			Return CBool(IIf((Me.HakKepemilikan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalSTNK As Date?
		Get
			Return Me._TanggalSTNK
		End Get
		Set
			Me._TanggalSTNK = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalSTNKIsNull As Boolean
		Get
			Return CBool(IIf((Me.TanggalSTNK Is Nothing), True, False))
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
			' COIsNull tests the Date? directly. In RowArray, CO is boxed as it is, and a Date?
			' with no value boxes to Nothing, not to DBNull.Value.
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
	
	Public Property KilometerAkhir As Integer
		Get
			Return Me._KilometerAkhir
		End Get
		Set
			Me._KilometerAkhir = value
		End Set
	End Property
	
	Public ReadOnly Property KilometerAkhirIsNull As Boolean
		Get
			' A KilometerAkhir of 0 therefore reads as present, and RowArray emits it as the
			' number 0.
			Return CBool(IIf((CObj(Me.KilometerAkhir) Is Nothing), True, False))
		End Get
	End Property
	
	Public Property NamaPT As String
		Get
			Return Me._NamaPT
		End Get
		Set
			Me._NamaPT = value
		End Set
	End Property
	
	Public ReadOnly Property NamaPTIsNull As Boolean
		Get
			Return CBool(IIf((Me.NamaPT Is Nothing), True, False))
		End Get
	End Property
	
	Public Property BiayaPerjalananTambahan As Integer
		Get
			Return Me._BiayaPerjalananTambahan
		End Get
		Set
			Me._BiayaPerjalananTambahan = value
		End Set
	End Property
	
	Public ReadOnly Property BiayaPerjalananTambahanIsNull As Boolean
		Get
			' BiayaPerjalananTambahan, KomisiKenek and PPDitambah follow the same Integer rule, so
			' none of them can report a missing value.
			Return CBool(IIf((CObj(Me.BiayaPerjalananTambahan) Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KomisiKenek As Integer
		Get
			Return Me._KomisiKenek
		End Get
		Set
			Me._KomisiKenek = value
		End Set
	End Property
	
	Public ReadOnly Property KomisiKenekIsNull As Boolean
		Get
			Return CBool(IIf((CObj(Me.KomisiKenek) Is Nothing), True, False))
		End Get
	End Property
	
	Public Property SkemaBiayaPerjalanan As String
		Get
			Return Me._SkemaBiayaPerjalanan
		End Get
		Set
			Me._SkemaBiayaPerjalanan = value
		End Set
	End Property
	
	Public ReadOnly Property SkemaBiayaPerjalananIsNull As Boolean
		Get
			Return CBool(IIf((Me.SkemaBiayaPerjalanan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property PPDitambah As Integer
		Get
			Return Me._PPDitambah
		End Get
		Set
			Me._PPDitambah = value
		End Set
	End Property
	
	Public ReadOnly Property PPDitambahIsNull As Boolean
		Get
			Return CBool(IIf((CObj(Me.PPDitambah) Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TipeBus As String
		Get
			Return Me._TipeBus
		End Get
		Set
			Me._TipeBus = value
		End Set
	End Property
	
	Public ReadOnly Property TipeBusIsNull As Boolean
		Get
			Return CBool(IIf((Me.TipeBus Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' Returns the 21 column values in field declaration order, from KodeBus to TipeBus. Reference
	''' and Date? fields that are Nothing become DBNull.Value, except KodeBus, CB and CO, which are
	''' passed unchanged and stay Nothing when unset.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' IIf evaluates both branches before choosing, which does no harm here because CObj of
			' Nothing is just Nothing. The Integer entries never take the DBNull.Value branch
			' because the boxed Integer is never Nothing. For example, an unset KapasitasPenumpang
			' is emitted as 0.
			Return New Object() { _
					Me.KodeBus, _
					IIf((Me.KodeTipeBus Is Nothing), System.DBNull.Value, CObj(Me.KodeTipeBus)), _
					IIf((Me.NoPlatKendaraan Is Nothing), System.DBNull.Value, CObj(Me.NoPlatKendaraan)), _
					IIf((Me.TanggalBeli Is Nothing), System.DBNull.Value, CObj(Me.TanggalBeli)), _
					IIf((CObj(Me.KapasitasPenumpang) Is Nothing), System.DBNull.Value, CObj(Me.KapasitasPenumpang)), _
					IIf((CObj(Me.KapasitasBagasi) Is Nothing), System.DBNull.Value, CObj(Me.KapasitasBagasi)), _
					IIf((Me.Merk Is Nothing), System.DBNull.Value, CObj(Me.Merk)), _
					IIf((Me.HakKepemilikan Is Nothing), System.DBNull.Value, CObj(Me.HakKepemilikan)), _
					IIf((Me.TanggalSTNK Is Nothing), System.DBNull.Value, CObj(Me.TanggalSTNK)), _
					IIf((Me.Status Is Nothing), System.DBNull.Value, CObj(Me.Status)), _
					Me.CB, _
					Me.CO, _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO)), _
					IIf((CObj(Me.KilometerAkhir) Is Nothing), System.DBNull.Value, CObj(Me.KilometerAkhir)), _
					IIf((Me.NamaPT Is Nothing), System.DBNull.Value, CObj(Me.NamaPT)), _
					IIf((CObj(Me.BiayaPerjalananTambahan) Is Nothing), System.DBNull.Value, CObj(Me.BiayaPerjalananTambahan)), _
					IIf((CObj(Me.KomisiKenek) Is Nothing), System.DBNull.Value, CObj(Me.KomisiKenek)), _
					IIf((Me.SkemaBiayaPerjalanan Is Nothing), System.DBNull.Value, CObj(Me.SkemaBiayaPerjalanan)), _
					IIf((CObj(Me.PPDitambah) Is Nothing), System.DBNull.Value, CObj(Me.PPDitambah)), _
					IIf((Me.TipeBus Is Nothing), System.DBNull.Value, CObj(Me.TipeBus))}
		End Get
	End Property
	
End Class
