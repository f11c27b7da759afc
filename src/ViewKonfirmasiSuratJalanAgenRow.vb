''' <summary>
''' Carries one record of fifteen values as a mutable object: each value has a read/write property
''' and a companion read-only IsNull flag, and RowArray packs them all into an Object array for
''' consumers that work with positional rows. Nothing in the class validates or links the values to
''' each other. Callers fill the properties in any order and read RowArray afterwards, and it
''' reflects whatever is set at that moment. Every field starts as Nothing except QtyPaket, which
''' starts at 0, so a fresh instance yields a RowArray made mostly of DBNull.Value and Nothing
''' entries.
''' </summary>
Public Class ViewKonfirmasiSuratJalanAgenRow

    ''' <summary>
    ''' Strings default to Nothing, so every string IsNull flag starts out True until a value is
    ''' assigned.
    ''' </summary>
    Private _NoKonfirmasiSuratJalan As String = Nothing

    ''' <summary>
    ''' Nullable lets an absent date be told apart from any real date, and Is Nothing on it is true
    ''' when it has no value.
    ''' </summary>
    Private _TglKonfirmasi As Nullable(Of Date) = Nothing

    Private _NoSuratJalan As String = Nothing

    Private _TglSuratJalan As Nullable(Of Date) = Nothing

    ''' <summary>
    ''' A value type cannot hold Nothing, so 0 is both the starting value and an ordinary quantity.
    ''' </summary>
    Private _QtyPaket As Integer = 0

    Private _Catatan As String = Nothing

    Private _DestinationPoint As String = Nothing

    Private _KodePerjalanan As String = Nothing

    Private _NoPlatKendaraan As String = Nothing

    Private _KodeAgen As String = Nothing

    Private _NamaAgen As String = Nothing

    Private _KodeAgenPembuatSJ As String = Nothing

    Private _AgenPembuatSJ As String = Nothing

    Private _KodeAgenPenerimaSJ As String = Nothing

    Private _AgenPenerimaSJ As String = Nothing


    Public Property NoKonfirmasiSuratJalan() As String
        Get
            Return Me._NoKonfirmasiSuratJalan
        End Get
        Set(ByVal value As String)
            Me._NoKonfirmasiSuratJalan = value
        End Set
    End Property

    Public ReadOnly Property NoKonfirmasiSuratJalanIsNull() As Boolean
        Get
            ' IIf returns Object, which is converted back to Boolean on return. Only a Nothing
            ' reference counts as null here; any assigned string does not, whatever its content.
            Return IIf(Me.NoKonfirmasiSuratJalan Is Nothing, True, False)
        End Get
    End Property

    Public Property TglKonfirmasi() As Nullable(Of Date)
        Get
            Return Me._TglKonfirmasi
        End Get
        Set(ByVal value As Nullable(Of Date))
            Me._TglKonfirmasi = value
        End Set
    End Property

    Public ReadOnly Property TglKonfirmasiIsNull() As Boolean
        Get
            ' For a Nullable(Of Date), Is Nothing is true exactly when no date was ever set or
            ' Nothing was assigned.
            Return IIf(Me.TglKonfirmasi Is Nothing, True, False)
        End Get
    End Property

    Public Property NoSuratJalan() As String
        Get
            Return Me._NoSuratJalan
        End Get
        Set(ByVal value As String)
            Me._NoSuratJalan = value
        End Set
    End Property

    Public ReadOnly Property NoSuratJalanIsNull() As Boolean
        Get
            Return IIf(Me.NoSuratJalan Is Nothing, True, False)
        End Get
    End Property

    Public Property TglSuratJalan() As Nullable(Of Date)
        Get
            Return Me._TglSuratJalan
        End Get
        Set(ByVal value As Nullable(Of Date))
            Me._TglSuratJalan = value
        End Set
    End Property

    Public ReadOnly Property TglSuratJalanIsNull() As Boolean
        Get
            Return IIf(Me.TglSuratJalan Is Nothing, True, False)
        End Get
    End Property

    Public Property QtyPaket() As Integer
        Get
            Return Me._QtyPaket
        End Get
        Set(ByVal value As Integer)
            ' Any Integer is stored as given, including negative values, because the setter makes
            ' no range check.
            Me._QtyPaket = value
        End Set
    End Property

    Public ReadOnly Property QtyPaketIsNull() As Boolean
        Get
            ' Boxing an Integer always produces an object, so this flag is False for every
            ' QtyPaket, including 0.
            Return IIf(CType(Me.QtyPaket, Object) Is Nothing, True, False)
        End Get
    End Property

    Public Property Catatan() As String
        Get
            Return Me._Catatan
        End Get
        Set(ByVal value As String)
            Me._Catatan = value
        End Set
    End Property

    Public ReadOnly Property CatatanIsNull() As Boolean
        Get
            Return IIf(Me.Catatan Is Nothing, True, False)
        End Get
    End Property

    Public Property DestinationPoint() As String
        Get
            Return Me._DestinationPoint
        End Get
        Set(ByVal value As String)
            Me._DestinationPoint = value
        End Set
    End Property

    Public ReadOnly Property DestinationPointIsNull() As Boolean
        Get
            Return IIf(Me.DestinationPoint Is Nothing, True, False)
        End Get
    End Property

    Public Property KodePerjalanan() As String
        Get
            Return Me._KodePerjalanan
        End Get
        Set(ByVal value As String)
            Me._KodePerjalanan = value
        End Set
    End Property

    Public ReadOnly Property KodePerjalananIsNull() As Boolean
        Get
            Return IIf(Me.KodePerjalanan Is Nothing, True, False)
        End Get
    End Property

    Public Property NoPlatKendaraan() As String
        Get
            Return Me._NoPlatKendaraan
        End Get
        Set(ByVal value As String)
            Me._NoPlatKendaraan = value
        End Set
    End Property

    Public ReadOnly Property NoPlatKendaraanIsNull() As Boolean
        Get
            Return IIf(Me.NoPlatKendaraan Is Nothing, True, False)
        End Get
    End Property

    Public Property KodeAgen() As String
        Get
            Return Me._KodeAgen
        End Get
        Set(ByVal value As String)
            Me._KodeAgen = value
        End Set
    End Property

    Public ReadOnly Property KodeAgenIsNull() As Boolean
        Get
            Return IIf(Me.KodeAgen Is Nothing, True, False)
        End Get
    End Property

    Public Property NamaAgen() As String
        Get
            Return Me._NamaAgen
        End Get
        Set(ByVal value As String)
            Me._NamaAgen = value
        End Set
    End Property

    Public ReadOnly Property NamaAgenIsNull() As Boolean
        Get
            Return IIf(Me.NamaAgen Is Nothing, True, False)
        End Get
    End Property

    Public Property KodeAgenPembuatSJ() As String
        Get
            Return Me._KodeAgenPembuatSJ
        End Get
        Set(ByVal value As String)
            Me._KodeAgenPembuatSJ = value
        End Set
    End Property

    Public ReadOnly Property KodeAgenPembuatSJIsNull() As Boolean
        Get
            Return IIf(Me.KodeAgenPembuatSJ Is Nothing, True, False)
        End Get
    End Property

    Public Property AgenPembuatSJ() As String
        Get
            Return Me._AgenPembuatSJ
        End Get
        Set(ByVal value As String)
            Me._AgenPembuatSJ = value
        End Set
    End Property

    Public ReadOnly Property AgenPembuatSJIsNull() As Boolean
        Get
            Return IIf(Me.AgenPembuatSJ Is Nothing, True, False)
        End Get
    End Property

    Public Property KodeAgenPenerimaSJ() As String
        Get
            Return Me._KodeAgenPenerimaSJ
        End Get
        Set(ByVal value As String)
            Me._KodeAgenPenerimaSJ = value
        End Set
    End Property

    Public ReadOnly Property KodeAgenPenerimaSJIsNull() As Boolean
        Get
            Return IIf(Me.KodeAgenPenerimaSJ Is Nothing, True, False)
        End Get
    End Property

    Public Property AgenPenerimaSJ() As String
        Get
            Return Me._AgenPenerimaSJ
        End Get
        Set(ByVal value As String)
            Me._AgenPenerimaSJ = value
        End Set
    End Property

    Public ReadOnly Property AgenPenerimaSJIsNull() As Boolean
        Get
            Return IIf(Me.AgenPenerimaSJ Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' The array is rebuilt on every read, so it always shows the current property values, and
    ''' changing its elements does not change this object.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' Elements follow the field declaration order, which is the positional contract for
            ' anyone reading the array by index. Values wrapped in IIf turn Nothing into
            ' DBNull.Value, the ADO.NET marker for database nulls. NoKonfirmasiSuratJalan,
            ' DestinationPoint, KodePerjalanan, NoPlatKendaraan, NamaAgen, AgenPembuatSJ and
            ' AgenPenerimaSJ pass through unchanged, so an unset one appears as Nothing. QtyPaket
            ' always appears as its boxed integer and never as DBNull.Value. IIf evaluates both
            ' branches before choosing, and each branch here only reads or boxes a property.
            Return New Object() {Me.NoKonfirmasiSuratJalan _
            , IIf(Me.TglKonfirmasi Is Nothing, System.DBNull.Value, CType(Me.TglKonfirmasi, Object)) _
            , IIf(Me.NoSuratJalan Is Nothing, System.DBNull.Value, CType(Me.NoSuratJalan, Object)) _
            , IIf(Me.TglSuratJalan Is Nothing, System.DBNull.Value, CType(Me.TglSuratJalan, Object)) _
            , IIf(CType(Me.QtyPaket, Object) Is Nothing, System.DBNull.Value, CType(Me.QtyPaket, Object)) _
            , IIf(Me.Catatan Is Nothing, System.DBNull.Value, CType(Me.Catatan, Object)) _
            , Me.DestinationPoint _
            , Me.KodePerjalanan _
            , Me.NoPlatKendaraan _
            , IIf(Me.KodeAgen Is Nothing, System.DBNull.Value, CType(Me.KodeAgen, Object)) _
            , Me.NamaAgen _
            , IIf(Me.KodeAgenPembuatSJ Is Nothing, System.DBNull.Value, CType(Me.KodeAgenPembuatSJ, Object)) _
            , Me.AgenPembuatSJ _
            , IIf(Me.KodeAgenPenerimaSJ Is Nothing, System.DBNull.Value, CType(Me.KodeAgenPenerimaSJ, Object)) _
            , Me.AgenPenerimaSJ}
        End Get
    End Property

End Class
