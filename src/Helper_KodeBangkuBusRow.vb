''' <summary>
''' Holds a pair of string codes, both Nothing after construction, with flags that report which are
''' unset, and packs them into a two-element object array for row-style use.
''' </summary>
Public Class Helper_KodeBangkuBusRow
    Public Sub New()
        _KodeTipeBus = Nothing
        _KodeBangku = Nothing
    End Sub

    Private _KodeTipeBus As String
    Public Property KodeTipeBus() As String
        Get
            Return _KodeTipeBus
        End Get
        Set(ByVal value As String)
            _KodeTipeBus = value
        End Set
    End Property

    ''' <summary>
    ''' Tests only for Nothing, so an empty string counts as set.
    ''' </summary>
    Public ReadOnly Property KodeTipeBusIsNull() As Boolean
        Get
            Return IIf(KodeTipeBus Is Nothing, True, False)
        End Get
    End Property

    Private _KodeBangku As String
    Public Property KodeBangku() As String
        Get
            Return _KodeBangku
        End Get
        Set(ByVal value As String)
            _KodeBangku = value
        End Set
    End Property

    Public ReadOnly Property KodeBangkuIsNull() As Boolean
        Get
            Return IIf(KodeBangku Is Nothing, True, False)
        End Get
    End Property

    Public ReadOnly Property RowArray() As Object()
        Get
            ' Element 0 is the type code and element 1 the seat code; only the seat code is turned
            ' into DBNull.Value when Nothing.
            Return New Object() {KodeTipeBus, IIf(KodeBangku Is Nothing, DBNull.Value, KodeBangku)}
        End Get
    End Property

End Class
