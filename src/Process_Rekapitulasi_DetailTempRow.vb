' Holds one row of nine values in memory: an Object-typed TempId, six strings and two nullable
' dates. Each value has a read-write property and a read-only IsNull companion that is True only
' while the value is Nothing. RowArray turns the current values into a nine-slot object array in
' declaration order, with DBNull.Value in place of every unset value after the first slot. No
' member depends on another being called first.
Imports System.Web
Imports System.ServiceModel.Web
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Runtime.Serialization.Json
Public Class Process_Rekapitulasi_DetailTempRow
    ''' <summary>
    ''' TempId is typed Object, so it accepts any value; TempIdIsNull checks only for Nothing, so a
    ''' stored DBNull.Value counts as present.
    ''' </summary>
    Private _TempId As Object = Nothing
    Private _TempGuid As String = Nothing
    Private _TempStatus As String = Nothing
    Private _NoPengiriman As String = Nothing
    Private _FlagRekapitulasi As String = Nothing
    Private _CB As String = Nothing
    ''' <summary>
    ''' CO and MO are Nullable(Of DateTime), so comparing them with Is Nothing is True exactly when
    ''' no date has been set.
    ''' </summary>
    Private _CO As Nullable(Of DateTime) = Nothing
    Private _MB As String = Nothing
    Private _MO As Nullable(Of DateTime) = Nothing

    Public Property TempId As Object
        Get
            Return Me._TempId
        End Get
        Set(value As Object)
            Me._TempId = value
        End Set
    End Property
    ''' <summary>
    ''' Each IsNull companion reads through the public getter rather than the backing field, so it
    ''' always reflects the value the property currently returns.
    ''' </summary>
    Public ReadOnly Property TempIdIsNull As Boolean
        Get
            Return Me.TempId Is Nothing
        End Get
    End Property
    Public Property TempGuid As String
        Get
            Return Me._TempGuid
        End Get
        Set(value As String)
            Me._TempGuid = value
        End Set
    End Property
    Public ReadOnly Property TempGuidIsNull As Boolean
        Get
            Return Me.TempGuid Is Nothing
        End Get
    End Property
    Public Property TempStatus As String
        Get
            Return Me._TempStatus
        End Get
        Set(value As String)
            Me._TempStatus = value
        End Set
    End Property
    Public ReadOnly Property TempStatusIsNull As Boolean
        Get
            Return Me.TempStatus Is Nothing
        End Get
    End Property
    Public Property NoPengiriman As String
        Get
            Return Me._NoPengiriman
        End Get
        Set(value As String)
            Me._NoPengiriman = value
        End Set
    End Property
    Public ReadOnly Property NoPengirimanIsNull As Boolean
        Get
            Return Me.NoPengiriman Is Nothing
        End Get
    End Property
    Public Property FlagRekapitulasi As String
        Get
            Return Me._FlagRekapitulasi
        End Get
        Set(value As String)
            Me._FlagRekapitulasi = value
        End Set
    End Property
    Public ReadOnly Property FlagRekapitulasiIsNull As Boolean
        Get
            Return Me.FlagRekapitulasi Is Nothing
        End Get
    End Property
    Public Property CB As String
        Get
            Return Me._CB
        End Get
        Set(value As String)
            Me._CB = value
        End Set
    End Property
    Public ReadOnly Property CBIsNull As Boolean
        Get
            Return Me.CB Is Nothing
        End Get
    End Property
    Public Property CO As Nullable(Of DateTime)
        Get
            Return Me._CO
        End Get
        Set(value As Nullable(Of DateTime))
            Me._CO = value
        End Set
    End Property
    Public ReadOnly Property COIsNull As Boolean
        Get
            Return Me.CO Is Nothing
        End Get
    End Property
    Public Property MB As String
        Get
            Return Me._MB
        End Get
        Set(value As String)
            Me._MB = value
        End Set
    End Property
    Public ReadOnly Property MBIsNull As Boolean
        Get
            Return Me.MB Is Nothing
        End Get
    End Property
    Public Property MO As Nullable(Of DateTime)
        Get
            Return Me._MO
        End Get
        Set(value As Nullable(Of DateTime))
            Me._MO = value
        End Set
    End Property
    Public ReadOnly Property MOIsNull As Boolean
        Get
            Return Me.MO Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' A new array is built on every read, so changing its elements does not alter this object, and
    ''' later property changes do not reach an array already taken.
    ''' </summary>
    Public ReadOnly Property RowArray As Object()
        Get
            ' Slot 0 is always Nothing, whatever TempId holds, while slots 1 to 8 follow TempGuid
            ' through MO. For example, TempStatus = "A" with every other value unset gives
            ' {Nothing, DBNull, "A", DBNull, DBNull, DBNull, DBNull, DBNull, DBNull}. A set CO or
            ' MO is placed as its boxed DateTime.
            Return New Object() {
                Nothing,
                IIf(Me.TempGuid Is Nothing, DBNull.Value, CType(Me.TempGuid, Object)),
                IIf(Me.TempStatus Is Nothing, DBNull.Value, CType(Me.TempStatus, Object)),
                IIf(Me.NoPengiriman Is Nothing, DBNull.Value, CType(Me.NoPengiriman, Object)),
                IIf(Me.FlagRekapitulasi Is Nothing, DBNull.Value, CType(Me.FlagRekapitulasi, Object)),
                IIf(Me.CB Is Nothing, DBNull.Value, CType(Me.CB, Object)),
                IIf(Me.CO Is Nothing, DBNull.Value, CType(Me.CO, Object)),
                IIf(Me.MB Is Nothing, DBNull.Value, CType(Me.MB, Object)),
                IIf(Me.MO Is Nothing, DBNull.Value, CType(Me.MO, Object))
            }
        End Get
    End Property
End Class
