''' <summary>
''' Holds one flat record of seventeen values, each kept in a private field and exposed through a
''' read/write property with no validation, plus a read-only IsNull companion that reports whether
''' the value is Nothing. Callers fill the properties in any order and then read RowArray, which
''' packs every value into an object array in the declared field order. For eight of the values
''' RowArray swaps Nothing for DBNull.Value, so the array can feed a data table or parameter list
''' that expects database nulls; the rest pass through unchanged.
''' </summary>
Public Class ViewSuratJalanRow

    ''' <summary>
    ''' Every string field starts as Nothing, so until its setter runs the matching IsNull property
    ''' returns True and RowArray emits either Nothing or DBNull.Value, depending on the column.
    ''' </summary>
    Private _NoSuratJalan As String = Nothing
    ''' <summary>
    ''' Date fields are Nullable so an unset date stays distinct from a real one; an empty Nullable
    ''' compares as Nothing both in the IsNull checks and in RowArray.
    ''' </summary>
    Private _TglSuratJalan As Nullable(Of Date) = Nothing
    Private _DestinationPoint As String = Nothing
    Private _KodePerjalanan As String = Nothing
    Private _WaktuKeberangkatan As Nullable(Of Date) = Nothing
    Private _TipeBus As String = Nothing
    Private _NoPlatKendaraan As String = Nothing
    Private _CatatanJadwal As String = Nothing
    Private _KodeAgenPembuat As String = Nothing
    Private _AgenPembuat As String = Nothing
    Private _KodeAgenPenerima As String = Nothing
    Private _AgenPenerima As String = Nothing
    Private _CatatanSuratJalan As String = Nothing
    Private _StatusKonfirmasi As String = Nothing
    ''' <summary>
    ''' Being a plain Integer, this count can never be Nothing; an unset count stays 0 and appears
    ''' in RowArray as 0 rather than DBNull.Value.
    ''' </summary>
    Private _JumlahSTT As Integer = 0
    Private _NoKonfirmasiKenek As String = Nothing
    Private _NoKonfirmasiSuratJalan As String = Nothing

    ''' <summary>
    ''' The setter stores whatever it receives, including Nothing or an empty string; only Nothing
    ''' counts as null for NoSuratJalanIsNull, while an empty string reports False.
    ''' </summary>
    Public Property NoSuratJalan() As String
        Get
            Return _NoSuratJalan
        End Get
        Set(ByVal value As String)
            _NoSuratJalan = value
        End Set
    End Property


    Public ReadOnly Property NoSuratJalanIsNull() As Boolean
        Get
            ' IIf returns Object, which is converted back to Boolean on return; the comparison
            ' alone already yields the same True or False.
            Return IIf(NoSuratJalan Is Nothing, True, False)
        End Get
    End Property


    Public Property TglSuratJalan() As Nullable(Of Date)
        Get
            Return _TglSuratJalan
        End Get
        Set(ByVal value As Nullable(Of Date))
            _TglSuratJalan = value
        End Set
    End Property


    Public ReadOnly Property TglSuratJalanIsNull() As Boolean
        Get
            ' Is Nothing on a Nullable(Of Date) is True exactly when it holds no value, so any
            ' assigned date, even the default Date value, reports False.
            Return IIf(TglSuratJalan Is Nothing, True, False)
        End Get
    End Property


    Public Property DestinationPoint() As String
        Get
            Return _DestinationPoint
        End Get
        Set(ByVal value As String)
            _DestinationPoint = value
        End Set
    End Property


    Public ReadOnly Property DestinationPointIsNull() As Boolean
        Get
            Return IIf(DestinationPoint Is Nothing, True, False)
        End Get
    End Property


    Public Property KodePerjalanan() As String
        Get
            Return _KodePerjalanan
        End Get
        Set(ByVal value As String)
            _KodePerjalanan = value
        End Set
    End Property


    Public ReadOnly Property KodePerjalananIsNull() As Boolean
        Get
            Return IIf(KodePerjalanan Is Nothing, True, False)
        End Get
    End Property


    Public Property WaktuKeberangkatan() As Nullable(Of Date)
        Get
            Return _WaktuKeberangkatan
        End Get
        Set(ByVal value As Nullable(Of Date))
            _WaktuKeberangkatan = value
        End Set
    End Property


    Public ReadOnly Property WaktuKeberangkatanIsNull() As Boolean
        Get
            Return IIf(WaktuKeberangkatan Is Nothing, True, False)
        End Get
    End Property


    Public Property TipeBus() As String
        Get
            Return _TipeBus
        End Get
        Set(ByVal value As String)
            _TipeBus = value
        End Set
    End Property


    Public ReadOnly Property TipeBusIsNull() As Boolean
        Get
            Return IIf(TipeBus Is Nothing, True, False)
        End Get
    End Property


    Public Property NoPlatKendaraan() As String
        Get
            Return _NoPlatKendaraan
        End Get
        Set(ByVal value As String)
            _NoPlatKendaraan = value
        End Set
    End Property


    Public ReadOnly Property NoPlatKendaraanIsNull() As Boolean
        Get
            Return IIf(NoPlatKendaraan Is Nothing, True, False)
        End Get
    End Property


    Public Property CatatanJadwal() As String
        Get
            Return _CatatanJadwal
        End Get
        Set(ByVal value As String)
            _CatatanJadwal = value
        End Set
    End Property


    Public ReadOnly Property CatatanJadwalIsNull() As Boolean
        Get
            Return IIf(CatatanJadwal Is Nothing, True, False)
        End Get
    End Property


    Public Property KodeAgenPembuat() As String
        Get
            Return _KodeAgenPembuat
        End Get
        Set(ByVal value As String)
            _KodeAgenPembuat = value
        End Set
    End Property


    Public ReadOnly Property KodeAgenPembuatIsNull() As Boolean
        Get
            Return IIf(KodeAgenPembuat Is Nothing, True, False)
        End Get
    End Property


    Public Property AgenPembuat() As String
        Get
            Return _AgenPembuat
        End Get
        Set(ByVal value As String)
            _AgenPembuat = value
        End Set
    End Property


    Public ReadOnly Property AgenPembuatIsNull() As Boolean
        Get
            Return IIf(AgenPembuat Is Nothing, True, False)
        End Get
    End Property


    Public Property KodeAgenPenerima() As String
        Get
            Return _KodeAgenPenerima
        End Get
        Set(ByVal value As String)
            _KodeAgenPenerima = value
        End Set
    End Property


    Public ReadOnly Property KodeAgenPenerimaIsNull() As Boolean
        Get
            Return IIf(KodeAgenPenerima Is Nothing, True, False)
        End Get
    End Property


    Public Property AgenPenerima() As String
        Get
            Return _AgenPenerima
        End Get
        Set(ByVal value As String)
            _AgenPenerima = value
        End Set
    End Property


    Public ReadOnly Property AgenPenerimaIsNull() As Boolean
        Get
            Return IIf(AgenPenerima Is Nothing, True, False)
        End Get
    End Property


    Public Property CatatanSuratJalan() As String
        Get
            Return _CatatanSuratJalan
        End Get
        Set(ByVal value As String)
            _CatatanSuratJalan = value
        End Set
    End Property


    Public ReadOnly Property CatatanSuratJalanIsNull() As Boolean
        Get
            Return IIf(CatatanSuratJalan Is Nothing, True, False)
        End Get
    End Property


    ''' <summary>
    ''' Any string is accepted here; RowArray places it at index 13 and sends DBNull.Value there
    ''' when it is Nothing.
    ''' </summary>
    Public Property StatusKonfirmasi() As String
        Get
            Return _StatusKonfirmasi
        End Get
        Set(ByVal value As String)
            _StatusKonfirmasi = value
        End Set
    End Property


    Public ReadOnly Property StatusKonfirmasiIsNull() As Boolean
        Get
            Return IIf(StatusKonfirmasi Is Nothing, True, False)
        End Get
    End Property


    Public Property JumlahSTT() As Integer
        Get
            Return _JumlahSTT
        End Get
        Set(ByVal value As Integer)
            _JumlahSTT = value
        End Set
    End Property


    Public ReadOnly Property JumlahSTTIsNull() As Boolean
        Get
            ' Boxing an Integer with CObj always yields an object, so this property returns False
            ' for every value including 0 and cannot signal an unset count.
            Return IIf(CObj(JumlahSTT) Is Nothing, True, False)
        End Get
    End Property


    Public Property NoKonfirmasiKenek() As String
        Get
            Return _NoKonfirmasiKenek
        End Get
        Set(ByVal value As String)
            _NoKonfirmasiKenek = value
        End Set
    End Property


    Public ReadOnly Property NoKonfirmasiKenekIsNull() As Boolean
        Get
            Return IIf(NoKonfirmasiKenek Is Nothing, True, False)
        End Get
    End Property


    ''' <summary>
    ''' This is the last value in RowArray, at index 16, and like StatusKonfirmasi it becomes
    ''' DBNull.Value there when Nothing.
    ''' </summary>
    Public Property NoKonfirmasiSuratJalan() As String
        Get
            Return _NoKonfirmasiSuratJalan
        End Get
        Set(ByVal value As String)
            _NoKonfirmasiSuratJalan = value
        End Set
    End Property


    Public ReadOnly Property NoKonfirmasiSuratJalanIsNull() As Boolean
        Get
            Return IIf(NoKonfirmasiSuratJalan Is Nothing, True, False)
        End Get
    End Property


    ''' <summary>
    ''' Element positions follow the field declarations, index 0 NoSuratJalan through index 16
    ''' NoKonfirmasiSuratJalan, so any consumer that maps by position must change in step if a field
    ''' is reordered here.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()

        Get

            ' TglSuratJalan, KodePerjalanan, WaktuKeberangkatan, both Kode agent values,
            ' StatusKonfirmasi and both NoKonfirmasi values turn Nothing into DBNull.Value, while
            ' NoSuratJalan, DestinationPoint, TipeBus, NoPlatKendaraan, CatatanJadwal, both agent
            ' names and CatatanSuratJalan stay Nothing. For example, with only NoSuratJalan set to
            ' "A1", element 0 is "A1", element 1 is DBNull.Value, element 2 is Nothing and element
            ' 14 is 0. IIf evaluates both branches, which is harmless here because each branch is
            ' a plain property read.
            Return New Object() {NoSuratJalan, IIf(TglSuratJalan Is Nothing, DBNull.Value, TglSuratJalan), DestinationPoint, IIf(KodePerjalanan Is Nothing, DBNull.Value, KodePerjalanan), IIf(WaktuKeberangkatan Is Nothing, DBNull.Value, WaktuKeberangkatan), TipeBus, NoPlatKendaraan, CatatanJadwal, IIf(KodeAgenPembuat Is Nothing, DBNull.Value, KodeAgenPembuat), AgenPembuat, IIf(KodeAgenPenerima Is Nothing, DBNull.Value, KodeAgenPenerima), AgenPenerima, CatatanSuratJalan, IIf(StatusKonfirmasi Is Nothing, DBNull.Value, StatusKonfirmasi), JumlahSTT, IIf(NoKonfirmasiKenek Is Nothing, DBNull.Value, NoKonfirmasiKenek), IIf(NoKonfirmasiSuratJalan Is Nothing, DBNull.Value, NoKonfirmasiSuratJalan)}

        End Get

    End Property

End Class
