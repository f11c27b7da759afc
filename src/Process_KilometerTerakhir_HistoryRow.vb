''' <summary>
''' Holds one row of values: an id, two code strings, two kilometer integers, a CB string and an
''' optional CO date, each with a plain getter and setter plus an IsNull check. RowArray lays these
''' values out as an Object array in a fixed order. Setters do no validation, so any value,
''' including empty strings or negative numbers, is stored as given. Integer fields start at 0, and
''' the string and date fields start as Nothing.
''' </summary>
Public Class Process_KilometerTerakhir_HistoryRow
    Private _Id As Integer = 0
    Private _KodeDriver As String = Nothing
    Private _KodeBus As String = Nothing
    Private _KilometerInput As Integer = 0
    Private _KilometerTerakhir As Integer = 0
    Private _CB As String = Nothing
    Private _CO As Date? = Nothing

    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Integer)
            Me._Id = value
        End Set
    End Property


    ''' <summary>
    ''' Boxing an Integer always produces an object, so this returns False for every Id, including
    ''' the default 0; the IsNull checks on the other Integer fields behave the same way.
    ''' </summary>
    Public ReadOnly Property IdIsNull() As Boolean
        Get
            Return IIf(CType(Me.Id, Object) Is Nothing, True, False)
        End Get
    End Property

    Public Property KodeDriver() As String
        Get
            Return Me._KodeDriver
        End Get
        Set(ByVal value As String)
            Me._KodeDriver = value
        End Set
    End Property


    Public ReadOnly Property KodeDriverIsNull() As Boolean
        Get
            Return IIf(Me.KodeDriver Is Nothing, True, False)
        End Get
    End Property

    Public Property KodeBus() As String
        Get
            Return Me._KodeBus
        End Get
        Set(ByVal value As String)
            Me._KodeBus = value
        End Set
    End Property


    Public ReadOnly Property KodeBusIsNull() As Boolean
        Get
            Return IIf(Me.KodeBus Is Nothing, True, False)
        End Get
    End Property

    Public Property KilometerInput() As Integer
        Get
            Return Me._KilometerInput
        End Get
        Set(ByVal value As Integer)
            Me._KilometerInput = value
        End Set
    End Property


    Public ReadOnly Property KilometerInputIsNull() As Boolean
        Get
            Return IIf(CType(Me.KilometerInput, Object) Is Nothing, True, False)
        End Get
    End Property

    Public Property KilometerTerakhir() As Integer
        Get
            Return Me._KilometerTerakhir
        End Get
        Set(ByVal value As Integer)
            Me._KilometerTerakhir = value
        End Set
    End Property


    Public ReadOnly Property KilometerTerakhirIsNull() As Boolean
        Get
            Return IIf(CType(Me.KilometerTerakhir, Object) Is Nothing, True, False)
        End Get
    End Property

    Public Property CB() As String
        Get
            Return Me._CB
        End Get
        Set(ByVal value As String)
            Me._CB = value
        End Set
    End Property


    Public ReadOnly Property CBIsNull() As Boolean
        Get
            Return IIf(Me.CB Is Nothing, True, False)
        End Get
    End Property

    Public Property CO() As Date?
        Get
            Return Me._CO
        End Get
        Set(ByVal value As Date?)
            Me._CO = value
        End Set
    End Property


    Public ReadOnly Property COIsNull() As Boolean
        Get
            ' A Date? with no value boxes to Nothing, so this is True until CO is given a date,
            ' and again after it is set back to Nothing.
            Return IIf(Me.CO Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' The order is a leading slot that is always Nothing, then KodeDriver, KodeBus,
    ''' KilometerInput, KilometerTerakhir, CB and CO; Id itself is never placed in the array.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' As in KilometerInputIsNull, the boxed Integer is never Nothing, so the
            ' KilometerInput slot always holds the number (for example 0), never DBNull.Value; an
            ' unset CO enters the array as Nothing rather than DBNull.Value.
            Return {
                Nothing,
                Me.KodeDriver,
                Me.KodeBus,
                IIf(CType(Me.KilometerInput, Object) Is Nothing, DBNull.Value, CType(Me.KilometerInput, Object)),
                Me.KilometerTerakhir,
                Me.CB,
                Me.CO}
        End Get
    End Property
End Class
