''' <summary>
''' Holds one row of report values in settable properties. Each property is backed by a private
''' field that starts as Nothing and has a read-only companion that reports whether the property is
''' currently Nothing. RowArray reads the properties, not the fields, and flattens them into a
''' 17-element Object array in a fixed order. It swaps Nothing for DBNull.Value on most entries and
''' passes six entries through unchanged. The array is rebuilt on each read, so callers set
''' properties first, and later changes appear on the next read.
''' </summary>
Public Class Process_DriverReportRow
    ''' <summary>
    ''' Every backing field starts as Nothing, so on a fresh instance each IsNull property returns
    ''' True and every RowArray position holds Nothing or DBNull.Value.
    ''' </summary>
    Private _KodeLaporan As String = Nothing
    ''' <summary>
    ''' Nullable so that an unset date stays distinguishable from a real one, since a plain Date
    ''' cannot be Nothing-tested with Is.
    ''' </summary>
    Private _TanggalLaporan As Date? = Nothing
    Private _KodeKaryawan As String = Nothing
    Private _KodePerjalanan As String = Nothing
    Private _UraianLaporan As String = Nothing
    Private _Lintang As String = Nothing
    Private _Bujur As String = Nothing
    Private _AlamatByGps As String = Nothing
    Private _StatusLaporan As String = Nothing
    Private _Teratasi As String = Nothing
    Private _TipeMasalah As String = Nothing
    Private _Image1 As String = Nothing
    Private _Image2 As String = Nothing
    Private _CB As String = Nothing
    Private _CO As Date? = Nothing
    Private _MB As String = Nothing
    Private _MO As Date? = Nothing

    ''' <summary>
    ''' Setters store the value exactly as given, with no trimming or validation, and the same holds
    ''' for every property below.
    ''' </summary>
    Public Property KodeLaporan() As String
        Get
            Return _KodeLaporan
        End Get
        Set(ByVal Value As String)
            _KodeLaporan = Value
        End Set
    End Property
    ''' <summary>
    ''' IIf returns Object, so the True/False result is converted back to Boolean on return. Only
    ''' Nothing counts as null here, so an empty string gives False.
    ''' </summary>
    Public ReadOnly Property KodeLaporanIsNull() As Boolean
        Get
            Return IIf(Me.KodeLaporan Is Nothing, True, False)
        End Get
    End Property
    Public Property TanggalLaporan() As Date?
        Get
            Return _TanggalLaporan
        End Get
        Set(ByVal Value As Date?)
            _TanggalLaporan = Value
        End Set
    End Property
    ''' <summary>
    ''' For a Date?, Is Nothing is True exactly when the value has no HasValue, so this check,
    ''' COIsNull and MOIsNull follow the same rule as the string checks.
    ''' </summary>
    Public ReadOnly Property TanggalLaporanIsNull() As Boolean
        Get
            Return IIf(Me.TanggalLaporan Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeKaryawan() As String
        Get
            Return _KodeKaryawan
        End Get
        Set(ByVal Value As String)
            _KodeKaryawan = Value
        End Set
    End Property
    Public ReadOnly Property KodeKaryawanIsNull() As Boolean
        Get
            Return IIf(Me.KodeKaryawan Is Nothing, True, False)
        End Get
    End Property
    Public Property KodePerjalanan() As String
        Get
            Return _KodePerjalanan
        End Get
        Set(ByVal Value As String)
            _KodePerjalanan = Value
        End Set
    End Property
    Public ReadOnly Property KodePerjalananIsNull() As Boolean
        Get
            Return IIf(Me.KodePerjalanan Is Nothing, True, False)
        End Get
    End Property
    Public Property UraianLaporan() As String
        Get
            Return _UraianLaporan
        End Get
        Set(ByVal Value As String)
            _UraianLaporan = Value
        End Set
    End Property
    Public ReadOnly Property UraianLaporanIsNull() As Boolean
        Get
            Return IIf(Me.UraianLaporan Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Lintang and Bujur are kept as strings, so no numeric parsing or range check happens here,
    ''' and any text, including empty text, is stored and passed on by RowArray.
    ''' </summary>
    Public Property Lintang() As String
        Get
            Return _Lintang
        End Get
        Set(ByVal Value As String)
            _Lintang = Value
        End Set
    End Property
    Public ReadOnly Property LintangIsNull() As Boolean
        Get
            Return IIf(Me.Lintang Is Nothing, True, False)
        End Get
    End Property
    Public Property Bujur() As String
        Get
            Return _Bujur
        End Get
        Set(ByVal Value As String)
            _Bujur = Value
        End Set
    End Property
    Public ReadOnly Property BujurIsNull() As Boolean
        Get
            Return IIf(Me.Bujur Is Nothing, True, False)
        End Get
    End Property
    Public Property AlamatByGps() As String
        Get
            Return _AlamatByGps
        End Get
        Set(ByVal Value As String)
            _AlamatByGps = Value
        End Set
    End Property
    Public ReadOnly Property AlamatByGpsIsNull() As Boolean
        Get
            Return IIf(Me.AlamatByGps Is Nothing, True, False)
        End Get
    End Property
    Public Property StatusLaporan() As String
        Get
            Return _StatusLaporan
        End Get
        Set(ByVal Value As String)
            _StatusLaporan = Value
        End Set
    End Property
    Public ReadOnly Property StatusLaporanIsNull() As Boolean
        Get
            Return IIf(Me.StatusLaporan Is Nothing, True, False)
        End Get
    End Property
    Public Property Teratasi() As String
        Get
            Return _Teratasi
        End Get
        Set(ByVal Value As String)
            _Teratasi = Value
        End Set
    End Property
    Public ReadOnly Property TeratasiIsNull() As Boolean
        Get
            Return IIf(Me.Teratasi Is Nothing, True, False)
        End Get
    End Property
    Public Property TipeMasalah() As String
        Get
            Return _TipeMasalah
        End Get
        Set(ByVal Value As String)
            _TipeMasalah = Value
        End Set
    End Property
    Public ReadOnly Property TipeMasalahIsNull() As Boolean
        Get
            Return IIf(Me.TipeMasalah Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Image1 and Image2 hold strings only, and RowArray maps an unset one to DBNull.Value.
    ''' </summary>
    Public Property Image1() As String
        Get
            Return _Image1
        End Get
        Set(ByVal Value As String)
            _Image1 = Value
        End Set
    End Property
    Public ReadOnly Property Image1IsNull() As Boolean
        Get
            Return IIf(Me.Image1 Is Nothing, True, False)
        End Get
    End Property
    Public Property Image2() As String
        Get
            Return _Image2
        End Get
        Set(ByVal Value As String)
            _Image2 = Value
        End Set
    End Property
    Public ReadOnly Property Image2IsNull() As Boolean
        Get
            Return IIf(Me.Image2 Is Nothing, True, False)
        End Get
    End Property
    Public Property CB() As String
        Get
            Return _CB
        End Get
        Set(ByVal Value As String)
            _CB = Value
        End Set
    End Property
    Public ReadOnly Property CBIsNull() As Boolean
        Get
            Return IIf(Me.CB Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' CO is Date? like MO, but RowArray passes CO through without DBNull substitution while MO
    ''' gets it.
    ''' </summary>
    Public Property CO() As Date?
        Get
            Return _CO
        End Get
        Set(ByVal Value As Date?)
            _CO = Value
        End Set
    End Property
    Public ReadOnly Property COIsNull() As Boolean
        Get
            Return IIf(Me.CO Is Nothing, True, False)
        End Get
    End Property
    Public Property MB() As String
        Get
            Return _MB
        End Get
        Set(ByVal Value As String)
            _MB = Value
        End Set
    End Property
    Public ReadOnly Property MBIsNull() As Boolean
        Get
            Return IIf(Me.MB Is Nothing, True, False)
        End Get
    End Property
    Public Property MO() As Date?
        Get
            Return _MO
        End Get
        Set(ByVal Value As Date?)
            _MO = Value
        End Set
    End Property
    Public ReadOnly Property MOIsNull() As Boolean
        Get
            Return IIf(Me.MO Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Index positions are fixed by this list (0 KodeLaporan through 16 MO), so reordering or
    ''' inserting an entry shifts every later position. Entries wrapped in IIf turn Nothing into
    ''' DBNull.Value. KodeLaporan, TanggalLaporan, KodeKaryawan, UraianLaporan, CB and CO are not
    ''' wrapped, so an unset one stays Nothing.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' Suppose KodePerjalanan is unset and Lintang is an empty string: index 3 is
            ' DBNull.Value while index 5 is the empty string, since only Nothing is replaced. An
            ' unset MO becomes DBNull.Value at index 16, whereas an unset CO at index 14 boxes to
            ' Nothing. IIf evaluates both branches on every read, which costs nothing extra here
            ' because each branch is only a property read.
            Return New Object() {KodeLaporan, TanggalLaporan, KodeKaryawan, IIf(KodePerjalanan Is Nothing, DBNull.Value, KodePerjalanan), UraianLaporan, IIf(Lintang Is Nothing, DBNull.Value, Lintang), IIf(Bujur Is Nothing, DBNull.Value, Bujur), IIf(AlamatByGps Is Nothing, DBNull.Value, AlamatByGps), IIf(StatusLaporan Is Nothing, DBNull.Value, StatusLaporan), IIf(Teratasi Is Nothing, DBNull.Value, Teratasi), IIf(TipeMasalah Is Nothing, DBNull.Value, TipeMasalah), IIf(Image1 Is Nothing, DBNull.Value, Image1), IIf(Image2 Is Nothing, DBNull.Value, Image2), CB, CO, IIf(MB Is Nothing, DBNull.Value, MB), IIf(MO Is Nothing, DBNull.Value, MO)}
        End Get
    End Property
End Class
