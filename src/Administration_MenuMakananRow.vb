''' <summary>
''' Holds one menu record as plain settable properties, each paired with a read-only check that
''' reports whether the value is unset. RowArray packs the values into a ten-element object array in
''' field order, converting most unset values to DBNull.Value. Nothing else in the class reads or
''' writes the fields beyond their own properties.
''' </summary>
Public Class Administration_MenuMakananRow

    ''' <summary>
    ''' Starts at 0 rather than Nothing because Integer is a value type; it is the one field that
    ''' RowArray does not include.
    ''' </summary>
    Private _KodeMenuId As Integer = 0

    ''' <summary>
    ''' Every String field starts as Nothing, which its IsNull check and RowArray both treat as the
    ''' unset state.
    ''' </summary>
    Private _KodeRestoran As String = Nothing

    Private _KodeTipeBus As String = Nothing

    Private _JudulMenu As String = Nothing

    Private _DetailMenu As String = Nothing

    Private _Status As String = Nothing

    Private _CB As String = Nothing

    ''' <summary>
    ''' A Nullable Date, so an unassigned value stays distinct from every real date; "Is Nothing" on
    ''' it tests for the absence of a value.
    ''' </summary>
    Private _CO As System.Nullable(Of Date) = Nothing

    Private _MB As String = Nothing

    Private _MO As System.Nullable(Of Date) = Nothing


    Public Property KodeMenuId() As Integer
        Get
            Return _KodeMenuId
        End Get
        Set(ByVal value As Integer)
            _KodeMenuId = value
        End Set
    End Property

    Public ReadOnly Property KodeMenuIdIsNull() As Boolean
        Get
            Return IIf(CObj(Me.KodeMenuId) Is Nothing, True, False)
        End Get
    End Property

    Public Property KodeRestoran() As String
        Get
            Return _KodeRestoran
        End Get
        Set(ByVal value As String)
            _KodeRestoran = value
        End Set
    End Property

    Public ReadOnly Property KodeRestoranIsNull() As Boolean
        Get
            ' IIf returns Object, which is converted back to Boolean here; the branches are
            ' constants, so IIf evaluating both costs nothing and gives the same result as the
            ' comparison alone.
            Return IIf(Me.KodeRestoran Is Nothing, True, False)
        End Get
    End Property

    Public Property KodeTipeBus() As String
        Get
            Return _KodeTipeBus
        End Get
        Set(ByVal value As String)
            _KodeTipeBus = value
        End Set
    End Property

    Public ReadOnly Property KodeTipeBusIsNull() As Boolean
        Get
            Return IIf(Me.KodeTipeBus Is Nothing, True, False)
        End Get
    End Property

    Public Property JudulMenu() As String
        Get
            Return _JudulMenu
        End Get
        Set(ByVal value As String)
            _JudulMenu = value
        End Set
    End Property

    Public ReadOnly Property JudulMenuIsNull() As Boolean
        Get
            Return IIf(Me.JudulMenu Is Nothing, True, False)
        End Get
    End Property

    Public Property DetailMenu() As String
        Get
            Return _DetailMenu
        End Get
        Set(ByVal value As String)
            _DetailMenu = value
        End Set
    End Property

    Public ReadOnly Property DetailMenuIsNull() As Boolean
        Get
            Return IIf(Me.DetailMenu Is Nothing, True, False)
        End Get
    End Property

    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(ByVal value As String)
            _Status = value
        End Set
    End Property

    Public ReadOnly Property StatusIsNull() As Boolean
        Get
            Return IIf(Me.Status Is Nothing, True, False)
        End Get
    End Property

    Public Property CB() As String
        Get
            Return _CB
        End Get
        Set(ByVal value As String)
            _CB = value
        End Set
    End Property

    Public ReadOnly Property CBIsNull() As Boolean
        Get
            Return IIf(Me.CB Is Nothing, True, False)
        End Get
    End Property

    Public Property CO() As System.Nullable(Of Date)
        Get
            Return _CO
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            _CO = value
        End Set
    End Property

    Public ReadOnly Property COIsNull() As Boolean
        Get
            ' For a Nullable(Of Date), "Is Nothing" is true exactly when no date is held, so
            ' assigning Nothing through CO makes this True again.
            Return IIf(Me.CO Is Nothing, True, False)
        End Get
    End Property

    Public Property MB() As String
        Get
            Return _MB
        End Get
        Set(ByVal value As String)
            _MB = value
        End Set
    End Property

    Public ReadOnly Property MBIsNull() As Boolean
        Get
            Return IIf(Me.MB Is Nothing, True, False)
        End Get
    End Property

    Public Property MO() As System.Nullable(Of Date)
        Get
            Return _MO
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            _MO = value
        End Set
    End Property

    Public ReadOnly Property MOIsNull() As Boolean
        Get
            Return IIf(Me.MO Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index 0 is always Nothing and KodeMenuId is not included, so the remaining nine slots follow
    ''' the field order from KodeRestoran to MO; any caller reading by position depends on this
    ''' order.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' Each IIf replaces a missing value with DBNull.Value. For example, JudulMenu =
            ' Nothing puts DBNull.Value at index 3, while MO set to a date puts that boxed date at
            ' index 9. CB and CO are placed without this replacement.
            Return New Object() {Nothing, _
                    IIf(Me.KodeRestoran Is Nothing, DBNull.Value, Me.KodeRestoran), _
                    IIf(Me.KodeTipeBus Is Nothing, DBNull.Value, Me.KodeTipeBus), _
                    IIf(Me.JudulMenu Is Nothing, DBNull.Value, Me.JudulMenu), _
                    IIf(Me.DetailMenu Is Nothing, DBNull.Value, Me.DetailMenu), _
                    IIf(Me.Status Is Nothing, DBNull.Value, Me.Status), _
                    Me.CB, _
                    Me.CO, _
                    IIf(Me.MB Is Nothing, DBNull.Value, Me.MB), _
                    IIf(Me.MO Is Nothing, DBNull.Value, Me.MO)}
        End Get
    End Property

End Class
