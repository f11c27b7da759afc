''' <summary>
''' One row of Administration_City. Every field starts as Nothing; each IsNull property is True only while its value is Nothing.
''' </summary>
Public Class Administration_CityRow

    ''' <summary>
    ''' Each field starts as Nothing and keeps whatever its setter is given. A Nothing stored by
    ''' AssignResult for a DBNull column therefore makes the matching IsNull property True.
    ''' </summary>
    Private _KodeKota As String = Nothing
    Public Property KodeKota() As String
        Get
            Return _KodeKota
        End Get
        Set(ByVal value As String)
            _KodeKota = value
        End Set
    End Property
    Public ReadOnly Property KodeKotaIsNull() As Boolean
        Get
            ' IIf returns Object, which is converted to Boolean on return. An empty string is not
            ' Nothing, so it gives False.
            Return IIf(Me.KodeKota Is Nothing, True, False)
        End Get
    End Property

    Private _NamaKota As String = Nothing
    Public Property NamaKota() As String
        Get
            Return _NamaKota
        End Get
        Set(ByVal value As String)
            _NamaKota = value
        End Set
    End Property
    Public ReadOnly Property NamaKotaIsNull() As Boolean
        Get
            Return IIf(Me.NamaKota Is Nothing, True, False)
        End Get
    End Property

    Private _Region As String = Nothing
    Public Property Region() As String
        Get
            Return _Region
        End Get
        Set(ByVal value As String)
            _Region = value
        End Set
    End Property
    Public ReadOnly Property RegionIsNull() As Boolean
        Get
            ' Region follows the same rule: only Nothing counts as null, so a blank region still
            ' reads as present.
            Return IIf(Me.Region Is Nothing, True, False)
        End Get
    End Property

    Private _CB As String = Nothing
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

    ''' <summary>
    ''' A Nullable DateTime, so Nothing here means no value rather than a null reference. Is Nothing
    ''' in COIsNull tests HasValue.
    ''' </summary>
    Private _CO As System.Nullable(Of DateTime) = Nothing
    Public Property CO() As System.Nullable(Of DateTime)
        Get
            Return _CO
        End Get
        Set(ByVal value As System.Nullable(Of DateTime))
            _CO = value
        End Set
    End Property
    Public ReadOnly Property COIsNull() As Boolean
        Get
            Return IIf(Me.CO Is Nothing, True, False)
        End Get
    End Property

    Private _MB As String = Nothing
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

    Private _MO As System.Nullable(Of DateTime) = Nothing
    Public Property MO() As System.Nullable(Of DateTime)
        Get
            Return _MO
        End Get
        Set(ByVal value As System.Nullable(Of DateTime))
            _MO = value
        End Set
    End Property
    Public ReadOnly Property MOIsNull() As Boolean
        Get
            ' True until a date is assigned to MO. Setting MO back to Nothing clears the value
            ' again.
            Return IIf(Me.MO Is Nothing, True, False)
        End Get
    End Property

End Class
