''' <summary>
''' Every value starts as Nothing, except IdMenuMakanan, which is an Integer and starts at 0.
''' Setting a property back to Nothing makes it read as missing again. No other state is tracked.
''' </summary>
Public Class Process_TiketRow
    ''' <summary>
    ''' Backing field for RowArray index 0. It has no validation or trimming, so whatever string a
    ''' caller assigns, including whitespace, is what RowArray later returns in slot 0.
    ''' </summary>
    Private _KodeTiket As String = Nothing


    Public Property KodeTiket() As String
        Get
            ' Returns the stored reference as is. A value that was never assigned comes back as
            ' Nothing, not as "", so callers that concatenate or measure it must check
            ' KodeTiketIsNull first.
            Return Me._KodeTiket
        End Get
        Set(ByVal Value As String)
            ' Stores the value without any checks. Assigning " " keeps a one-space string that
            ' counts as present, and assigning Nothing makes KodeTiketIsNull True again.
            Me._KodeTiket = Value
        End Set
    End Property

    ''' <summary>
    ''' A value counts as missing only when it is Nothing. An empty string "" is a present value:
    ''' this returns False for it, and RowArray writes "" instead of DBNull.Value. The same rule
    ''' holds for every string property below.
    ''' </summary>
    Public ReadOnly Property KodeTiketIsNull() As Boolean
        Get
            ' IIf returns an Object holding a boxed Boolean, and CBool unboxes it. Both arms are
            ' constants, so evaluating both is harmless, and the result always equals the Is
            ' Nothing test itself.
            Return CBool(IIf((Me.KodeTiket Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 1. Like index 0, a Nothing here reaches the array as
    ''' Nothing rather than DBNull.Value.
    ''' </summary>
    Private _KodePerjalanan As String = Nothing


    Public Property KodePerjalanan() As String
        Get
            Return Me._KodePerjalanan
        End Get
        Set(ByVal Value As String)
            ' A plain store with no link to any other field. Changing this value leaves every
            ' other property of the row as it was.
            Me._KodePerjalanan = Value
        End Set
    End Property

    Public ReadOnly Property KodePerjalananIsNull() As Boolean
        Get
            Return CBool(IIf((Me.KodePerjalanan Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 2, the last slot copied in unchanged. Any Nothing here
    ''' stays Nothing in the array.
    ''' </summary>
    Private _NomorBangku As String = Nothing


    Public Property NomorBangku() As String
        Get
            Return Me._NomorBangku
        End Get
        Set(ByVal Value As String)
            Me._NomorBangku = Value
        End Set
    End Property

    Public ReadOnly Property NomorBangkuIsNull() As Boolean
        Get
            ' When this returns True, RowArray index 2 holds Nothing, not DBNull.Value. Code that
            ' tests that slot against DBNull.Value will see a present value.
            Return CBool(IIf((Me.NomorBangku Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 3, the first slot that turns a missing value into
    ''' DBNull.Value. With NamaPenumpang Nothing, index 3 is DBNull.Value; with "" it is "".
    ''' </summary>
    Private _NamaPenumpang As String = Nothing


    Public Property NamaPenumpang() As String
        Get
            Return Me._NamaPenumpang
        End Get
        Set(ByVal Value As String)
            Me._NamaPenumpang = Value
        End Set
    End Property

    Public ReadOnly Property NamaPenumpangIsNull() As Boolean
        Get
            Return CBool(IIf((Me.NamaPenumpang Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 4. It is typed String, so the array carries exactly the
    ''' text assigned, with nothing parsed or reformatted.
    ''' </summary>
    Private _NoHP As String = Nothing


    Public Property NoHP() As String
        Get
            Return Me._NoHP
        End Get
        Set(ByVal Value As String)
            Me._NoHP = Value
        End Set
    End Property

    Public ReadOnly Property NoHPIsNull() As Boolean
        Get
            Return CBool(IIf((Me.NoHP Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Harga and the date and time fields are Nullable. For them, "Is Nothing" in the IsNull checks
    ''' and in RowArray tests whether a value is set, not whether a reference is null.
    ''' </summary>
    Private _Harga As system.Nullable(Of Decimal) = Nothing


    ''' <summary>
    ''' A Decimal assigned here converts implicitly to a set Nullable. Assigning Nothing clears it,
    ''' and HargaIsNull then returns True.
    ''' </summary>
    Public Property Harga() As system.Nullable(Of Decimal)
        Get
            Return Me._Harga
        End Get
        Set(ByVal Value As system.Nullable(Of Decimal))
            Me._Harga = Value
        End Set
    End Property

    Public ReadOnly Property HargaIsNull() As Boolean
        Get
            ' Zero is a set price, not a missing one. After Harga = 0, HasValue is True, so this
            ' returns False and RowArray index 5 holds a boxed Decimal 0, not DBNull.Value.
            Return CBool(IIf((Me.Harga Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 6. It is stored independently of TanggalScan (index 7) and
    ''' ScanTiketBy (index 8), so setting one of the three never fills in or clears the others.
    ''' </summary>
    Private _ScanTiket As String = Nothing


    Public Property ScanTiket() As String
        Get
            Return Me._ScanTiket
        End Get
        Set(ByVal Value As String)
            Me._ScanTiket = Value
        End Set
    End Property

    Public ReadOnly Property ScanTiketIsNull() As Boolean
        Get
            Return CBool(IIf((Me.ScanTiket Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 7. A set value reaches the array as a boxed DateTime,
    ''' exactly as assigned, and assigning Nothing returns it to unset.
    ''' </summary>
    Private _TanggalScan As system.Nullable(Of DateTime) = Nothing


    Public Property TanggalScan() As system.Nullable(Of DateTime)
        Get
            Return Me._TanggalScan
        End Get
        Set(ByVal Value As system.Nullable(Of DateTime))
            Me._TanggalScan = Value
        End Set
    End Property

    Public ReadOnly Property TanggalScanIsNull() As Boolean
        Get
            ' DateTime.MinValue is a set value. Assigning it makes this False and puts that
            ' DateTime in index 7; only Nothing yields DBNull.Value.
            Return CBool(IIf((Me.TanggalScan Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 8. No other property reads or derives from it.
    ''' </summary>
    Private _ScanTiketBy As String = Nothing


    Public Property ScanTiketBy() As String
        Get
            Return Me._ScanTiketBy
        End Get
        Set(ByVal Value As String)
            Me._ScanTiketBy = Value
        End Set
    End Property

    Public ReadOnly Property ScanTiketByIsNull() As Boolean
        Get
            Return CBool(IIf((Me.ScanTiketBy Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 9. Stored and returned exactly as assigned.
    ''' </summary>
    Private _KodePickup As String = Nothing


    Public Property KodePickup() As String
        Get
            Return Me._KodePickup
        End Get
        Set(ByVal Value As String)
            Me._KodePickup = Value
        End Set
    End Property

    Public ReadOnly Property KodePickupIsNull() As Boolean
        Get
            Return CBool(IIf((Me.KodePickup Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 10. The class does not compare it with KodePickup, so equal
    ''' or empty values in both are kept as given.
    ''' </summary>
    Private _KodeDestinasi As String = Nothing


    Public Property KodeDestinasi() As String
        Get
            Return Me._KodeDestinasi
        End Get
        Set(ByVal Value As String)
            Me._KodeDestinasi = Value
        End Set
    End Property

    Public ReadOnly Property KodeDestinasiIsNull() As Boolean
        Get
            Return CBool(IIf((Me.KodeDestinasi Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 11.
    ''' </summary>
    Private _KodeAgen As String = Nothing


    Public Property KodeAgen() As String
        Get
            Return Me._KodeAgen
        End Get
        Set(ByVal Value As String)
            Me._KodeAgen = Value
        End Set
    End Property

    Public ReadOnly Property KodeAgenIsNull() As Boolean
        Get
            Return CBool(IIf((Me.KodeAgen Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 12. It is independent of TanggalScanCP (index 13) and
    ''' ScanCheckPointBy (index 14).
    ''' </summary>
    Private _ScanCheckPoint As String = Nothing


    Public Property ScanCheckPoint() As String
        Get
            Return Me._ScanCheckPoint
        End Get
        Set(ByVal Value As String)
            Me._ScanCheckPoint = Value
        End Set
    End Property

    Public ReadOnly Property ScanCheckPointIsNull() As Boolean
        Get
            Return CBool(IIf((Me.ScanCheckPoint Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 13. It behaves like TanggalScan: a boxed DateTime when set,
    ''' DBNull.Value when Nothing.
    ''' </summary>
    Private _TanggalScanCP As system.Nullable(Of DateTime) = Nothing


    Public Property TanggalScanCP() As system.Nullable(Of DateTime)
        Get
            Return Me._TanggalScanCP
        End Get
        Set(ByVal Value As system.Nullable(Of DateTime))
            Me._TanggalScanCP = Value
        End Set
    End Property

    Public ReadOnly Property TanggalScanCPIsNull() As Boolean
        Get
            Return CBool(IIf((Me.TanggalScanCP Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 14.
    ''' </summary>
    Private _ScanCheckPointBy As String = Nothing


    Public Property ScanCheckPointBy() As String
        Get
            Return Me._ScanCheckPointBy
        End Get
        Set(ByVal Value As String)
            Me._ScanCheckPointBy = Value
        End Set
    End Property

    Public ReadOnly Property ScanCheckPointByIsNull() As Boolean
        Get
            Return CBool(IIf((Me.ScanCheckPointBy Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 15. It is independent of TanggalScanKM (index 16) and
    ''' ScanKuponMakanBy (index 17).
    ''' </summary>
    Private _ScanKuponMakan As String = Nothing


    Public Property ScanKuponMakan() As String
        Get
            Return Me._ScanKuponMakan
        End Get
        Set(ByVal Value As String)
            Me._ScanKuponMakan = Value
        End Set
    End Property

    Public ReadOnly Property ScanKuponMakanIsNull() As Boolean
        Get
            Return CBool(IIf((Me.ScanKuponMakan Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 16. When set it is boxed as a DateTime in the array; when
    ''' Nothing it becomes DBNull.Value.
    ''' </summary>
    Private _TanggalScanKM As system.Nullable(Of DateTime) = Nothing


    Public Property TanggalScanKM() As system.Nullable(Of DateTime)
        Get
            Return Me._TanggalScanKM
        End Get
        Set(ByVal Value As system.Nullable(Of DateTime))
            Me._TanggalScanKM = Value
        End Set
    End Property

    Public ReadOnly Property TanggalScanKMIsNull() As Boolean
        Get
            Return CBool(IIf((Me.TanggalScanKM Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 17.
    ''' </summary>
    Private _ScanKuponMakanBy As String = Nothing


    Public Property ScanKuponMakanBy() As String
        Get
            Return Me._ScanKuponMakanBy
        End Get
        Set(ByVal Value As String)
            Me._ScanKuponMakanBy = Value
        End Set
    End Property

    Public ReadOnly Property ScanKuponMakanByIsNull() As Boolean
        Get
            Return CBool(IIf((Me.ScanKuponMakanBy Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 18. It is typed String, so the array carries whatever text
    ''' is assigned; the class does not convert it to a Boolean or a number.
    ''' </summary>
    Private _Refund As String = Nothing


    Public Property Refund() As String
        Get
            Return Me._Refund
        End Get
        Set(ByVal Value As String)
            Me._Refund = Value
        End Set
    End Property

    Public ReadOnly Property RefundIsNull() As Boolean
        Get
            Return CBool(IIf((Me.Refund Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 19. It is a String, unlike CO at index 20, which holds a
    ''' Nullable DateTime.
    ''' </summary>
    Private _CB As String = Nothing


    Public Property CB() As String
        Get
            Return Me._CB
        End Get
        Set(ByVal Value As String)
            Me._CB = Value
        End Set
    End Property

    Public ReadOnly Property CBIsNull() As Boolean
        Get
            Return CBool(IIf((Me.CB Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 20. It uses the same set-or-missing rule as the other
    ''' Nullable DateTime fields.
    ''' </summary>
    Private _CO As system.Nullable(Of DateTime) = Nothing


    Public Property CO() As system.Nullable(Of DateTime)
        Get
            Return Me._CO
        End Get
        Set(ByVal Value As system.Nullable(Of DateTime))
            Me._CO = Value
        End Set
    End Property

    Public ReadOnly Property COIsNull() As Boolean
        Get
            Return CBool(IIf((Me.CO Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 21. It is a String, like CB.
    ''' </summary>
    Private _MB As String = Nothing


    Public Property MB() As String
        Get
            Return Me._MB
        End Get
        Set(ByVal Value As String)
            Me._MB = Value
        End Set
    End Property

    Public ReadOnly Property MBIsNull() As Boolean
        Get
            Return CBool(IIf((Me.MB Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 22, a Nullable DateTime like CO.
    ''' </summary>
    Private _MO As system.Nullable(Of DateTime) = Nothing


    Public Property MO() As system.Nullable(Of DateTime)
        Get
            Return Me._MO
        End Get
        Set(ByVal Value As system.Nullable(Of DateTime))
            Me._MO = Value
        End Set
    End Property

    Public ReadOnly Property MOIsNull() As Boolean
        Get
            Return CBool(IIf((Me.MO Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 23. The class places no constraint on it, and empty text is
    ''' kept as "".
    ''' </summary>
    Private _BookingId As String = Nothing


    Public Property BookingId() As String
        Get
            Return Me._BookingId
        End Get
        Set(ByVal Value As String)
            Me._BookingId = Value
        End Set
    End Property

    Public ReadOnly Property BookingIdIsNull() As Boolean
        Get
            Return CBool(IIf((Me.BookingId Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 24. Any string is accepted; the class checks it against no
    ''' fixed set of values.
    ''' </summary>
    Private _BookingStatus As String = Nothing


    Public Property BookingStatus() As String
        Get
            Return Me._BookingStatus
        End Get
        Set(ByVal Value As String)
            Me._BookingStatus = Value
        End Set
    End Property

    Public ReadOnly Property BookingStatusIsNull() As Boolean
        Get
            Return CBool(IIf((Me.BookingStatus Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 25.
    ''' </summary>
    Private _IdentityNo As String = Nothing


    Public Property IdentityNo() As String
        Get
            Return Me._IdentityNo
        End Get
        Set(ByVal Value As String)
            Me._IdentityNo = Value
        End Set
    End Property

    Public ReadOnly Property IdentityNoIsNull() As Boolean
        Get
            Return CBool(IIf((Me.IdentityNo Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 26. It is stored separately from IdentityNo, and the class
    ''' never checks the two together.
    ''' </summary>
    Private _IdentityType As String = Nothing


    Public Property IdentityType() As String
        Get
            Return Me._IdentityType
        End Get
        Set(ByVal Value As String)
            Me._IdentityType = Value
        End Set
    End Property

    Public ReadOnly Property IdentityTypeIsNull() As Boolean
        Get
            Return CBool(IIf((Me.IdentityType Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' IdMenuMakanan is a plain Integer, not Nullable, so it has no unset state. Its starting value
    ''' of 0 cannot be told apart from a 0 that a caller assigned.
    ''' </summary>
    Private _IdMenuMakanan As Integer = 0


    ''' <summary>
    ''' Backing property for RowArray index 27. This is the only value-typed slot with no unset
    ''' state, so index 27 is always a boxed Integer.
    ''' </summary>
    Public Property IdMenuMakanan() As Integer
        Get
            Return Me._IdMenuMakanan
        End Get
        Set(ByVal Value As Integer)
            Me._IdMenuMakanan = Value
        End Set
    End Property

    Public ReadOnly Property IdMenuMakananIsNull() As Boolean
        Get
            ' CObj boxes the Integer, and a boxed value is never Nothing, so this returns False
            ' for every value, including the starting 0. RowArray's matching test for index 27
            ' therefore always takes the boxed-Integer arm.
            Return CBool(IIf((CObj(Me.IdMenuMakanan) Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 28.
    ''' </summary>
    Private _PaymentNo As String = Nothing


    Public Property PaymentNo() As String
        Get
            Return Me._PaymentNo
        End Get
        Set(ByVal Value As String)
            Me._PaymentNo = Value
        End Set
    End Property

    Public ReadOnly Property PaymentNoIsNull() As Boolean
        Get
            Return CBool(IIf((Me.PaymentNo Is Nothing), True, False))
        End Get
    End Property
    ''' <summary>
    ''' Backing field for RowArray index 29, the last slot. A new column added after it becomes
    ''' index 30, and the array grows to 31 elements.
    ''' </summary>
    Private _PaymentDate As system.Nullable(Of DateTime) = Nothing


    Public Property PaymentDate() As system.Nullable(Of DateTime)
        Get
            Return Me._PaymentDate
        End Get
        Set(ByVal Value As system.Nullable(Of DateTime))
            Me._PaymentDate = Value
        End Set
    End Property

    Public ReadOnly Property PaymentDateIsNull() As Boolean
        Get
            ' This uses the same test RowArray applies to index 29: True here means index 29 is
            ' DBNull.Value, and False means it is a boxed DateTime.
            Return CBool(IIf((Me.PaymentDate Is Nothing), True, False))
        End Get
    End Property

    ''' <summary>
    ''' Builds a new 30-element array on every read, so changes to the array do not reach this row.
    ''' The positions follow declaration order, from KodeTiket at index 0 to PaymentDate at index
    ''' 29. Any code that reads the array by position has to change if an entry is added, removed or
    ''' moved here.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' KodeTiket, KodePerjalanan and NomorBangku go in unchanged, so a Nothing in those
            ' three slots stays Nothing instead of becoming DBNull.Value like every later slot.
            ' IIf is an ordinary function, so both arms are evaluated before the test is applied.
            ' Each arm must therefore stay valid when the value is Nothing: CType(Nothing, Object)
            ' gives Nothing without throwing, but an arm such as Me.Harga.Value would throw for a
            ' missing price. A set Nullable boxes to its underlying type, so Harga = 150000 puts a
            ' boxed Decimal 150000 in index 5, not a Nullable wrapper.
            Return New Object() {Me.KodeTiket, Me.KodePerjalanan, Me.NomorBangku, IIf((Me.NamaPenumpang Is Nothing),
                                                                                      DBNull.Value,
                                                                                      CType(Me.NamaPenumpang, Object)),
                                 IIf((Me.NoHP Is Nothing),
                                     DBNull.Value,
                                     CType(Me.NoHP, Object)),
                                 IIf((Me.Harga Is Nothing),
                                     DBNull.Value,
                                     CType(Me.Harga, Object)),
                                 IIf((Me.ScanTiket Is Nothing),
                                     DBNull.Value,
                                     CType(Me.ScanTiket, Object)),
                                 IIf((Me.TanggalScan Is Nothing),
                                     DBNull.Value,
                                     CType(Me.TanggalScan, Object)),
                                 IIf((Me.ScanTiketBy Is Nothing),
                                     DBNull.Value,
                                     CType(Me.ScanTiketBy, Object)),
                                 IIf((Me.KodePickup Is Nothing),
                                     DBNull.Value,
                                     CType(Me.KodePickup, Object)),
                                 IIf((Me.KodeDestinasi Is Nothing),
                                     DBNull.Value,
                                     CType(Me.KodeDestinasi, Object)),
                                 IIf((Me.KodeAgen Is Nothing),
                                     DBNull.Value,
                                     CType(Me.KodeAgen, Object)),
                                 IIf((Me.ScanCheckPoint Is Nothing),
                                     DBNull.Value,
                                     CType(Me.ScanCheckPoint, Object)),
                                 IIf((Me.TanggalScanCP Is Nothing),
                                     DBNull.Value,
                                     CType(Me.TanggalScanCP, Object)),
                                 IIf((Me.ScanCheckPointBy Is Nothing),
                                     DBNull.Value,
                                     CType(Me.ScanCheckPointBy, Object)),
                                 IIf((Me.ScanKuponMakan Is Nothing),
                                     DBNull.Value,
                                     CType(Me.ScanKuponMakan, Object)),
                                 IIf((Me.TanggalScanKM Is Nothing),
                                     DBNull.Value,
                                     CType(Me.TanggalScanKM, Object)),
                                 IIf((Me.ScanKuponMakanBy Is Nothing),
                                     DBNull.Value,
                                     CType(Me.ScanKuponMakanBy, Object)),
                                 IIf((Me.Refund Is Nothing),
                                     DBNull.Value,
                                     CType(Me.Refund, Object)),
                                 IIf((Me.CB Is Nothing),
                                     DBNull.Value,
                                     CType(Me.CB, Object)),
                                 IIf((Me.CO Is Nothing),
                                     DBNull.Value,
                                     CType(Me.CO, Object)),
                                 IIf((Me.MB Is Nothing),
                                     DBNull.Value,
                                     CType(Me.MB, Object)),
                                 IIf((Me.MO Is Nothing),
                                     DBNull.Value,
                                     CType(Me.MO, Object)),
                                 IIf((Me.BookingId Is Nothing),
                                     DBNull.Value,
                                     CType(Me.BookingId, Object)),
                                 IIf((Me.BookingStatus Is Nothing),
                                     DBNull.Value,
                                     CType(Me.BookingStatus, Object)),
                                 IIf((Me.IdentityNo Is Nothing),
                                     DBNull.Value,
                                     CType(Me.IdentityNo, Object)),
                                 IIf((Me.IdentityType Is Nothing),
                                     DBNull.Value,
                                     CType(Me.IdentityType, Object)),
                                 IIf((CObj(Me.IdMenuMakanan) Is Nothing),
                                     DBNull.Value,
                                     CType(Me.IdMenuMakanan, Object)),
                                 IIf((Me.PaymentNo Is Nothing),
                                     DBNull.Value,
                                     CType(Me.PaymentNo, Object)),
                                 IIf((Me.PaymentDate Is Nothing),
                                     DBNull.Value,
                                     CType(Me.PaymentDate, Object))}
        End Get
    End Property
End Class
