'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Administration_StatusRow
	
	''' <summary>
	''' All six fields start as Nothing. CO and MO are nullable Dates, so they have no value until
	''' set.
	''' </summary>
	Private _KodeStatus As String = Nothing
	
	Private _NamaStatus As String = Nothing
	
	Private _CB As String = Nothing
	
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Public Property KodeStatus As String
		Get
			Return Me._KodeStatus
		End Get
		Set
			Me._KodeStatus = value
		End Set
	End Property
	
	''' <summary>
	''' Equivalent to KodeStatus Is Nothing. Each IsNull property below tests its own field the same
	''' way.
	''' </summary>
	Public ReadOnly Property KodeStatusIsNull As Boolean
		Get
			Return CBool(IIf((Me.KodeStatus Is Nothing), True, False))
		End Get
	End Property
	
	Public Property NamaStatus As String
		Get
			Return Me._NamaStatus
		End Get
		Set
			Me._NamaStatus = value
		End Set
	End Property
	
	Public ReadOnly Property NamaStatusIsNull As Boolean
		Get
			Return CBool(IIf((Me.NamaStatus Is Nothing), True, False))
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
	''' Returns six elements: KodeStatus 0, NamaStatus 1, CB 2, CO 3, MB 4, MO 5. KodeStatus is
	''' placed as it is, so an unset code stays Nothing. The other five become DBNull.Value when
	''' missing. Example: KodeStatus "01" with NamaStatus unset gives "01" at index 0 and
	''' DBNull.Value at index 1.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			Return New Object() { _
					Me.KodeStatus, _
					IIf((Me.NamaStatus Is Nothing), System.DBNull.Value, CObj(Me.NamaStatus)), _
					IIf((Me.CB Is Nothing), System.DBNull.Value, CObj(Me.CB)), _
					IIf((Me.CO Is Nothing), System.DBNull.Value, CObj(Me.CO)), _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
