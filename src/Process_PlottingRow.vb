''' <summary>
''' One row of Process_Plotting. Every field starts as Nothing; each IsNull property is True only while its value is Nothing.
''' </summary>
Public Class Process_PlottingRow

    ''' <summary>
    ''' Process_Plotting.AssignResult fills this from column 0 without a DBNull check, so a row it
    ''' loads has a key, while a row built in code may not.
    ''' </summary>
    Private _KodePlotting As String = Nothing
    Public Property KodePlotting() As String
        Get
            Return _KodePlotting
        End Get
        Set(ByVal value As String)
            _KodePlotting = value
        End Set
    End Property
    Public ReadOnly Property KodePlottingIsNull() As Boolean
        Get
            ' IIf returns Object, which is converted to Boolean on return, so the result matches
            ' KodePlotting Is Nothing.
            Return IIf(Me.KodePlotting Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Process_Plotting.AssignResult sets this and each later field to Nothing when its column is
    ''' NULL, so these IsNull properties mirror NULLs in the table.
    ''' </summary>
    Private _KodeAgen As String = Nothing
    Public Property KodeAgen() As String
        Get
            Return _KodeAgen
        End Get
        Set(ByVal value As String)
            _KodeAgen = value
        End Set
    End Property
    Public ReadOnly Property KodeAgenIsNull() As Boolean
        Get
            Return IIf(Me.KodeAgen Is Nothing, True, False)
        End Get
    End Property

    Private _KodeJadwal As String = Nothing
    Public Property KodeJadwal() As String
        Get
            Return _KodeJadwal
        End Get
        Set(ByVal value As String)
            _KodeJadwal = value
        End Set
    End Property
    Public ReadOnly Property KodeJadwalIsNull() As Boolean
        Get
            Return IIf(Me.KodeJadwal Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' For Nullable(Of DateTime), Is Nothing is True when no value is held, so TanggalMulaiIsNull
    ''' is True for a NULL column as well as for a row never filled.
    ''' </summary>
    Private _TanggalMulai As System.Nullable(Of DateTime) = Nothing
    Public Property TanggalMulai() As System.Nullable(Of DateTime)
        Get
            Return _TanggalMulai
        End Get
        Set(ByVal value As System.Nullable(Of DateTime))
            _TanggalMulai = value
        End Set
    End Property
    Public ReadOnly Property TanggalMulaiIsNull() As Boolean
        Get
            Return IIf(Me.TanggalMulai Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' TanggalBerakhir is set independently of TanggalMulai, and nothing here compares the two.
    ''' </summary>
    Private _TanggalBerakhir As System.Nullable(Of DateTime) = Nothing
    Public Property TanggalBerakhir() As System.Nullable(Of DateTime)
        Get
            Return _TanggalBerakhir
        End Get
        Set(ByVal value As System.Nullable(Of DateTime))
            _TanggalBerakhir = value
        End Set
    End Property
    Public ReadOnly Property TanggalBerakhirIsNull() As Boolean
        Get
            Return IIf(Me.TanggalBerakhir Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Setters store whatever they receive. An empty string counts as a value, so CBIsNull stays
    ''' False for it.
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

    ''' <summary>
    ''' CO and MO hold dates while CB and MB hold strings, matching positions 6, 8 and 5, 7 of the
    ''' SELECT in Process_Plotting.
    ''' </summary>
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
