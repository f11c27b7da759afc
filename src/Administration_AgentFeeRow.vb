''' <summary>
''' Holds one row of agent fee data in five nullable fields, each paired with an IsNull flag that is
''' True only when that field is Nothing. RowArray packs the fields into an object array in a fixed
''' order: KodeAgen, TipeBusHelper, Komisi, PotonganMakanan, Sales. It swaps DBNull.Value in for
''' missing values in the last three positions only.
''' </summary>
Public Class Administration_AgentFeeRow
    Private _KodeAgen As String

    Private _TipeBusHelper As String

    Private _Komisi As Nullable(Of Decimal)

    Private _PotonganMakanan As String

    Private _Sales As Nullable(Of Decimal)

    Public Property KodeAgen() As String
        Get
            Return Me._KodeAgen
        End Get
        Set(value As String)
            Me._KodeAgen = value
        End Set
    End Property

    Public ReadOnly Property KodeAgenIsNull() As Boolean
        Get
            Return CBool(IIf((Me.KodeAgen Is Nothing), True, False))
        End Get
    End Property

    Public Property TipeBusHelper() As String
        Get
            Return Me._TipeBusHelper
        End Get
        Set(value As String)
            Me._TipeBusHelper = value
        End Set
    End Property

    Public ReadOnly Property TipeBusHelperIsNull() As Boolean
        Get
            Return CBool(IIf((Me.TipeBusHelper Is Nothing), True, False))
        End Get
    End Property

    Public Property Komisi() As Nullable(Of Decimal)
        Get
            Return Me._Komisi
        End Get
        Set(value As Nullable(Of Decimal))
            Me._Komisi = value
        End Set
    End Property

    Public ReadOnly Property KomisiIsNull() As Boolean
        Get
            ' A Nullable(Of Decimal) is Nothing only when it has no value, so a Komisi of 0 still
            ' counts as present.
            Return CBool(IIf((Me.Komisi Is Nothing), True, False))
        End Get
    End Property

    Public Property PotonganMakanan() As String
        Get
            Return Me._PotonganMakanan
        End Get
        Set(value As String)
            Me._PotonganMakanan = value
        End Set
    End Property

    Public ReadOnly Property PotonganMakananIsNull() As Boolean
        Get
            Return CBool(IIf((Me.PotonganMakanan Is Nothing), True, False))
        End Get
    End Property

    Public Property Sales() As Nullable(Of Decimal)
        Get
            Return Me._Sales
        End Get
        Set(value As Nullable(Of Decimal))
            Me._Sales = value
        End Set
    End Property


    Public ReadOnly Property SalesIsNull() As Boolean
        Get
            Return CBool(IIf((Me.Sales Is Nothing), True, False))
        End Get
    End Property


    Public ReadOnly Property RowArray() As Object()
        Get
            ' Consumers read by position, so the element order must stay fixed. KodeAgen and
            ' TipeBusHelper go in unchanged, so when missing they appear as Nothing, not
            ' DBNull.Value. For example, with Komisi unset and Sales set to 1500, the array ends
            ' {DBNull.Value, PotonganMakanan, 1500D}.
            Return New Object() {Me.KodeAgen, Me.TipeBusHelper, IIf((Me.Komisi Is Nothing), System.DBNull.Value, Me.Komisi), IIf((Me.PotonganMakanan Is Nothing), System.DBNull.Value, Me.PotonganMakanan), IIf((Me.Sales Is Nothing), System.DBNull.Value, Me.Sales)}
        End Get
    End Property


End Class
