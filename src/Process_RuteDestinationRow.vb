''' <summary>
''' Holds one record's nine values: seven strings and two nullable date-times. Each value has an
''' IsNull flag that reports whether it is Nothing. RowArray packs the values into an Object array
''' in a fixed column order and turns missing values into DBNull.Value, the form that ADO.NET data
''' rows expect.
''' </summary>
Public Class Process_RuteDestinationRow
    Private _KodeRuteDestinasi As String = Nothing
    Public Property KodeRuteDestinasi() As String
        Get
            Return _KodeRuteDestinasi
        End Get
        Set(value As String)
            _KodeRuteDestinasi = value
        End Set
    End Property
    Public ReadOnly Property KodeRuteDestinasiIsNull() As Boolean
        Get
            ' The check is a reference test against Nothing, so an empty string counts as present
            ' and returns False. IIf evaluates both branches and returns Object, which is then
            ' converted to Boolean.
            Return IIf(KodeRuteDestinasi Is Nothing, True, False)
        End Get
    End Property

    Private _KodeJadwalRute As String = Nothing
    Public Property KodeJadwalRute() As String
        Get
            Return _KodeJadwalRute
        End Get
        Set(value As String)
            _KodeJadwalRute = value
        End Set
    End Property
    Public ReadOnly Property KodeJadwalRuteIsNull() As Boolean
        Get
            Return IIf(KodeJadwalRute Is Nothing, True, False)
        End Get
    End Property

    Private _KodeDestinasi As String = Nothing
    Public Property KodeDestinasi() As String
        Get
            Return _KodeDestinasi
        End Get
        Set(value As String)
            _KodeDestinasi = value
        End Set
    End Property
    Public ReadOnly Property KodeDestinasiIsNull() As Boolean
        Get
            Return IIf(KodeDestinasi Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' WaktuSampai is kept as free text, so no time format is checked when it is stored.
    ''' </summary>
    Private _WaktuSampai As String = Nothing
    Public Property WaktuSampai() As String
        Get
            Return _WaktuSampai
        End Get
        Set(value As String)
            _WaktuSampai = value
        End Set
    End Property
    Public ReadOnly Property WaktuSampaiIsNull() As Boolean
        Get
            Return IIf(WaktuSampai Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' NextDay is a string rather than a Boolean, so any text, including an empty string, counts as
    ''' set.
    ''' </summary>
    Private _NextDay As String = Nothing
    Public Property NextDay() As String
        Get
            Return _NextDay
        End Get
        Set(value As String)
            _NextDay = value
        End Set
    End Property
    Public ReadOnly Property NextDayIsNull() As Boolean
        Get
            Return IIf(NextDay Is Nothing, True, False)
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

    ''' <summary>
    ''' CO is a Nullable(Of DateTime), so "not set" means the value has no content (HasValue is
    ''' False) rather than a null reference.
    ''' </summary>
    Private _CO As Nullable(Of DateTime) = Nothing
    Public Property CO() As Nullable(Of DateTime)
        Get
            Return _CO
        End Get
        Set(value As Nullable(Of DateTime))
            _CO = value
        End Set
    End Property
    Public ReadOnly Property COIsNull() As Boolean
        Get
            ' For a Nullable, Is Nothing is True exactly when HasValue is False, so a set date
            ' such as DateTime.MinValue still reports False.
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

    ''' <summary>
    ''' MO follows the same Nullable(Of DateTime) rule as CO.
    ''' </summary>
    Private _MO As Nullable(Of DateTime) = Nothing
    Public Property MO() As Nullable(Of DateTime)
        Get
            Return _MO
        End Get
        Set(value As Nullable(Of DateTime))
            _MO = value
        End Set
    End Property
    Public ReadOnly Property MOIsNull() As Boolean
        Get
            Return IIf(MO Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' The array order is fixed: route-destination code, schedule code, destination code, arrival
    ''' time, NextDay, CB, CO, MB, MO. Consumers must match this order by position.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' KodeRuteDestinasi goes in without the DBNull mapping, so a missing value stays
            ' Nothing at index 0. Every other slot holds DBNull.Value when empty. A set CO or MO
            ' is boxed as a plain DateTime.
            Return New Object() {KodeRuteDestinasi,
                                 IIf(KodeJadwalRute Is Nothing, DBNull.Value, KodeJadwalRute),
                                 IIf(KodeDestinasi Is Nothing, DBNull.Value, KodeDestinasi),
                                 IIf(WaktuSampai Is Nothing, DBNull.Value, WaktuSampai),
                                 IIf(NextDay Is Nothing, DBNull.Value, NextDay),
                                 IIf(CB Is Nothing, DBNull.Value, CB),
                                 IIf(CO Is Nothing, DBNull.Value, CO),
                                 IIf(MB Is Nothing, DBNull.Value, MB),
                                 IIf(MO Is Nothing, DBNull.Value, MO)}
        End Get
    End Property
End Class
