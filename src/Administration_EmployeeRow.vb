''' <summary>
''' Holds one employee record as plain values: each value sits in a private field that starts as
''' Nothing, is read and written through a pass-through property, and has a matching IsNull property
''' that reports whether it is still Nothing. RowArray packs the nineteen values into an object
''' array in a fixed order. For most of them it puts DBNull.Value in place of Nothing, so unset
''' values appear as database nulls. There is no validation and no shared state, so callers may set
''' properties in any order and read RowArray once they are done.
''' </summary>
Public Class Administration_EmployeeRow
    ''' <summary>
    ''' Every field starts as Nothing, so a new row reports true from each IsNull property until a
    ''' value is assigned. Assigning Nothing later puts the field back in that state.
    ''' </summary>
    Private _KodeKaryawan As String = Nothing
    Public Property KodeKaryawan As String
        Get
            Return _KodeKaryawan
        End Get
        Set(val As String)
            _KodeKaryawan = val
        End Set
    End Property
    ''' <summary>
    ''' IIf evaluates both branches and returns an Object, which is converted back to a Boolean on
    ''' return. The result equals the plain test KodeKaryawan Is Nothing, and the same pattern
    ''' repeats for every IsNull property below.
    ''' </summary>
    Public ReadOnly Property KodeKaryawanIsNull As Boolean
        Get
            Return IIf(KodeKaryawan Is Nothing, True, False)
        End Get
    End Property

    Private _TipeKaryawan As String = Nothing
    Public Property TipeKaryawan As String
        Get
            Return _TipeKaryawan
        End Get
        Set(val As String)
            _TipeKaryawan = val
        End Set
    End Property
    Public ReadOnly Property TipeKaryawanIsNull As Boolean
        Get
            Return IIf(TipeKaryawan Is Nothing, True, False)
        End Get
    End Property

    Private _Nama As String = Nothing
    Public Property Nama As String
        Get
            Return _Nama
        End Get
        Set(val As String)
            _Nama = val
        End Set
    End Property
    Public ReadOnly Property NamaIsNull As Boolean
        Get
            Return IIf(Nama Is Nothing, True, False)
        End Get
    End Property

    Private _NoKTP As String = Nothing
    Public Property NoKTP As String
        Get
            Return _NoKTP
        End Get
        Set(val As String)
            _NoKTP = val
        End Set
    End Property
    Public ReadOnly Property NoKTPIsNull As Boolean
        Get
            Return IIf(NoKTP Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' As a nullable DateTime, this field counts as Nothing whenever it holds no value. That is how
    ''' TanggalLahirIsNull and RowArray detect an unset date.
    ''' </summary>
    Private _TanggalLahir As DateTime? = Nothing
    Public Property TanggalLahir As DateTime?
        Get
            Return _TanggalLahir
        End Get
        Set(val As DateTime?)
            _TanggalLahir = val
        End Set
    End Property
    ''' <summary>
    ''' For a nullable date, Is Nothing is true exactly when HasValue is false. Any real date,
    ''' including DateTime.MinValue, makes this false.
    ''' </summary>
    Public ReadOnly Property TanggalLahirIsNull As Boolean
        Get
            Return IIf(TanggalLahir Is Nothing, True, False)
        End Get
    End Property

    Private _JenisKelamin As String = Nothing
    Public Property JenisKelamin As String
        Get
            Return _JenisKelamin
        End Get
        Set(val As String)
            _JenisKelamin = val
        End Set
    End Property
    Public ReadOnly Property JenisKelaminIsNull As Boolean
        Get
            Return IIf(JenisKelamin Is Nothing, True, False)
        End Get
    End Property

    Private _NoTlp As String = Nothing
    Public Property NoTlp As String
        Get
            Return _NoTlp
        End Get
        Set(val As String)
            _NoTlp = val
        End Set
    End Property
    Public ReadOnly Property NoTlpIsNull As Boolean
        Get
            Return IIf(NoTlp Is Nothing, True, False)
        End Get
    End Property

    Private _NoHP As String = Nothing
    Public Property NoHP As String
        Get
            Return _NoHP
        End Get
        Set(val As String)
            _NoHP = val
        End Set
    End Property
    Public ReadOnly Property NoHPIsNull As Boolean
        Get
            Return IIf(NoHP Is Nothing, True, False)
        End Get
    End Property

    Private _Alamat As String = Nothing
    Public Property Alamat As String
        Get
            Return _Alamat
        End Get
        Set(val As String)
            _Alamat = val
        End Set
    End Property
    Public ReadOnly Property AlamatIsNull As Boolean
        Get
            Return IIf(Alamat Is Nothing, True, False)
        End Get
    End Property

    Private _Kota As String = Nothing
    Public Property Kota As String
        Get
            Return _Kota
        End Get
        Set(val As String)
            _Kota = val
        End Set
    End Property
    Public ReadOnly Property KotaIsNull As Boolean
        Get
            Return IIf(Kota Is Nothing, True, False)
        End Get
    End Property

    Private _KodePos As String = Nothing
    Public Property KodePos As String
        Get
            Return _KodePos
        End Get
        Set(val As String)
            _KodePos = val
        End Set
    End Property
    Public ReadOnly Property KodePosIsNull As Boolean
        Get
            Return IIf(KodePos Is Nothing, True, False)
        End Get
    End Property

    Private _Email As String = Nothing
    Public Property Email As String
        Get
            Return _Email
        End Get
        Set(val As String)
            _Email = val
        End Set
    End Property
    Public ReadOnly Property EmailIsNull As Boolean
        Get
            Return IIf(Email Is Nothing, True, False)
        End Get
    End Property

    Private _Foto As String = Nothing
    Public Property Foto As String
        Get
            Return _Foto
        End Get
        Set(val As String)
            _Foto = val
        End Set
    End Property
    Public ReadOnly Property FotoIsNull As Boolean
        Get
            Return IIf(Foto Is Nothing, True, False)
        End Get
    End Property

    Private _Status As String = Nothing
    Public Property Status As String
        Get
            Return _Status
        End Get
        Set(val As String)
            _Status = val
        End Set
    End Property
    Public ReadOnly Property StatusIsNull As Boolean
        Get
            Return IIf(Status Is Nothing, True, False)
        End Get
    End Property

    Private _CB As String = Nothing
    Public Property CB As String
        Get
            Return _CB
        End Get
        Set(val As String)
            _CB = val
        End Set
    End Property
    Public ReadOnly Property CBIsNull As Boolean
        Get
            Return IIf(CB Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' CO and MO are nullable dates like TanggalLahir, paired with the string fields CB and MB. The
    ''' four fill positions 14 to 17 of RowArray.
    ''' </summary>
    Private _CO As DateTime? = Nothing
    Public Property CO As DateTime?
        Get
            Return _CO
        End Get
        Set(val As DateTime?)
            _CO = val
        End Set
    End Property
    Public ReadOnly Property COIsNull As Boolean
        Get
            Return IIf(CO Is Nothing, True, False)
        End Get
    End Property

    Private _MB As String = Nothing
    Public Property MB As String
        Get
            Return _MB
        End Get
        Set(val As String)
            _MB = val
        End Set
    End Property
    Public ReadOnly Property MBIsNull As Boolean
        Get
            Return IIf(MB Is Nothing, True, False)
        End Get
    End Property

    Private _MO As DateTime? = Nothing
    Public Property MO As DateTime?
        Get
            Return _MO
        End Get
        Set(val As DateTime?)
            _MO = val
        End Set
    End Property
    Public ReadOnly Property MOIsNull As Boolean
        Get
            Return IIf(MO Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' KodeLokasi ends RowArray at index 18. A property added to this class also needs a slot
    ''' written into RowArray by hand, because the array is not built from the fields.
    ''' </summary>
    Private _KodeLokasi As String = Nothing
    Public Property KodeLokasi As String
        Get
            Return _KodeLokasi
        End Get
        Set(val As String)
            _KodeLokasi = val
        End Set
    End Property
    Public ReadOnly Property KodeLokasiIsNull As Boolean
        Get
            Return IIf(KodeLokasi Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh array on every read, with one slot per property in declaration order: index 0
    ''' KodeKaryawan, 1 TipeKaryawan through 13 Status, 14 CB, 15 CO, 16 MB, 17 MO, 18 KodeLokasi.
    ''' Consumers that read by position depend on this order, and reordering the list shifts every
    ''' later value.
    ''' </summary>
    Public ReadOnly Property RowArray As Object()
        Get
            ' Each wrapped value becomes DBNull.Value when unset and stays as the value otherwise.
            ' For example, with Nama set and TanggalLahir empty, index 2 holds the name and index
            ' 4 holds DBNull.Value, while a set TanggalLahir appears as a boxed DateTime.
            ' KodeKaryawan, CB and CO are placed unchanged, so when unset their slots hold Nothing
            ' rather than DBNull.Value.
            Return {KodeKaryawan, (IIf(TipeKaryawan Is Nothing, DBNull.Value, TipeKaryawan)), _
(IIf(Nama Is Nothing, DBNull.Value, Nama)), (IIf(NoKTP Is Nothing, DBNull.Value, NoKTP)), _
(IIf(TanggalLahir Is Nothing, DBNull.Value, TanggalLahir)), (IIf(JenisKelamin Is Nothing, DBNull.Value, JenisKelamin)), _
(IIf(NoTlp Is Nothing, DBNull.Value, NoTlp)), (IIf(NoHP Is Nothing, DBNull.Value, NoHP)), _
(IIf(Alamat Is Nothing, DBNull.Value, Alamat)), (IIf(Kota Is Nothing, DBNull.Value, Kota)), _
(IIf(KodePos Is Nothing, DBNull.Value, KodePos)), (IIf(Email Is Nothing, DBNull.Value, Email)), _
(IIf(Foto Is Nothing, DBNull.Value, Foto)), (IIf(Status Is Nothing, DBNull.Value, Status)), _
CB, CO, (IIf(MB Is Nothing, DBNull.Value, MB)), _
(IIf(MO Is Nothing, DBNull.Value, MO)), (IIf(KodeLokasi Is Nothing, DBNull.Value, KodeLokasi))}
        End Get
    End Property
End Class
