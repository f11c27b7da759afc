' Holds one discount record as plain properties: an Id, a percentage, a start and end date, and
' the fields CB, CO, MB and MO. Each value property is paired with a read-only IsNull check.
' RowArray packs the values into an eight-slot object array, with database nulls in place of
' missing values.
Imports System.ServiceModel
Imports System.ServiceModel.Web

Public Class Administration_DiskonRow

    ''' <summary>
    ''' Id is a plain Int32 that defaults to 0 rather than being nullable, and RowArray never copies
    ''' it.
    ''' </summary>
    Private _Id As Int32 = 0
    Public Property Id() As Int32
        Get
            Return _Id
        End Get
        Set(value As Int32)
            _Id = value
        End Set
    End Property

    Public ReadOnly Property IdIsNull() As Boolean
        Get
            Return IIf(CObj(Id) Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' The nullable fields start as Nothing, meaning no value has been set yet. RowArray turns
    ''' Nothing into DBNull.Value.
    ''' </summary>
    Private _PersentaseDiskon As Decimal? = Nothing
    Public Property PersentaseDiskon() As Decimal?
        Get
            Return _PersentaseDiskon
        End Get
        Set(value As Decimal?)
            _PersentaseDiskon = value
        End Set
    End Property

    Public ReadOnly Property PersentaseDiskonIsNull() As Boolean
        Get
            ' For a Decimal?, Is Nothing is True only when no value is held, so a percentage of 0
            ' still counts as present.
            Return IIf(PersentaseDiskon Is Nothing, True, False)
        End Get
    End Property
    Private _TglMulai As Date? = Nothing
    Public Property TglMulai() As Date?
        Get
            Return _TglMulai
        End Get
        Set(value As Date?)
            _TglMulai = value
        End Set
    End Property

    Public ReadOnly Property TglMulaiIsNull() As Boolean
        Get
            Return IIf(TglMulai Is Nothing, True, False)
        End Get
    End Property
    Private _TglAkhir As Date? = Nothing
    Public Property TglAkhir() As Date?
        Get
            Return _TglAkhir
        End Get
        Set(value As Date?)
            _TglAkhir = value
        End Set
    End Property

    Public ReadOnly Property TglAkhirIsNull() As Boolean
        Get
            Return IIf(TglAkhir Is Nothing, True, False)
        End Get
    End Property
    Private _CB As String = Nothing
    Public Property CB() As String
        Get
            Return _CB
        End Get
        Set(value As String)
            _CB = value
        End Set
    End Property

    Public ReadOnly Property CBIsNull() As Boolean
        Get
            Return IIf(CB Is Nothing, True, False)
        End Get
    End Property
    Private _CO As Date? = Nothing
    Public Property CO() As Date?
        Get
            Return _CO
        End Get
        Set(value As Date?)
            _CO = value
        End Set
    End Property

    Public ReadOnly Property COIsNull() As Boolean
        Get
            Return IIf(CO Is Nothing, True, False)
        End Get
    End Property
    Private _MB As String = Nothing
    Public Property MB() As String
        Get
            Return _MB
        End Get
        Set(value As String)
            _MB = value
        End Set
    End Property

    Public ReadOnly Property MBIsNull() As Boolean
        Get
            Return IIf(MB Is Nothing, True, False)
        End Get
    End Property
    Private _MO As Date? = Nothing
    Public Property MO() As Date?
        Get
            Return _MO
        End Get
        Set(value As Date?)
            _MO = value
        End Set
    End Property

    Public ReadOnly Property MOIsNull() As Boolean
        Get
            Return IIf(MO Is Nothing, True, False)
        End Get
    End Property

    Public ReadOnly Property RowArray() As Object()
        Get
            ' Slot 0 is always Nothing, whatever Id holds. Slots 1 to 7 follow the property order
            ' from PersentaseDiskon to MO. For example, PersentaseDiskon = 10 with TglAkhir unset
            ' gives 10 in slot 1 and DBNull.Value in slot 3. IIf evaluates both branches before
            ' choosing, so each property getter runs once for the test and once for the result.
            Return New Object() {Nothing, IIf(PersentaseDiskon Is Nothing, DBNull.Value, PersentaseDiskon), IIf(TglMulai Is Nothing, DBNull.Value, TglMulai), IIf(TglAkhir Is Nothing, DBNull.Value, TglAkhir), IIf(CB Is Nothing, DBNull.Value, CB), IIf(CO Is Nothing, DBNull.Value, CO), IIf(MB Is Nothing, DBNull.Value, MB), IIf(MO Is Nothing, DBNull.Value, MO)}
        End Get
    End Property
End Class
