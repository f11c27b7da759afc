'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Process_PlottingKuotaRow
	
	''' <summary>
	''' Each setter also accepts Nothing, which makes the matching IsNull property True again.
	''' </summary>
	Private _KodePlottingKuota As String = Nothing
	
	Private _KodeAgen As String = Nothing
	
	Private _KodeJadwal As String = Nothing
	
	Private _TanggalMulai As Date? = Nothing
	
	Private _TanggalBerakhir As Date? = Nothing
	
	''' <summary>
	''' JumlahTiketMax is Integer?, so 0 is a real value. For example, 0 gives JumlahTiketMaxIsNull
	''' False and 0 in RowArray, while an unset value gives True and DBNull.Value.
	''' </summary>
	Private _JumlahTiketMax As Integer? = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Public Property KodePlottingKuota As String
		Get
			Return Me._KodePlottingKuota
		End Get
		Set
			Me._KodePlottingKuota = value
		End Set
	End Property
	
	Public ReadOnly Property KodePlottingKuotaIsNull As Boolean
		Get
			' IIf returns Object, which CBool unboxes, so the result equals KodePlottingKuota Is
			' Nothing.
			Return CBool(IIf((Me.KodePlottingKuota Is Nothing), True, False))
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
	
	Public Property KodeJadwal As String
		Get
			Return Me._KodeJadwal
		End Get
		Set
			Me._KodeJadwal = value
		End Set
	End Property
	
	Public ReadOnly Property KodeJadwalIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeJadwal Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalMulai As Date?
		Get
			Return Me._TanggalMulai
		End Get
		Set
			Me._TanggalMulai = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalMulaiIsNull As Boolean
		Get
			' For Date?, Is Nothing is True whenever no value is held, both before any assignment
			' and after setting Nothing.
			Return CBool(IIf((Me.TanggalMulai Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalBerakhir As Date?
		Get
			Return Me._TanggalBerakhir
		End Get
		Set
			Me._TanggalBerakhir = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalBerakhirIsNull As Boolean
		Get
			Return CBool(IIf((Me.TanggalBerakhir Is Nothing), True, False))
		End Get
	End Property
	
	Public Property JumlahTiketMax As Integer?
		Get
			Return Me._JumlahTiketMax
		End Get
		Set
			Me._JumlahTiketMax = value
		End Set
	End Property
	
	Public ReadOnly Property JumlahTiketMaxIsNull As Boolean
		Get
			Return CBool(IIf((Me.JumlahTiketMax Is Nothing), True, False))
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
	''' Builds ten values in column order: KodePlottingKuota, KodeAgen, KodeJadwal, TanggalMulai,
	''' TanggalBerakhir, JumlahTiketMax, CB, CO, MB, MO.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' Every field except KodePlottingKuota turns Nothing into DBNull.Value, while the key
			' goes in as it is, so an unset key stays Nothing. CObj on a Date? or Integer? that
			' holds a value boxes the underlying Date or Integer.
			Return New Object() { _
					Me.KodePlottingKuota, _
					IIf((Me.KodeAgen Is Nothing), System.DBNull.Value, CObj(Me.KodeAgen)), _
					IIf((Me.KodeJadwal Is Nothing), System.DBNull.Value, CObj(Me.KodeJadwal)), _
					IIf((Me.TanggalMulai Is Nothing), System.DBNull.Value, CObj(Me.TanggalMulai)), _
					IIf((Me.TanggalBerakhir Is Nothing), System.DBNull.Value, CObj(Me.TanggalBerakhir)), _
					IIf((Me.JumlahTiketMax Is Nothing), System.DBNull.Value, CObj(Me.JumlahTiketMax)), _
					IIf((Me.CB Is Nothing), System.DBNull.Value, CObj(Me.CB)), _
					IIf((Me.CO Is Nothing), System.DBNull.Value, CObj(Me.CO)), _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
