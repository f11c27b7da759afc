'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Administration_DiskonSpesialRow
	
	''' <summary>
	''' An Integer, so it starts at 0 despite the = Nothing, and it can never hold a missing value.
	''' </summary>
	Private _Id As Integer = Nothing
	
	Private _KodeAgen As String = Nothing
	
	''' <summary>
	''' Decimal? lets an unset percentage be told apart from a real 0; PersentaseDiskonIsNull is
	''' True only while no value is set.
	''' </summary>
	Private _PersentaseDiskon As Decimal? = Nothing
	
	''' <summary>
	''' TglMulai and TglAkhir are independent Date? values, and nothing here checks that one comes
	''' before the other.
	''' </summary>
	Private _TglMulai As Date? = Nothing
	
	Private _TglAkhir As Date? = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Public Property Id As Integer
		Get
			Return Me._Id
		End Get
		Set
			Me._Id = value
		End Set
	End Property
	
	Public ReadOnly Property IdIsNull As Boolean
		Get
			' CObj boxes the Integer into an object that is never Nothing, so this returns False
			' for every Id, 0 included.
			Return CBool(IIf((CObj(Me.Id) Is Nothing), True, False))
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
	
	Public Property PersentaseDiskon As Decimal?
		Get
			Return Me._PersentaseDiskon
		End Get
		Set
			Me._PersentaseDiskon = value
		End Set
	End Property
	
	Public ReadOnly Property PersentaseDiskonIsNull As Boolean
		Get
			Return CBool(IIf((Me.PersentaseDiskon Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TglMulai As Date?
		Get
			Return Me._TglMulai
		End Get
		Set
			Me._TglMulai = value
		End Set
	End Property
	
	Public ReadOnly Property TglMulaiIsNull As Boolean
		Get
			Return CBool(IIf((Me.TglMulai Is Nothing), True, False))
		End Get
	End Property
	
	Public Property TglAkhir As Date?
		Get
			Return Me._TglAkhir
		End Get
		Set
			Me._TglAkhir = value
		End Set
	End Property
	
	Public ReadOnly Property TglAkhirIsNull As Boolean
		Get
			Return CBool(IIf((Me.TglAkhir Is Nothing), True, False))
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
	''' Returns nine values in declaration order, from Id to MO. Every entry goes through the
	''' DBNull.Value check, so unset reference and Date? fields never appear as Nothing.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' The Id entry never takes the DBNull.Value branch, because a boxed Integer is never
			' Nothing, so an unset Id is emitted as 0. An unset PersentaseDiskon, by contrast,
			' becomes DBNull.Value.
			Return New Object() { _
					IIf((CObj(Me.Id) Is Nothing), System.DBNull.Value, CObj(Me.Id)), _
					IIf((Me.KodeAgen Is Nothing), System.DBNull.Value, CObj(Me.KodeAgen)), _
					IIf((Me.PersentaseDiskon Is Nothing), System.DBNull.Value, CObj(Me.PersentaseDiskon)), _
					IIf((Me.TglMulai Is Nothing), System.DBNull.Value, CObj(Me.TglMulai)), _
					IIf((Me.TglAkhir Is Nothing), System.DBNull.Value, CObj(Me.TglAkhir)), _
					IIf((Me.CB Is Nothing), System.DBNull.Value, CObj(Me.CB)), _
					IIf((Me.CO Is Nothing), System.DBNull.Value, CObj(Me.CO)), _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
