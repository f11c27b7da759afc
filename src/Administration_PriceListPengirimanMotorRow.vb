'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Administration_PriceListPengirimanMotorRow
	
	''' <summary>
	''' Integer is a value type, so assigning Nothing stores 0. Id therefore always holds a number,
	''' which is 0 until it is set, unlike the nullable Id of the B2B price row.
	''' </summary>
	Private _Id As Integer = Nothing
	
	Private _KodePickup As String = Nothing
	
	Private _KodeDestinasi As String = Nothing
	
	Private _KodeProduk As String = Nothing
	
	Private _KodeLayanan As String = Nothing
	
	''' <summary>
	''' HargaPengiriman is a nullable Decimal, so an unset price has no value, is reported by
	''' HargaPengirimanIsNull, and becomes DBNull.Value in RowArray.
	''' </summary>
	Private _HargaPengiriman As Decimal? = Nothing
	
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
	
	''' <summary>
	''' CObj(Me.Id) boxes an Integer, and a boxed Integer is never Nothing, so this property returns
	''' False for every row. That includes a new row whose Id is still 0.
	''' </summary>
	Public ReadOnly Property IdIsNull As Boolean
		Get
			Return CBool(IIf((CObj(Me.Id) Is Nothing), True, False))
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
	
	''' <summary>
	''' Each remaining IsNull property returns True only while its reference or nullable field is
	''' Nothing.
	''' </summary>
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
	
	Public Property KodeProduk As String
		Get
			Return Me._KodeProduk
		End Get
		Set
			Me._KodeProduk = value
		End Set
	End Property
	
	Public ReadOnly Property KodeProdukIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeProduk Is Nothing), True, False))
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
	
	Public Property HargaPengiriman As Decimal?
		Get
			Return Me._HargaPengiriman
		End Get
		Set
			Me._HargaPengiriman = value
		End Set
	End Property
	
	Public ReadOnly Property HargaPengirimanIsNull As Boolean
		Get
			Return CBool(IIf((Me.HargaPengiriman Is Nothing), True, False))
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
	''' Returns ten elements in field order: Id 0, KodePickup 1, KodeDestinasi 2, KodeProduk 3,
	''' KodeLayanan 4, HargaPengiriman 5, CB 6, CO 7, MB 8, MO 9. Element 0 is always a boxed
	''' Integer, so it is 0 for an unset Id and never DBNull.Value. The other nine turn Nothing into
	''' DBNull.Value. Example: KodeProduk "PAKET" with HargaPengiriman unset gives element 3 as
	''' "PAKET" and element 5 as DBNull.Value.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			Return New Object() { _
					IIf((CObj(Me.Id) Is Nothing), System.DBNull.Value, CObj(Me.Id)), _
					IIf((Me.KodePickup Is Nothing), System.DBNull.Value, CObj(Me.KodePickup)), _
					IIf((Me.KodeDestinasi Is Nothing), System.DBNull.Value, CObj(Me.KodeDestinasi)), _
					IIf((Me.KodeProduk Is Nothing), System.DBNull.Value, CObj(Me.KodeProduk)), _
					IIf((Me.KodeLayanan Is Nothing), System.DBNull.Value, CObj(Me.KodeLayanan)), _
					IIf((Me.HargaPengiriman Is Nothing), System.DBNull.Value, CObj(Me.HargaPengiriman)), _
					IIf((Me.CB Is Nothing), System.DBNull.Value, CObj(Me.CB)), _
					IIf((Me.CO Is Nothing), System.DBNull.Value, CObj(Me.CO)), _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
