' Holds one row of the Agen confirmation list. Each property only stores and returns its own
' private field, with no validation, conversion or shared state, so values come out exactly as a
' caller or deserializer put them in. Its members match DaftarKonfirmasiSuratJalanKenek one for
' one. The only differences are the confirmation number, the confirmation date and KodeAgen, which
' take the place of the Kenek-specific members.
Imports System.Runtime.Serialization

Public Class DaftarKonfirmasiSuratJalanAgen
    ''' <summary>
    ''' Shares its name and String type with
    ''' InputKonfirmasiSuratJalanPaket_Execution.NoKonfirmasiSuratJalan.
    ''' </summary>
    Private _NoKonfirmasiSuratJalan As String
    <DataMember()> Public Property NoKonfirmasiSuratJalan() As String
        Get
            Return _NoKonfirmasiSuratJalan
        End Get
        Set(value As String)
            _NoKonfirmasiSuratJalan = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a String rather than a Date, so nothing here parses or checks it, and an empty or
    ''' malformed value passes through unchanged.
    ''' </summary>
    Private _TglKonfirmasi As String
    <DataMember()> Public Property TglKonfirmasi() As String
        Get
            Return _TglKonfirmasi
        End Get
        Set(value As String)
            _TglKonfirmasi = value
        End Set
    End Property

    Private _NoSuratJalan As String
    <DataMember()> Public Property NoSuratJalan() As String
        Get
            Return _NoSuratJalan
        End Get
        Set(value As String)
            _NoSuratJalan = value
        End Set
    End Property

    Private _TglSuratJalan As String
    <DataMember()> Public Property TglSuratJalan() As String
        Get
            Return _TglSuratJalan
        End Get
        Set(value As String)
            _TglSuratJalan = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer, so an unset row reports 0 rather than Nothing. No bound is enforced, so zero and
    ''' negatives are kept as given.
    ''' </summary>
    Private _JumlahSTT As Integer
    <DataMember()> Public Property JumlahSTT() As Integer
        Get
            Return _JumlahSTT
        End Get
        Set(value As Integer)
            _JumlahSTT = value
        End Set
    End Property

    Private _Catatan As String
    <DataMember()> Public Property Catatan() As String
        Get
            Return _Catatan
        End Get
        Set(value As String)
            _Catatan = value
        End Set
    End Property

    Private _DestinationPoint As String
    <DataMember()> Public Property DestinationPoint() As String
        Get
            Return _DestinationPoint
        End Get
        Set(value As String)
            _DestinationPoint = value
        End Set
    End Property

    Private _KodePerjalanan As String
    <DataMember()> Public Property KodePerjalanan() As String
        Get
            Return _KodePerjalanan
        End Get
        Set(value As String)
            _KodePerjalanan = value
        End Set
    End Property

    Private _NoPlatKendaraan As String
    <DataMember()> Public Property NoPlatKendaraan() As String
        Get
            Return _NoPlatKendaraan
        End Get
        Set(value As String)
            _NoPlatKendaraan = value
        End Set
    End Property

    ''' <summary>
    ''' KodeAgen is the member that sets this row type apart from the Kenek row. Nothing here ties
    ''' it to AgenPembuatSJ or AgenPenerimaSJ below.
    ''' </summary>
    Private _KodeAgen As String
    <DataMember()> Public Property KodeAgen() As String
        Get
            Return _KodeAgen
        End Get
        Set(value As String)
            _KodeAgen = value
        End Set
    End Property

    Private _AgenPembuatSJ As String
    <DataMember()> Public Property AgenPembuatSJ() As String
        Get
            Return _AgenPembuatSJ
        End Get
        Set(value As String)
            _AgenPembuatSJ = value
        End Set
    End Property

    Private _AgenPenerimaSJ As String
    <DataMember()> Public Property AgenPenerimaSJ() As String
        Get
            Return _AgenPenerimaSJ
        End Get
        Set(value As String)
            _AgenPenerimaSJ = value
        End Set
    End Property

End Class
