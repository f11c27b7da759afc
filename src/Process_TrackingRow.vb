''' <summary>
''' One tracking event as a row. Each field starts as Nothing, and each XxxIsNull property is true
''' only while that field is Nothing.
''' </summary>
Public Class Process_TrackingRow
    
    ''' <summary>
    ''' Typed as Object, so it can hold any value, including DBNull.Value. RowArray never reads it,
    ''' so whatever is stored here never reaches that array.
    ''' </summary>
    Private _Id As Object = Nothing
    
    Private _NoPengiriman As String = Nothing
    
    Private _KodeStatus As String = Nothing
    
    ''' <summary>
    ''' The trailing ? makes this a Nullable Double, so the Nothing initializer leaves it with no
    ''' value rather than 0.0.
    ''' </summary>
    Private _Lintang? As System.Double = Nothing
    
    Private _Bujur? As System.Double = Nothing
    
    Private _Catatan As String = Nothing
    
    Private _CB As String = Nothing
    
    ''' <summary>
    ''' This is a Nullable DateTime, so Nothing here means no value, not DateTime.MinValue, and
    ''' COIsNull starts out True.
    ''' </summary>
    Private _CO? As System.DateTime = Nothing
    
    Private _MB As String = Nothing
    
    Private _MO? As System.DateTime = Nothing
    ''' <summary>
    ''' Nothing is set beyond the field initializers, so on a new row every XxxIsNull property reads
    ''' True and RowArray holds DBNull.Value at indexes 1 to 9.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Property Id() As Object
        Get
            Return Me._Id
        End Get
        Set
            ' This setter and the ones below store the value as given, with no validation,
            ' trimming or conversion.
            Me._Id = value
        End Set
    End Property
    
    ''' <summary>
    ''' True only for Nothing. If Id holds DBNull.Value, this is False.
    ''' </summary>
    Public ReadOnly Property IdIsNull() As Boolean
        Get
            ' IIf returns Object and evaluates both branches, hence the CType back to Boolean; the
            ' result is the same as Me.Id Is Nothing.
            Return CType(IIf((Me.Id Is Nothing), True, False),Boolean)
        End Get
    End Property
    
    Public Property NoPengiriman() As String
        Get
            Return Me._NoPengiriman
        End Get
        Set
            Me._NoPengiriman = value
        End Set
    End Property
    
    ''' <summary>
    ''' An empty string "" counts as not null here and in the other string checks.
    ''' </summary>
    Public ReadOnly Property NoPengirimanIsNull() As Boolean
        Get
            Return CType(IIf((Me.NoPengiriman Is Nothing), True, False),Boolean)
        End Get
    End Property
    
    Public Property KodeStatus() As String
        Get
            Return Me._KodeStatus
        End Get
        Set
            Me._KodeStatus = value
        End Set
    End Property
    
    Public ReadOnly Property KodeStatusIsNull() As Boolean
        Get
            Return CType(IIf((Me.KodeStatus Is Nothing), True, False),Boolean)
        End Get
    End Property
    
    Public Property Lintang() As System.Nullable(Of System.Double)
        Get
            Return Me._Lintang
        End Get
        Set
            ' There is no range check, so negative numbers, NaN or infinity are kept and later
            ' placed into RowArray as they are.
            Me._Lintang = value
        End Set
    End Property
    
    Public ReadOnly Property LintangIsNull() As Boolean
        Get
            ' A Nullable with no value compares as Nothing. A value of 0.0 is not null.
            Return CType(IIf((Me.Lintang Is Nothing), True, False),Boolean)
        End Get
    End Property
    
    Public Property Bujur() As System.Nullable(Of System.Double)
        Get
            Return Me._Bujur
        End Get
        Set
            Me._Bujur = value
        End Set
    End Property
    
    Public ReadOnly Property BujurIsNull() As Boolean
        Get
            Return CType(IIf((Me.Bujur Is Nothing), True, False),Boolean)
        End Get
    End Property
    
    Public Property Catatan() As String
        Get
            Return Me._Catatan
        End Get
        Set
            Me._Catatan = value
        End Set
    End Property
    
    Public ReadOnly Property CatatanIsNull() As Boolean
        Get
            Return CType(IIf((Me.Catatan Is Nothing), True, False),Boolean)
        End Get
    End Property
    
    ''' <summary>
    ''' The value is stored as given and goes to RowArray index 6, or DBNull.Value goes there when
    ''' it is Nothing.
    ''' </summary>
    Public Property CB() As String
        Get
            Return Me._CB
        End Get
        Set
            Me._CB = value
        End Set
    End Property
    
    Public ReadOnly Property CBIsNull() As Boolean
        Get
            Return CType(IIf((Me.CB Is Nothing), True, False),Boolean)
        End Get
    End Property
    
    Public Property CO() As System.Nullable(Of System.DateTime)
        Get
            Return Me._CO
        End Get
        Set
            Me._CO = value
        End Set
    End Property
    
    ''' <summary>
    ''' The same Nothing test applies to the Nullable, so a CO holding any DateTime, even the
    ''' default one, reads as not null.
    ''' </summary>
    Public ReadOnly Property COIsNull() As Boolean
        Get
            Return CType(IIf((Me.CO Is Nothing), True, False),Boolean)
        End Get
    End Property
    
    Public Property MB() As String
        Get
            Return Me._MB
        End Get
        Set
            Me._MB = value
        End Set
    End Property
    
    Public ReadOnly Property MBIsNull() As Boolean
        Get
            Return CType(IIf((Me.MB Is Nothing), True, False),Boolean)
        End Get
    End Property
    
    ''' <summary>
    ''' MO fills the last RowArray slot, index 9; a field added after it appears in the array only
    ''' if it gets its own entry there.
    ''' </summary>
    Public Property MO() As System.Nullable(Of System.DateTime)
        Get
            Return Me._MO
        End Get
        Set
            Me._MO = value
        End Set
    End Property
    
    Public ReadOnly Property MOIsNull() As Boolean
        Get
            Return CType(IIf((Me.MO Is Nothing), True, False),Boolean)
        End Get
    End Property
    
    ''' <summary>
    ''' A new ten-element array is built on each read, so edits to it do not reach the row. Each
    ''' present value is boxed as its plain type: for Lintang = 1.5 and Catatan = Nothing, index 3
    ''' holds the Double 1.5 and index 5 holds DBNull.Value. An empty Catatan "" would stay ""
    ''' rather than becoming DBNull.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' Index 0 is always Nothing, not DBNull, whatever Id holds. Indexes 1 to 9 follow the
            ' field order NoPengiriman, KodeStatus, Lintang, Bujur, Catatan, CB, CO, MB, MO, so
            ' reordering them moves values into other positions.
            Return New Object() {Nothing, IIf((Me.NoPengiriman Is Nothing), System.DBNull.Value, CType(Me.NoPengiriman,Object)), IIf((Me.KodeStatus Is Nothing), System.DBNull.Value, CType(Me.KodeStatus,Object)), IIf((Me.Lintang Is Nothing), System.DBNull.Value, CType(Me.Lintang,Object)), IIf((Me.Bujur Is Nothing), System.DBNull.Value, CType(Me.Bujur,Object)), IIf((Me.Catatan Is Nothing), System.DBNull.Value, CType(Me.Catatan,Object)), IIf((Me.CB Is Nothing), System.DBNull.Value, CType(Me.CB,Object)), IIf((Me.CO Is Nothing), System.DBNull.Value, CType(Me.CO,Object)), IIf((Me.MB Is Nothing), System.DBNull.Value, CType(Me.MB,Object)), IIf((Me.MO Is Nothing), System.DBNull.Value, CType(Me.MO,Object))}
        End Get
    End Property
End Class
