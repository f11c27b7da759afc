'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Administration_PriceListB2BRow
	
	''' <summary>
	''' Every backing field starts as Nothing, so a new row has all eleven values missing until they
	''' are set, and each IsNull property reports True for them.
	''' </summary>
	Private _Id As Integer? = Nothing
	
	Private _KodePickup As String = Nothing
	
	Private _KodeDestinasi As String = Nothing
	
	Private _KodeLayanan As String = Nothing
	
	Private _KodeCustomer As String = Nothing
	
	''' <summary>
	''' HargaPerKoli and MaxKgPerKoli are nullable Decimals, so a missing value stays distinct from
	''' 0 and comes out as DBNull.Value in RowArray rather than as zero.
	''' </summary>
	Private _HargaPerKoli As Decimal? = Nothing
	
	Private _MaxKgPerKoli As Decimal? = Nothing
	
	Private _CB As String = Nothing
	
	''' <summary>
	''' CO and MO are nullable Dates, so an unset one has no value instead of Date.MinValue, and
	''' RowArray can tell the two apart.
	''' </summary>
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Public Property Id As Integer?
		Get
			Return Me._Id
		End Get
		Set
			Me._Id = value
		End Set
	End Property
	
	''' <summary>
	''' IIf always evaluates both branches and returns Object, which is why CBool wraps it; the
	''' result equals Me.Id Is Nothing, True only while Id holds no value. Every other IsNull
	''' property in this class follows the same pattern on its own field.
	''' </summary>
	Public ReadOnly Property IdIsNull As Boolean
		Get
			Return CBool(IIf((Me.Id Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodePickup As String
		Get
			Return Me._KodePickup
		End Get
		Set
			Me._KodePickup = value
		End Set
	End Property
	
	Public ReadOnly Property KodePickupIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodePickup Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeDestinasi As String
		Get
			Return Me._KodeDestinasi
		End Get
		Set
			Me._KodeDestinasi = value
		End Set
	End Property
	
	Public ReadOnly Property KodeDestinasiIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeDestinasi Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeLayanan As String
		Get
			Return Me._KodeLayanan
		End Get
		Set
			Me._KodeLayanan = value
		End Set
	End Property
	
	Public ReadOnly Property KodeLayananIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeLayanan Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeCustomer As String
		Get
			Return Me._KodeCustomer
		End Get
		Set
			Me._KodeCustomer = value
		End Set
	End Property
	
	Public ReadOnly Property KodeCustomerIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeCustomer Is Nothing), True, False))
		End Get
	End Property
	
	Public Property HargaPerKoli As Decimal?
		Get
			Return Me._HargaPerKoli
		End Get
		Set
			Me._HargaPerKoli = value
		End Set
	End Property
	
	Public ReadOnly Property HargaPerKoliIsNull As Boolean
		Get
			Return CBool(IIf((Me.HargaPerKoli Is Nothing), True, False))
		End Get
	End Property
	
	Public Property MaxKgPerKoli As Decimal?
		Get
			Return Me._MaxKgPerKoli
		End Get
		Set
			Me._MaxKgPerKoli = value
		End Set
	End Property
	
	Public ReadOnly Property MaxKgPerKoliIsNull As Boolean
		Get
			Return CBool(IIf((Me.MaxKgPerKoli Is Nothing), True, False))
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
	''' Builds a new array on every read, one element per field in declaration order, from Id at
	''' index 0 to MO at index 10. Each Nothing becomes System.DBNull.Value, and any other value is
	''' boxed by CObj; a nullable that has a value boxes as its plain Decimal, Date or Integer.
	''' Example: with HargaPerKoli set to 12500 and MaxKgPerKoli left unset, element 5 is a boxed
	''' Decimal 12500 and element 6 is DBNull.Value. Reordering the fields here changes which
	''' position each value lands in.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			Return New Object() { _
					IIf((Me.Id Is Nothing), System.DBNull.Value, CObj(Me.Id)), _
					IIf((Me.KodePickup Is Nothing), System.DBNull.Value, CObj(Me.KodePickup)), _
					IIf((Me.KodeDestinasi Is Nothing), System.DBNull.Value, CObj(Me.KodeDestinasi)), _
					IIf((Me.KodeLayanan Is Nothing), System.DBNull.Value, CObj(Me.KodeLayanan)), _
					IIf((Me.KodeCustomer Is Nothing), System.DBNull.Value, CObj(Me.KodeCustomer)), _
					IIf((Me.HargaPerKoli Is Nothing), System.DBNull.Value, CObj(Me.HargaPerKoli)), _
					IIf((Me.MaxKgPerKoli Is Nothing), System.DBNull.Value, CObj(Me.MaxKgPerKoli)), _
					IIf((Me.CB Is Nothing), System.DBNull.Value, CObj(Me.CB)), _
					IIf((Me.CO Is Nothing), System.DBNull.Value, CObj(Me.CO)), _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
