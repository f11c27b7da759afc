' Carries one row of the Kenek confirmation list as a data contract, and every property is a plain
' pass-through to its private field. Each DataMember has no Name, so it is serialized under the
' property's own name, and renaming a property changes the element clients see. No Order is given,
' so the DataContractSerializer writes the members in alphabetical order, not in declaration
' order. The members mirror DaftarKonfirmasiSuratJalanAgen except for the confirmation number, the
' confirmation date and KodeKenek.
Imports System.Runtime.Serialization

''' <summary>
''' One row of an assistant's manifest confirmation list. No Name or Namespace is given, so the
''' contract name is the class name and its namespace derives from RensaTix. Renaming either
''' changes what existing clients expect.
''' </summary>
<DataContract()> Public Class DaftarKonfirmasiSuratJalanKenek

    ''' <summary>
    ''' Shares its name and String type with
    ''' InputKonfirmasiSuratJalanKenek_Execution.NoKonfirmasiKenek.
    ''' </summary>
    Private _NoKonfirmasiKenek As String
    <DataMember()> Public Property NoKonfirmasiKenek() As String
        Get
            Return _NoKonfirmasiKenek
        End Get
        Set(value As String)
            _NoKonfirmasiKenek = value
        End Set
    End Property

    ''' <summary>
    ''' Text, not a Date: the serializer writes it unchanged, so the producer decides the format.
    ''' </summary>
    Private _TglKonfirmasiKenek As String
    <DataMember()> Public Property TglKonfirmasiKenek() As String
        Get
            Return _TglKonfirmasiKenek
        End Get
        Set(value As String)
            _TglKonfirmasiKenek = value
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
    ''' IsRequired is not set, so when this element is absent from incoming XML the serializer
    ''' leaves the default 0.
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
    ''' Takes the place of KodeAgen in the Agen row. AgenPembuatSJ and AgenPenerimaSJ, which follow,
    ''' appear on both row types.
    ''' </summary>
    Private _KodeKenek As String
    <DataMember()> Public Property KodeKenek() As String
        Get
            Return _KodeKenek
        End Get
        Set(value As String)
            _KodeKenek = value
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
