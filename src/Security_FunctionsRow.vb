''' <summary>
''' Holds one record as eight fields (six strings and two nullable DateTime values), each with a
''' plain property and a read-only flag that is True while the value is Nothing. RowArray packs the
''' values into an object array in declaration order and swaps Nothing for DBNull.Value in some
''' positions, so the array can stand for a row with database nulls.
''' </summary>
Public Class Security_FunctionsRow
    ''' <summary>
    ''' Every field starts as Nothing, so on a new instance every IsNull flag reads True.
    ''' </summary>
    Private _FunctionId As String = Nothing
    Private _Description As String = Nothing
    Private _ParentFunctionId As String = Nothing
    Private _Active As String = Nothing
    Private _CB As String = Nothing
    Private _CO As Nullable(Of DateTime) = Nothing
    Private _MB As String = Nothing
    Private _MO As Nullable(Of DateTime) = Nothing
    Public Property FunctionId As String
        Get
            Return _FunctionId
        End Get
        Set(value As String)
            _FunctionId = value
        End Set
    End Property
    Public ReadOnly Property FunctionIdIsNull As Boolean
        Get
            ' IIf evaluates both branches and returns Object, which is converted back to Boolean;
            ' the result equals FunctionId Is Nothing.
            Return IIf((FunctionId Is Nothing), True, False)
        End Get
    End Property
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property
    Public ReadOnly Property DescriptionIsNull As Boolean
        Get
            Return IIf((Description Is Nothing), True, False)
        End Get
    End Property
    Public Property ParentFunctionId As String
        Get
            Return _ParentFunctionId
        End Get
        Set(value As String)
            _ParentFunctionId = value
        End Set
    End Property
    Public ReadOnly Property ParentFunctionIdIsNull As Boolean
        Get
            Return IIf((ParentFunctionId Is Nothing), True, False)
        End Get
    End Property
    Public Property Active As String
        Get
            Return _Active
        End Get
        Set(value As String)
            _Active = value
        End Set
    End Property
    Public ReadOnly Property ActiveIsNull As Boolean
        Get
            Return IIf((Active Is Nothing), True, False)
        End Get
    End Property
    Public Property CB As String
        Get
            Return _CB
        End Get
        Set(value As String)
            _CB = value
        End Set
    End Property
    Public ReadOnly Property CBIsNull As Boolean
        Get
            Return IIf((CB Is Nothing), True, False)
        End Get
    End Property
    Public Property CO As Nullable(Of DateTime)
        Get
            Return _CO
        End Get
        Set(value As Nullable(Of DateTime))
            _CO = value
        End Set
    End Property
    Public ReadOnly Property COIsNull As Boolean
        Get
            ' For a Nullable(Of DateTime), Is Nothing is True exactly when HasValue is False, so a
            ' stored DateTime.MinValue still reads False.
            Return IIf((CO Is Nothing), True, False)
        End Get
    End Property
    Public Property MB As String
        Get
            Return _MB
        End Get
        Set(value As String)
            _MB = value
        End Set
    End Property
    Public ReadOnly Property MBIsNull As Boolean
        Get
            Return IIf((MB Is Nothing), True, False)
        End Get
    End Property
    Public Property MO As Nullable(Of DateTime)
        Get
            Return _MO
        End Get
        Set(value As Nullable(Of DateTime))
            _MO = value
        End Set
    End Property
    Public ReadOnly Property MOIsNull As Boolean
        Get
            Return IIf((MO Is Nothing), True, False)
        End Get
    End Property
    Public ReadOnly Property RowArray As Object()
        Get
            ' Positions are fixed: 0 FunctionId, 1 Description, 2 ParentFunctionId, 3 Active, 4
            ' CB, 5 CO, 6 MB, 7 MO. Only Description, ParentFunctionId, MB and MO are mapped to
            ' DBNull.Value; an unset FunctionId, Active, CB or CO goes in as Nothing.
            Return {FunctionId, IIf((Description Is Nothing), DBNull.Value, Description), IIf((ParentFunctionId Is Nothing), DBNull.Value, ParentFunctionId), Active, CB, CO, IIf((MB Is Nothing), DBNull.Value, MB), IIf((MO Is Nothing), DBNull.Value, MO)}
        End Get
    End Property
End Class
