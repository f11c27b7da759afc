'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Administration_RuteLayanan_DestinationRow
	
	''' <summary>
	''' Fields start as Nothing, except NoUrutan. NoUrutan is a non-nullable Integer, so Nothing
	''' stores 0 there.
	''' </summary>
	Private _KodeRuteDestinasi As String = Nothing
	
	Private _KodeRute As String = Nothing
	
	Private _KodeDestinasi As String = Nothing
	
	''' <summary>
	''' Because NoUrutan is an Integer, a destination row always carries an order number, which is 0
	''' until set. The pickup row declares the same field as Integer?.
	''' </summary>
	Private _NoUrutan As Integer = Nothing
	
	Private _PotonganHarga As Decimal? = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Private _OpenAPI As String = Nothing
	
	Public Property KodeRuteDestinasi As String
		Get
			Return Me._KodeRuteDestinasi
		End Get
		Set
			Me._KodeRuteDestinasi = value
		End Set
	End Property
	
	Public ReadOnly Property KodeRuteDestinasiIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeRuteDestinasi Is Nothing), True, False))
		End Get
	End Property
	
	Public Property KodeRute As String
		Get
			Return Me._KodeRute
		End Get
		Set
			Me._KodeRute = value
		End Set
	End Property
	
	Public ReadOnly Property KodeRuteIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeRute Is Nothing), True, False))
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
	
	Public Property NoUrutan As Integer
		Get
			Return Me._NoUrutan
		End Get
		Set
			Me._NoUrutan = value
		End Set
	End Property
	
	''' <summary>
	''' CObj boxes the Integer NoUrutan, and the boxed value is never Nothing, so this property
	''' returns False on every row.
	''' </summary>
	Public ReadOnly Property NoUrutanIsNull As Boolean
		Get
			Return CBool(IIf((CObj(Me.NoUrutan) Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' PotonganHarga is a nullable Decimal, so a missing amount differs from 0 and maps to
	''' DBNull.Value in RowArray.
	''' </summary>
	Public Property PotonganHarga As Decimal?
		Get
			Return Me._PotonganHarga
		End Get
		Set
			Me._PotonganHarga = value
		End Set
	End Property
	
	Public ReadOnly Property PotonganHargaIsNull As Boolean
		Get
			Return CBool(IIf((Me.PotonganHarga Is Nothing), True, False))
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
	
	Public Property OpenAPI As String
		Get
			Return Me._OpenAPI
		End Get
		Set
			Me._OpenAPI = value
		End Set
	End Property
	
	Public ReadOnly Property OpenAPIIsNull As Boolean
		Get
			Return CBool(IIf((Me.OpenAPI Is Nothing), True, False))
		End Get
	End Property
	
	''' <summary>
	''' Returns ten elements: KodeRuteDestinasi 0, KodeRute 1, KodeDestinasi 2, NoUrutan 3,
	''' PotonganHarga 4, CB 5, CO 6, MB 7, MO 8, OpenAPI 9. Elements 0, 1, 2, 5 and 6 are placed as
	''' they are, so an unset one is Nothing rather than DBNull.Value. Element 3 is always a boxed
	''' Integer, 0 when never set. Example: PotonganHarga unset and NoUrutan 2 give element 4 as
	''' DBNull.Value and element 3 as 2.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			Return New Object() { _
					Me.KodeRuteDestinasi, _
					Me.KodeRute, _
					Me.KodeDestinasi, _
					IIf((CObj(Me.NoUrutan) Is Nothing), System.DBNull.Value, CObj(Me.NoUrutan)), _
					IIf((Me.PotonganHarga Is Nothing), System.DBNull.Value, CObj(Me.PotonganHarga)), _
					Me.CB, _
					Me.CO, _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO)), _
					IIf((Me.OpenAPI Is Nothing), System.DBNull.Value, CObj(Me.OpenAPI))}
		End Get
	End Property
	
End Class
