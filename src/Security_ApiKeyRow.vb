''' <summary>
''' One row of Security_ApiKey. Every field starts as Nothing; each IsNull property is True only while its value is Nothing.
''' </summary>
Public Class Security_ApiKeyRow

    Private _ApiKey As String = Nothing
    Public Property ApiKey() As String
        Get
            Return _ApiKey
        End Get
        Set(ByVal value As String)
            ' Stored as given, so an empty string is a value here and ApiKeyIsNull stays False for
            ' it.
            _ApiKey = value
        End Set
    End Property
    Public ReadOnly Property ApiKeyIsNull() As Boolean
        Get
            ' IIf returns Object, which this Boolean property converts back, so the result matches
            ' ApiKey Is Nothing.
            Return IIf(Me.ApiKey Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Security_ApiKey.AssignResult fills Description from reader column 1, or leaves it Nothing
    ''' when that column is DBNull.
    ''' </summary>
    Private _Description As String = Nothing
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property
    Public ReadOnly Property DescriptionIsNull() As Boolean
        Get
            Return IIf(Me.Description Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' CB and MB are plain strings read from reader columns 2 and 4; nothing here links them to CO
    ''' or MO.
    ''' </summary>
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
    ''' CO and MO use Nullable(Of DateTime) and are filled from reader columns 3 and 5. They are
    ''' left without a value when the column is DBNull.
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
            ' For a Nullable, Is Nothing tests for no value, so a stored DateTime.MinValue still
            ' makes COIsNull False.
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
            Return IIf(Me.MO Is Nothing, True, False)
        End Get
    End Property

End Class
