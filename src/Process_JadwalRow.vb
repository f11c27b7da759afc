''' <summary>
''' One row of Process_Jadwal. Every field starts as Nothing; each IsNull property is True only while its value is Nothing.
''' </summary>
Public Class Process_JadwalRow

    ''' <summary>
    ''' This value comes from column 0 of the Process_Jadwal query, which AssignResult reads without
    ''' a DBNull check.
    ''' </summary>
    Private _KodePerjalanan As String = Nothing
    Public Property KodePerjalanan() As String
        Get
            Return _KodePerjalanan
        End Get
        Set(ByVal value As String)
            _KodePerjalanan = value
        End Set
    End Property
    ''' <summary>
    ''' IIf returns Object, which is converted to Boolean on return. An empty string is not Nothing,
    ''' so it gives False.
    ''' </summary>
    Public ReadOnly Property KodePerjalananIsNull() As Boolean
        Get
            Return IIf(Me.KodePerjalanan Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This value comes from column 1 of the query, which is also read without a DBNull check.
    ''' </summary>
    Private _KodeRute As String = Nothing
    Public Property KodeRute() As String
        Get
            Return _KodeRute
        End Get
        Set(ByVal value As String)
            _KodeRute = value
        End Set
    End Property
    Public ReadOnly Property KodeRuteIsNull() As Boolean
        Get
            Return IIf(Me.KodeRute Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This value comes from column 2. After a load, Nothing means the column was DBNull; on a new
    ''' row it means the property was never set.
    ''' </summary>
    Private _KodeBus As String = Nothing
    Public Property KodeBus() As String
        Get
            Return _KodeBus
        End Get
        Set(ByVal value As String)
            _KodeBus = value
        End Set
    End Property
    Public ReadOnly Property KodeBusIsNull() As Boolean
        Get
            Return IIf(Me.KodeBus Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This value comes from column 3 and is stored separately from KodeDriver2, which comes from
    ''' column 8; either one can be Nothing without affecting the other.
    ''' </summary>
    Private _KodeDriver As String = Nothing
    Public Property KodeDriver() As String
        Get
            Return _KodeDriver
        End Get
        Set(ByVal value As String)
            _KodeDriver = value
        End Set
    End Property
    Public ReadOnly Property KodeDriverIsNull() As Boolean
        Get
            Return IIf(Me.KodeDriver Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This value comes from column 4, which becomes Nothing when the column is DBNull.
    ''' </summary>
    Private _KodeKenek As String = Nothing
    Public Property KodeKenek() As String
        Get
            Return _KodeKenek
        End Get
        Set(ByVal value As String)
            _KodeKenek = value
        End Set
    End Property
    Public ReadOnly Property KodeKenekIsNull() As Boolean
        Get
            Return IIf(Me.KodeKenek Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This value comes from column 5. Because it is a nullable DateTime, a missing time stays
    ''' Nothing instead of becoming DateTime.MinValue.
    ''' </summary>
    Private _WaktuKeberangkatan As System.Nullable(Of DateTime) = Nothing
    Public Property WaktuKeberangkatan() As System.Nullable(Of DateTime)
        Get
            Return _WaktuKeberangkatan
        End Get
        Set(ByVal value As System.Nullable(Of DateTime))
            _WaktuKeberangkatan = value
        End Set
    End Property
    ''' <summary>
    ''' Is Nothing on a nullable DateTime is True only when HasValue is False, so any assigned
    ''' DateTime, including MinValue, makes this False.
    ''' </summary>
    Public ReadOnly Property WaktuKeberangkatanIsNull() As Boolean
        Get
            Return IIf(Me.WaktuKeberangkatan Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This value comes from column 6 and is loaded independently of WaktuKeberangkatan; the class
    ''' does not compare the two times.
    ''' </summary>
    Private _WaktuSampai As System.Nullable(Of DateTime) = Nothing
    Public Property WaktuSampai() As System.Nullable(Of DateTime)
        Get
            Return _WaktuSampai
        End Get
        Set(ByVal value As System.Nullable(Of DateTime))
            _WaktuSampai = value
        End Set
    End Property
    Public ReadOnly Property WaktuSampaiIsNull() As Boolean
        Get
            Return IIf(Me.WaktuSampai Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This value comes from column 7 and is stored as free text with no length or content check.
    ''' </summary>
    Private _Catatan As String = Nothing
    Public Property Catatan() As String
        Get
            Return _Catatan
        End Get
        Set(ByVal value As String)
            _Catatan = value
        End Set
    End Property
    Public ReadOnly Property CatatanIsNull() As Boolean
        Get
            Return IIf(Me.Catatan Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This value comes from column 8 of the query.
    ''' </summary>
    Private _KodeDriver2 As String = Nothing
    Public Property KodeDriver2() As String
        Get
            Return _KodeDriver2
        End Get
        Set(ByVal value As String)
            _KodeDriver2 = value
        End Set
    End Property
    Public ReadOnly Property KodeDriver2IsNull() As Boolean
        Get
            Return IIf(Me.KodeDriver2 Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This value comes from column 9 and is held as a string whose contents the class does not
    ''' check.
    ''' </summary>
    Private _Status As String = Nothing
    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(ByVal value As String)
            _Status = value
        End Set
    End Property
    Public ReadOnly Property StatusIsNull() As Boolean
        Get
            Return IIf(Me.Status Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This value comes from column 10, and CO, MB and MO follow at columns 11 to 13, each loaded
    ''' with the same DBNull-to-Nothing rule.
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

    ''' <summary>
    ''' This value comes from column 11 and is a nullable DateTime, like the other time fields.
    ''' </summary>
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

    ''' <summary>
    ''' This value comes from column 12 of the query.
    ''' </summary>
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
    ''' This value comes from column 13 and is a nullable DateTime.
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

    ''' <summary>
    ''' This value comes from column 14 and is kept as a string, whatever type the column holds.
    ''' </summary>
    Private _OpenAPI As String = Nothing
    Public Property OpenAPI() As String
        Get
            Return _OpenAPI
        End Get
        Set(ByVal value As String)
            _OpenAPI = value
        End Set
    End Property
    Public ReadOnly Property OpenAPIIsNull() As Boolean
        Get
            Return IIf(Me.OpenAPI Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This value comes from column 15 of the query.
    ''' </summary>
    Private _KodeJadwalRute As String = Nothing
    Public Property KodeJadwalRute() As String
        Get
            Return _KodeJadwalRute
        End Get
        Set(ByVal value As String)
            _KodeJadwalRute = value
        End Set
    End Property
    Public ReadOnly Property KodeJadwalRuteIsNull() As Boolean
        Get
            Return IIf(Me.KodeJadwalRute Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This value comes from column 16 of the query.
    ''' </summary>
    Private _Tripcode As String = Nothing
    Public Property Tripcode() As String
        Get
            Return _Tripcode
        End Get
        Set(ByVal value As String)
            _Tripcode = value
        End Set
    End Property
    Public ReadOnly Property TripcodeIsNull() As Boolean
        Get
            Return IIf(Me.Tripcode Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This value comes from column 17 and is Nothing when the column is DBNull.
    ''' </summary>
    Private _KodeRestoran As String = Nothing
    Public Property KodeRestoran() As String
        Get
            Return _KodeRestoran
        End Get
        Set(ByVal value As String)
            _KodeRestoran = value
        End Set
    End Property
    Public ReadOnly Property KodeRestoranIsNull() As Boolean
        Get
            Return IIf(Me.KodeRestoran Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' This value comes from column 18, the last column the query selects. A new column after it
    ''' needs a field here and a read at index 19 in AssignResult.
    ''' </summary>
    Private _WaktuTibaRestoran As System.Nullable(Of DateTime) = Nothing
    Public Property WaktuTibaRestoran() As System.Nullable(Of DateTime)
        Get
            Return _WaktuTibaRestoran
        End Get
        Set(ByVal value As System.Nullable(Of DateTime))
            _WaktuTibaRestoran = value
        End Set
    End Property
    ''' <summary>
    ''' As with the other IsNull properties, this reflects only whether the nullable value is unset,
    ''' not whether the time is plausible.
    ''' </summary>
    Public ReadOnly Property WaktuTibaRestoranIsNull() As Boolean
        Get
            Return IIf(Me.WaktuTibaRestoran Is Nothing, True, False)
        End Get
    End Property

End Class
