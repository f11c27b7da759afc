''' <summary>
''' Holds one record that joins a kenek confirmation with its surat jalan, trip, vehicle, kenek and
''' the creating and receiving agents, as fifteen settable properties backed by private fields. Each
''' property has a paired read-only IsNull flag that reports whether the property currently reads as
''' Nothing. RowArray reads the same properties in a fixed order and returns them as an Object
''' array, turning some missing values into DBNull.Value, the ADO.NET marker for a database null.
''' Setters can be called in any order, and RowArray reflects whatever has been set by the time it
''' is read.
''' </summary>
Public Class ViewKonfirmasiSuratJalanKenekRow

    ''' <summary>
    ''' Every field starts empty, so on a new instance each property's IsNull flag reports true. In
    ''' RowArray an unset value shows up as either Nothing or DBNull.Value, depending on its
    ''' position.
    ''' </summary>
    Private _NoKonfirmasiKenek As String = Nothing
    ''' <summary>
    ''' Dates are Nullable(Of Date), so a missing date can be told apart from a real one. When boxed
    ''' for RowArray, an empty one becomes Nothing, and the IIf there replaces it with DBNull.Value.
    ''' </summary>
    Private _TglKonfirmasiKenek As Date? = Nothing
    Private _NoSuratJalan As String = Nothing
    Private _TglSuratJalan As Date? = Nothing
    ''' <summary>
    ''' QtyPaket is a plain Integer rather than a nullable one, so it always holds a number and
    ''' starts at 0 rather than empty.
    ''' </summary>
    Private _QtyPaket As Integer = 0
    Private _Catatan As String = Nothing
    Private _DestinationPoint As String = Nothing
    Private _KodePerjalanan As String = Nothing
    Private _NoPlatKendaraan As String = Nothing
    Private _KodeKenek As String = Nothing
    Private _NamaKenek As String = Nothing
    Private _KodeAgenPembuatSJ As String = Nothing
    Private _AgenPembuatSJ As String = Nothing
    Private _KodeAgenPenerimaSJ As String = Nothing
    Private _AgenPenerimaSJ As String = Nothing

    ''' <summary>
    ''' Setters store the value unchanged with no validation, so empty or whitespace strings are
    ''' accepted and count as present.
    ''' </summary>
    Public Property NoKonfirmasiKenek As String
        Get
            Return _NoKonfirmasiKenek
        End Get
        Set(value As String)
            _NoKonfirmasiKenek = value
        End Set
    End Property
    ''' <summary>
    ''' Each IsNull flag reads through the public property rather than the field, so it matches
    ''' exactly what a caller would get. It is recomputed on every access and stores nothing.
    ''' </summary>
    Public ReadOnly Property NoKonfirmasiKenekIsNull As Boolean
        Get
            ' IIf returns Object, so True or False is boxed and converted back to Boolean on
            ' return. The result equals the Is Nothing test itself.
            Return IIf(NoKonfirmasiKenek Is Nothing, True, False)
        End Get
    End Property

    Public Property TglKonfirmasiKenek As Date?
        Get
            Return _TglKonfirmasiKenek
        End Get
        Set(value As Date?)
            _TglKonfirmasiKenek = value
        End Set
    End Property
    Public ReadOnly Property TglKonfirmasiKenekIsNull As Boolean
        Get
            ' For a Date? property, Is Nothing is true when the nullable holds no value, for
            ' example after TglKonfirmasiKenek = Nothing.
            Return IIf(TglKonfirmasiKenek Is Nothing, True, False)
        End Get
    End Property

    Public Property NoSuratJalan As String
        Get
            Return _NoSuratJalan
        End Get
        Set(value As String)
            _NoSuratJalan = value
        End Set
    End Property
    Public ReadOnly Property NoSuratJalanIsNull As Boolean
        Get
            Return IIf(NoSuratJalan Is Nothing, True, False)
        End Get
    End Property

    Public Property TglSuratJalan As Date?
        Get
            Return _TglSuratJalan
        End Get
        Set(value As Date?)
            _TglSuratJalan = value
        End Set
    End Property
    Public ReadOnly Property TglSuratJalanIsNull As Boolean
        Get
            Return IIf(TglSuratJalan Is Nothing, True, False)
        End Get
    End Property

    Public Property QtyPaket As Integer
        Get
            Return _QtyPaket
        End Get
        Set(value As Integer)
            _QtyPaket = value
        End Set
    End Property
    Public ReadOnly Property QtyPaketIsNull As Boolean
        Get
            Return IIf(CObj(QtyPaket) Is Nothing, True, False)
        End Get
    End Property

    Public Property Catatan As String
        Get
            Return _Catatan
        End Get
        Set(value As String)
            _Catatan = value
        End Set
    End Property
    Public ReadOnly Property CatatanIsNull As Boolean
        Get
            Return IIf(Catatan Is Nothing, True, False)
        End Get
    End Property

    Public Property DestinationPoint As String
        Get
            Return _DestinationPoint
        End Get
        Set(value As String)
            _DestinationPoint = value
        End Set
    End Property
    Public ReadOnly Property DestinationPointIsNull As Boolean
        Get
            Return IIf(DestinationPoint Is Nothing, True, False)
        End Get
    End Property

    Public Property KodePerjalanan As String
        Get
            Return _KodePerjalanan
        End Get
        Set(value As String)
            _KodePerjalanan = value
        End Set
    End Property
    Public ReadOnly Property KodePerjalananIsNull As Boolean
        Get
            Return IIf(KodePerjalanan Is Nothing, True, False)
        End Get
    End Property

    Public Property NoPlatKendaraan As String
        Get
            Return _NoPlatKendaraan
        End Get
        Set(value As String)
            _NoPlatKendaraan = value
        End Set
    End Property
    Public ReadOnly Property NoPlatKendaraanIsNull As Boolean
        Get
            Return IIf(NoPlatKendaraan Is Nothing, True, False)
        End Get
    End Property

    Public Property KodeKenek As String
        Get
            Return _KodeKenek
        End Get
        Set(value As String)
            _KodeKenek = value
        End Set
    End Property
    Public ReadOnly Property KodeKenekIsNull As Boolean
        Get
            Return IIf(KodeKenek Is Nothing, True, False)
        End Get
    End Property

    Public Property NamaKenek As String
        Get
            Return _NamaKenek
        End Get
        Set(value As String)
            _NamaKenek = value
        End Set
    End Property
    Public ReadOnly Property NamaKenekIsNull As Boolean
        Get
            Return IIf(NamaKenek Is Nothing, True, False)
        End Get
    End Property

    Public Property KodeAgenPembuatSJ As String
        Get
            Return _KodeAgenPembuatSJ
        End Get
        Set(value As String)
            _KodeAgenPembuatSJ = value
        End Set
    End Property
    Public ReadOnly Property KodeAgenPembuatSJIsNull As Boolean
        Get
            Return IIf(KodeAgenPembuatSJ Is Nothing, True, False)
        End Get
    End Property

    Public Property AgenPembuatSJ As String
        Get
            Return _AgenPembuatSJ
        End Get
        Set(value As String)
            _AgenPembuatSJ = value
        End Set
    End Property
    Public ReadOnly Property AgenPembuatSJIsNull As Boolean
        Get
            Return IIf(AgenPembuatSJ Is Nothing, True, False)
        End Get
    End Property

    Public Property KodeAgenPenerimaSJ As String
        Get
            Return _KodeAgenPenerimaSJ
        End Get
        Set(value As String)
            _KodeAgenPenerimaSJ = value
        End Set
    End Property
    Public ReadOnly Property KodeAgenPenerimaSJIsNull As Boolean
        Get
            Return IIf(KodeAgenPenerimaSJ Is Nothing, True, False)
        End Get
    End Property

    Public Property AgenPenerimaSJ As String
        Get
            Return _AgenPenerimaSJ
        End Get
        Set(value As String)
            _AgenPenerimaSJ = value
        End Set
    End Property
    Public ReadOnly Property AgenPenerimaSJIsNull As Boolean
        Get
            ' As with the other string flags, only Nothing counts as null here; an empty string
            ' reports false.
            Return IIf(AgenPenerimaSJ Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Builds a new fifteen-element array on every read, in property order: NoKonfirmasiKenek at
    ''' index 0 through AgenPenerimaSJ at index 14.
    ''' </summary>
    Public ReadOnly Property RowArray As Object()
        Get
            ' Only the IIf-wrapped dates, NoSuratJalan, Catatan, KodeKenek and the two agent codes
            ' become DBNull.Value when missing. NoKonfirmasiKenek, DestinationPoint,
            ' KodePerjalanan, NoPlatKendaraan, NamaKenek, AgenPembuatSJ and AgenPenerimaSJ go in
            ' unchanged, so an unset one stays Nothing. For example, with only NoSuratJalan = "X"
            ' set, index 2 is "X", index 1 is DBNull.Value, index 4 is a boxed 0 and index 6 is
            ' Nothing. IIf evaluates both branches, which here is just an extra property read.
            Return {NoKonfirmasiKenek,
                                IIf(TglKonfirmasiKenek Is Nothing, DBNull.Value, TglKonfirmasiKenek),
                                IIf(NoSuratJalan Is Nothing, DBNull.Value, NoSuratJalan),
                                IIf(TglSuratJalan Is Nothing, DBNull.Value, TglSuratJalan),
                                IIf(CObj(QtyPaket) Is Nothing, DBNull.Value, QtyPaket),
                                IIf(Catatan Is Nothing, DBNull.Value, Catatan),
                                DestinationPoint, KodePerjalanan, NoPlatKendaraan, IIf(KodeKenek Is Nothing, DBNull.Value, KodeKenek), NamaKenek,
                                IIf(KodeAgenPembuatSJ Is Nothing, DBNull.Value, KodeAgenPembuatSJ), AgenPembuatSJ,
                                IIf(KodeAgenPenerimaSJ Is Nothing, DBNull.Value, KodeAgenPenerimaSJ), AgenPenerimaSJ}
        End Get
    End Property

End Class
