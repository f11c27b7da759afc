Public Class Administration_CustomerB2BRow
    
    Private _KodeCustomer As String = Nothing
    
    Private _Nama As String = Nothing
    
    Private _Alamat As String = Nothing
    
    Private _Telp As String = Nothing
    
    Private _Email As String = Nothing
    
    Private _KodeAgen As String = Nothing
    
    Private _Tag As String = Nothing
    
    Private _Status As String = Nothing
    
    Private _PIC As String = Nothing
    
    Private _CB As String = Nothing
    
    Private _CO As Nullable(Of Date) = Nothing
    
    Private _MB As String = Nothing
    
    Private _MO As Nullable(Of Date) = Nothing
    
    Public Property KodeCustomer() As String
        Get
            Return Me._KodeCustomer
        End Get
        Set
            Me._KodeCustomer = value
        End Set
    End Property
    
    Public ReadOnly Property KodeCustomerIsNull() As Boolean
        Get
            Return (KodeCustomer Is Nothing)
        End Get
    End Property
    
    Public Property Nama() As String
        Get
            Return Me._Nama
        End Get
        Set
            Me._Nama = value
        End Set
    End Property
    
    Public ReadOnly Property NamaIsNull() As Boolean
        Get
            Return (Nama Is Nothing)
        End Get
    End Property
    
    Public Property Alamat() As String
        Get
            Return Me._Alamat
        End Get
        Set
            Me._Alamat = value
        End Set
    End Property
    
    Public ReadOnly Property AlamatIsNull() As Boolean
        Get
            Return (Alamat Is Nothing)
        End Get
    End Property
    
    Public Property Telp() As String
        Get
            Return Me._Telp
        End Get
        Set
            Me._Telp = value
        End Set
    End Property
    
    Public ReadOnly Property TelpIsNull() As Boolean
        Get
            Return (Telp Is Nothing)
        End Get
    End Property
    
    Public Property Email() As String
        Get
            Return Me._Email
        End Get
        Set
            Me._Email = value
        End Set
    End Property
    
    Public ReadOnly Property EmailIsNull() As Boolean
        Get
            Return (Email Is Nothing)
        End Get
    End Property
    
    Public Property KodeAgen() As String
        Get
            Return Me._KodeAgen
        End Get
        Set
            Me._KodeAgen = value
        End Set
    End Property
    
    Public ReadOnly Property KodeAgenIsNull() As Boolean
        Get
            Return (KodeAgen Is Nothing)
        End Get
    End Property
    
    Public Property Tag() As String
        Get
            Return Me._Tag
        End Get
        Set
            Me._Tag = value
        End Set
    End Property
    
    Public ReadOnly Property TagIsNull() As Boolean
        Get
            Return (Tag Is Nothing)
        End Get
    End Property
    
    Public Property Status() As String
        Get
            Return Me._Status
        End Get
        Set
            Me._Status = value
        End Set
    End Property
    
    Public ReadOnly Property StatusIsNull() As Boolean
        Get
            Return (Status Is Nothing)
        End Get
    End Property
    
    Public Property PIC() As String
        Get
            Return Me._PIC
        End Get
        Set
            Me._PIC = value
        End Set
    End Property
    
    Public ReadOnly Property PICIsNull() As Boolean
        Get
            Return (PIC Is Nothing)
        End Get
    End Property
    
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
            Return (CB Is Nothing)
        End Get
    End Property
    
    Public Property CO() As Nullable(Of Date)
        Get
            Return Me._CO
        End Get
        Set
            Me._CO = value
        End Set
    End Property
    
    Public ReadOnly Property COIsNull() As Boolean
        Get
            Return (CO Is Nothing)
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
            Return (MB Is Nothing)
        End Get
    End Property
    
    Public Property MO() As Nullable(Of Date)
        Get
            Return Me._MO
        End Get
        Set
            Me._MO = value
        End Set
    End Property
    
    Public ReadOnly Property MOIsNull() As Boolean
        Get
            Return (MO Is Nothing)
        End Get
    End Property
    
    Public ReadOnly Property RowArray() As Object()
        Get
            Return New Object() {Me.KodeCustomer, IIf((Me.Nama Is Nothing), System.DBNull.Value, CType(Me.Nama,Object)), IIf((Me.Alamat Is Nothing), System.DBNull.Value, CType(Me.Alamat,Object)), IIf((Me.Telp Is Nothing), System.DBNull.Value, CType(Me.Telp,Object)), IIf((Me.Email Is Nothing), System.DBNull.Value, CType(Me.Email,Object)), IIf((Me.KodeAgen Is Nothing), System.DBNull.Value, CType(Me.KodeAgen,Object)), IIf((Me.Tag Is Nothing), System.DBNull.Value, CType(Me.Tag,Object)), IIf((Me.Status Is Nothing), System.DBNull.Value, CType(Me.Status,Object)), IIf((Me.PIC Is Nothing), System.DBNull.Value, CType(Me.PIC,Object)), IIf((Me.CB Is Nothing), System.DBNull.Value, CType(Me.CB,Object)), IIf((Me.CO Is Nothing), System.DBNull.Value, CType(Me.CO,Object)), IIf((Me.MB Is Nothing), System.DBNull.Value, CType(Me.MB,Object)), IIf((Me.MO Is Nothing), System.DBNull.Value, CType(Me.MO,Object))}
        End Get
    End Property
End Class
