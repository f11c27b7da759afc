' Holds one record's values in nine private fields. Each field has a read/write property and a
' matching read-only IsNull flag. RowArray reads the properties and packs them into a fixed-order
' object array. Nothing passes through unchanged for the first three slots, but becomes
' DBNull.Value for the remaining six.
Option Strict Off
Option Explicit On

Public Class Security_AbsensiDriverRow

    Private _KodeAbsen As String = Nothing

    Private _UserId As String = Nothing

    ''' <summary>
    ''' Nullable date, so an unset value is Nothing rather than the minimum Date.
    ''' </summary>
    Private _AbsenDate As Global.System.Nullable(Of Date) = Nothing

    Private _ImageFileName As String = Nothing

    Private _Latitude As String = Nothing

    Private _Longitude As String = Nothing

    Private _Address As String = Nothing

    Private _CB As String = Nothing

    Private _CO As Global.System.Nullable(Of Date) = Nothing

    Public Property KodeAbsen() As String
        Get
            Return Me._KodeAbsen
        End Get
        Set
            Me._KodeAbsen = value
        End Set
    End Property

    Public ReadOnly Property KodeAbsenIsNull() As Boolean
        Get
            ' Only Nothing yields True; any assigned string reports False whatever its content.
            ' Every other IsNull property follows this same pattern.
            Return CBool(IIf((Me.KodeAbsen Is Nothing), True, False))
        End Get
    End Property

    Public Property UserId() As String
        Get
            Return Me._UserId
        End Get
        Set
            Me._UserId = value
        End Set
    End Property

    Public ReadOnly Property UserIdIsNull() As Boolean
        Get
            Return CBool(IIf((Me.UserId Is Nothing), True, False))
        End Get
    End Property

    Public Property AbsenDate() As Global.System.Nullable(Of Date)
        Get
            Return Me._AbsenDate
        End Get
        Set
            Me._AbsenDate = value
        End Set
    End Property

    Public ReadOnly Property AbsenDateIsNull() As Boolean
        Get
            ' For a Nullable(Of Date), Is Nothing is True exactly when the value has no HasValue,
            ' so an assigned date of any kind reports False.
            Return CBool(IIf((Me.AbsenDate Is Nothing), True, False))
        End Get
    End Property

    Public Property ImageFileName() As String
        Get
            Return Me._ImageFileName
        End Get
        Set
            Me._ImageFileName = value
        End Set
    End Property

    Public ReadOnly Property ImageFileNameIsNull() As Boolean
        Get
            Return CBool(IIf((Me.ImageFileName Is Nothing), True, False))
        End Get
    End Property

    Public Property Latitude() As String
        Get
            Return Me._Latitude
        End Get
        Set
            Me._Latitude = value
        End Set
    End Property

    Public ReadOnly Property LatitudeIsNull() As Boolean
        Get
            Return CBool(IIf((Me.Latitude Is Nothing), True, False))
        End Get
    End Property

    Public Property Longitude() As String
        Get
            Return Me._Longitude
        End Get
        Set
            Me._Longitude = value
        End Set
    End Property

    Public ReadOnly Property LongitudeIsNull() As Boolean
        Get
            Return CBool(IIf((Me.Longitude Is Nothing), True, False))
        End Get
    End Property

    Public Property Address() As String
        Get
            Return Me._Address
        End Get
        Set
            Me._Address = value
        End Set
    End Property

    Public ReadOnly Property AddressIsNull() As Boolean
        Get
            Return CBool(IIf((Me.Address Is Nothing), True, False))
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
            Return CBool(IIf((Me.CB Is Nothing), True, False))
        End Get
    End Property

    Public Property CO() As Global.System.Nullable(Of Date)
        Get
            Return Me._CO
        End Get
        Set
            Me._CO = value
        End Set
    End Property

    Public ReadOnly Property COIsNull() As Boolean
        Get
            Return CBool(IIf((Me.CO Is Nothing), True, False))
        End Get
    End Property

    ''' <summary>
    ''' Slot order is fixed and positional: 0 KodeAbsen, 1 UserId, 2 AbsenDate, 3 ImageFileName, 4
    ''' Latitude, 5 Longitude, 6 Address, 7 CB, 8 CO, so consumers depend on it.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' Slots 0 to 2 are placed as-is, so an unset value there stays Nothing; slots 3 to 8
            ' substitute DBNull.Value. For example, with Latitude unset and Address set, index 4
            ' holds DBNull.Value and index 6 holds the Address string. IIf evaluates both
            ' branches, which is harmless here because the casts cannot throw.
            Return New Object() {Me.KodeAbsen, Me.UserId, Me.AbsenDate, IIf((Me.ImageFileName Is Nothing), Global.System.DBNull.Value, CType(Me.ImageFileName, Object)), IIf((Me.Latitude Is Nothing), Global.System.DBNull.Value, CType(Me.Latitude, Object)), IIf((Me.Longitude Is Nothing), Global.System.DBNull.Value, CType(Me.Longitude, Object)), IIf((Me.Address Is Nothing), Global.System.DBNull.Value, CType(Me.Address, Object)), IIf((Me.CB Is Nothing), Global.System.DBNull.Value, CType(Me.CB, Object)), IIf((Me.CO Is Nothing), Global.System.DBNull.Value, CType(Me.CO, Object))}
        End Get
    End Property
End Class
