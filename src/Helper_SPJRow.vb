'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Helper_SPJRow
	
	''' <summary>
	''' Every field starts as Nothing. For reference and nullable types that means no value.
	''' </summary>
	Private _KodeJalan As String = Nothing
	
	Private _KodePerjalanan As String = Nothing
	
	''' <summary>
	''' This is an Integer, not an Integer?, so its initial Nothing is stored as 0. The row cannot
	''' tell an unset count from a real 0.
	''' </summary>
	Private _JumlahPenumpang As Integer = Nothing
	
	''' <summary>
	''' Unlike JumlahPenumpang, the Decimal? and Date? fields can hold no value. Their IsNull
	''' properties and RowArray turn that into True and DBNull.
	''' </summary>
	Private _TotalPenjualan As Decimal? = Nothing
	
	Private _TitipanUangJKT As Decimal? = Nothing
	
	Private _Catatan As String = Nothing
	
	Private _UangBekal As Decimal? = Nothing
	
	Private _NoPlatKendaraan As String = Nothing
	
	Private _Asal As String = Nothing
	
	Private _Tujuan As String = Nothing
	
	Private _Rute As String = Nothing
	
	''' <summary>
	''' TanggalJalan keeps both date and time, because nothing here strips the time part.
	''' </summary>
	Private _TanggalJalan As Date? = Nothing
	
	Private _Supir As String = Nothing
	
	Private _Kenek As String = Nothing
	
	Private _CB As String = Nothing
	
	''' <summary>
	''' CO and MO are Date?, while CB and MB are Strings. Each null check follows its own field's
	''' type.
	''' </summary>
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	''' <summary>
	''' The getter and setter pass the value through unchanged. No property in this class validates,
	''' trims or converts on set.
	''' </summary>
	Public Property KodeJalan As String
		Get
			Return Me._KodeJalan
		End Get
		Set
			Me._KodeJalan = value
		End Set
	End Property
	
	''' <summary>
	''' CBool(IIf(...)) is a long form of KodeJalan Is Nothing, and the same pattern repeats for
	''' every field.
	''' </summary>
	Public ReadOnly Property KodeJalanIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeJalan Is Nothing), True, False))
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
	
	Public Property JumlahPenumpang As Integer
		Get
			Return Me._JumlahPenumpang
		End Get
		Set
			Me._JumlahPenumpang = value
		End Set
	End Property
	
	''' <summary>
	''' CObj boxes the Integer, and a boxed value is never Nothing. This therefore returns False
	''' even for a row whose count was never set.
	''' </summary>
	Public ReadOnly Property JumlahPenumpangIsNull As Boolean
		Get
			Return CBool(IIf((CObj(Me.JumlahPenumpang) Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TotalPenjualan As Decimal?
		Get
			Return Me._TotalPenjualan
		End Get
		Set
			Me._TotalPenjualan = value
		End Set
	End Property
	
	''' <summary>
	''' For a Decimal?, Is Nothing is True exactly when it has no value, so this is the inverse of
	''' HasValue.
	''' </summary>
	Public ReadOnly Property TotalPenjualanIsNull As Boolean
		Get
			Return CBool(IIf((Me.TotalPenjualan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TitipanUangJKT As Decimal?
		Get
			Return Me._TitipanUangJKT
		End Get
		Set
			Me._TitipanUangJKT = value
		End Set
	End Property
	
	Public ReadOnly Property TitipanUangJKTIsNull As Boolean
		Get
			Return CBool(IIf((Me.TitipanUangJKT Is Nothing), True, False))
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
	
	Public Property UangBekal As Decimal?
		Get
			Return Me._UangBekal
		End Get
		Set
			Me._UangBekal = value
		End Set
	End Property
	
	Public ReadOnly Property UangBekalIsNull As Boolean
		Get
			Return CBool(IIf((Me.UangBekal Is Nothing), True, False))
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
	
	Public Property Rute As String
		Get
			Return Me._Rute
		End Get
		Set
			Me._Rute = value
		End Set
	End Property
	
	Public ReadOnly Property RuteIsNull As Boolean
		Get
			Return CBool(IIf((Me.Rute Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TanggalJalan As Date?
		Get
			Return Me._TanggalJalan
		End Get
		Set
			Me._TanggalJalan = value
		End Set
	End Property
	
	Public ReadOnly Property TanggalJalanIsNull As Boolean
		Get
			Return CBool(IIf((Me.TanggalJalan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Supir As String
		Get
			Return Me._Supir
		End Get
		Set
			Me._Supir = value
		End Set
	End Property
	
	Public ReadOnly Property SupirIsNull As Boolean
		Get
			Return CBool(IIf((Me.Supir Is Nothing), True, False))
		End Get
	End Property
	
	Public Property Kenek As String
		Get
			Return Me._Kenek
		End Get
		Set
			Me._Kenek = value
		End Set
	End Property
	
	Public ReadOnly Property KenekIsNull As Boolean
		Get
			Return CBool(IIf((Me.Kenek Is Nothing), True, False))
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
	''' This builds one Object per field in declaration order, from index 0 KodeJalan to index 17
	''' MO. Most missing values become DBNull.Value rather than Nothing.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' IIf evaluates both branches before choosing, which does no harm here. KodeJalan, CB
			' and CO go in unmapped, so a missing value there stays Nothing, and CO's empty Date?
			' boxes to Nothing. Index 2 always holds an Integer, 0 when the count was never set.
			Return New Object() { _
					Me.KodeJalan, _
					IIf((Me.KodePerjalanan Is Nothing), System.DBNull.Value, CObj(Me.KodePerjalanan)), _
					IIf((CObj(Me.JumlahPenumpang) Is Nothing), System.DBNull.Value, CObj(Me.JumlahPenumpang)), _
					IIf((Me.TotalPenjualan Is Nothing), System.DBNull.Value, CObj(Me.TotalPenjualan)), _
					IIf((Me.TitipanUangJKT Is Nothing), System.DBNull.Value, CObj(Me.TitipanUangJKT)), _
					IIf((Me.Catatan Is Nothing), System.DBNull.Value, CObj(Me.Catatan)), _
					IIf((Me.UangBekal Is Nothing), System.DBNull.Value, CObj(Me.UangBekal)), _
					IIf((Me.NoPlatKendaraan Is Nothing), System.DBNull.Value, CObj(Me.NoPlatKendaraan)), _
					IIf((Me.Asal Is Nothing), System.DBNull.Value, CObj(Me.Asal)), _
					IIf((Me.Tujuan Is Nothing), System.DBNull.Value, CObj(Me.Tujuan)), _
					IIf((Me.Rute Is Nothing), System.DBNull.Value, CObj(Me.Rute)), _
					IIf((Me.TanggalJalan Is Nothing), System.DBNull.Value, CObj(Me.TanggalJalan)), _
					IIf((Me.Supir Is Nothing), System.DBNull.Value, CObj(Me.Supir)), _
					IIf((Me.Kenek Is Nothing), System.DBNull.Value, CObj(Me.Kenek)), _
					Me.CB, _
					Me.CO, _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
