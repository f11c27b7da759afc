'''<summary>
'''Represents strongly named DataRow class.
'''</summary>
Public Class Administration_CustomerRow
	
	Private _NoKTP As String = Nothing
	
	Private _NamaPenumpang As String = Nothing
	
	Private _NoHP As String = Nothing
	
	Private _CB As String = Nothing
	
	''' <summary>
	''' Date? fields start with no value, and COIsNull stays True until a date is set.
	''' </summary>
	Private _CO As Date? = Nothing
	
	Private _MB As String = Nothing
	
	Private _MO As Date? = Nothing
	
	Public Property NoKTP As String
		Get
			Return Me._NoKTP
		End Get
		Set
			Me._NoKTP = value
		End Set
	End Property
	
	Public ReadOnly Property NoKTPIsNull As Boolean
		Get
			' True only for Nothing; an empty string counts as set.
			Return CBool(IIf((Me.NoKTP Is Nothing), True, False))
		End Get
	End Property
	
	Public Property NamaPenumpang As String
		Get
			Return Me._NamaPenumpang
		End Get
		Set
			Me._NamaPenumpang = value
		End Set
	End Property
	
	Public ReadOnly Property NamaPenumpangIsNull As Boolean
		Get
			Return CBool(IIf((Me.NamaPenumpang Is Nothing), True, False))
		End Get
	End Property
	
	Public Property NoHP As String
		Get
			Return Me._NoHP
		End Get
		Set
			Me._NoHP = value
		End Set
	End Property
	
	Public ReadOnly Property NoHPIsNull As Boolean
		Get
			Return CBool(IIf((Me.NoHP Is Nothing), True, False))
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
	''' Returns seven values in declaration order, from NoKTP to MO. NoHP, CB and CO are placed in
	''' the array as they are, so when unset they appear as Nothing; the other four become
	''' DBNull.Value when Nothing.
	''' </summary>
	Public ReadOnly Property RowArray As Object()
		Get
			' An unset CO boxes to Nothing, not DBNull.Value, because a Date? without a value
			' boxes to a null reference.
			Return New Object() { _
					IIf((Me.NoKTP Is Nothing), System.DBNull.Value, CObj(Me.NoKTP)), _
					IIf((Me.NamaPenumpang Is Nothing), System.DBNull.Value, CObj(Me.NamaPenumpang)), _
					Me.NoHP, _
					Me.CB, _
					Me.CO, _
					IIf((Me.MB Is Nothing), System.DBNull.Value, CObj(Me.MB)), _
					IIf((Me.MO Is Nothing), System.DBNull.Value, CObj(Me.MO))}
		End Get
	End Property
	
End Class
