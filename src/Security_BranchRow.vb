' Holds one branch record as fourteen settable values: twelve strings and two nullable DateTime
' values (CO and MO). Each value has its own backing field and an IsNull property that reports
' whether it is Nothing. RowArray then packs all fourteen values into an object array in a fixed
' column order, ready for row-based use. Option Strict Off is needed here because IIf returns
' Object, and the IsNull getters and RowArray depend on implicit late conversion of that result.
Option Strict Off
Imports System
Imports System.ServiceModel
Imports System.ComponentModel
Public Class Security_BranchRow
    ''' <summary>
    ''' Every backing field starts as Nothing, so a new row reports IsNull as True for every value
    ''' until a setter is called.
    ''' </summary>
    Private _BranchCode As String = Nothing
    Public Property BranchCode() As String
        Get
            Return Me._BranchCode
        End Get
        Set(ByVal value As String)
            Me._BranchCode = value
        End Set
    End Property
    ''' <summary>
    ''' Only Nothing counts as null, so an empty string "" gives False. The IIf result is an Object
    ''' that becomes Boolean through the implicit conversion Option Strict Off allows.
    ''' </summary>
    Public ReadOnly Property BranchCodeIsNull() As Boolean
        Get
            Return IIf(Me.BranchCode Is Nothing, True, False)
        End Get
    End Property
    Private _BranchName As String = Nothing
    ''' <summary>
    ''' The setters do no validation or trimming, and any string, including Nothing, is stored
    ''' unchanged.
    ''' </summary>
    Public Property BranchName() As String
        Get
            Return Me._BranchName
        End Get
        Set(ByVal value As String)
            Me._BranchName = value
        End Set
    End Property
    Public ReadOnly Property BranchNameIsNull() As Boolean
        Get
            Return IIf(Me.BranchName Is Nothing, True, False)
        End Get
    End Property
    Private _CompanyCode As String = Nothing
    Public Property CompanyCode() As String
        Get
            Return Me._CompanyCode
        End Get
        Set(ByVal value As String)
            Me._CompanyCode = value
        End Set
    End Property
    Public ReadOnly Property CompanyCodeIsNull() As Boolean
        Get
            Return IIf(Me.CompanyCode Is Nothing, True, False)
        End Get
    End Property
    Private _Address1 As String = Nothing
    Public Property Address1() As String
        Get
            Return Me._Address1
        End Get
        Set(ByVal value As String)
            Me._Address1 = value
        End Set
    End Property
    Public ReadOnly Property Address1IsNull() As Boolean
        Get
            Return IIf(Me.Address1 Is Nothing, True, False)
        End Get
    End Property
    Private _Address2 As String = Nothing
    Public Property Address2() As String
        Get
            Return Me._Address2
        End Get
        Set(ByVal value As String)
            Me._Address2 = value
        End Set
    End Property
    Public ReadOnly Property Address2IsNull() As Boolean
        Get
            Return IIf(Me.Address2 Is Nothing, True, False)
        End Get
    End Property
    Private _Phone1 As String = Nothing
    Public Property Phone1() As String
        Get
            Return Me._Phone1
        End Get
        Set(ByVal value As String)
            Me._Phone1 = value
        End Set
    End Property
    Public ReadOnly Property Phone1IsNull() As Boolean
        Get
            Return IIf(Me.Phone1 Is Nothing, True, False)
        End Get
    End Property
    Private _Phone2 As String = Nothing
    Public Property Phone2() As String
        Get
            Return Me._Phone2
        End Get
        Set(ByVal value As String)
            Me._Phone2 = value
        End Set
    End Property
    Public ReadOnly Property Phone2IsNull() As Boolean
        Get
            Return IIf(Me.Phone2 Is Nothing, True, False)
        End Get
    End Property
    Private _Info1 As String = Nothing
    Public Property Info1() As String
        Get
            Return Me._Info1
        End Get
        Set(ByVal value As String)
            Me._Info1 = value
        End Set
    End Property
    Public ReadOnly Property Info1IsNull() As Boolean
        Get
            Return IIf(Me.Info1 Is Nothing, True, False)
        End Get
    End Property
    Private _Info2 As String = Nothing
    Public Property Info2() As String
        Get
            Return Me._Info2
        End Get
        Set(ByVal value As String)
            Me._Info2 = value
        End Set
    End Property
    Public ReadOnly Property Info2IsNull() As Boolean
        Get
            Return IIf(Me.Info2 Is Nothing, True, False)
        End Get
    End Property
    Private _HeadOffice As String = Nothing
    Public Property HeadOffice() As String
        Get
            Return Me._HeadOffice
        End Get
        Set(ByVal value As String)
            Me._HeadOffice = value
        End Set
    End Property
    Public ReadOnly Property HeadOfficeIsNull() As Boolean
        Get
            Return IIf(Me.HeadOffice Is Nothing, True, False)
        End Get
    End Property
    Private _CB As String = Nothing
    Public Property CB() As String
        Get
            Return Me._CB
        End Get
        Set(ByVal value As String)
            Me._CB = value
        End Set
    End Property
    Public ReadOnly Property CBIsNull() As Boolean
        Get
            Return IIf(Me.CB Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Nullable(Of DateTime) lets this value be absent, which a plain DateTime could not express.
    ''' </summary>
    Private _CO As System.Nullable(Of DateTime) = Nothing
    Public Property CO() As System.Nullable(Of DateTime)
        Get
            Return Me._CO
        End Get
        Set(ByVal value As System.Nullable(Of DateTime))
            Me._CO = value
        End Set
    End Property
    ''' <summary>
    ''' For a Nullable, Is Nothing is True when the value has no DateTime, so this mirrors HasValue
    ''' being False.
    ''' </summary>
    Public ReadOnly Property COIsNull() As Boolean
        Get
            Return IIf(Me.CO Is Nothing, True, False)
        End Get
    End Property
    Private _MB As String = Nothing
    Public Property MB() As String
        Get
            Return Me._MB
        End Get
        Set(ByVal value As String)
            Me._MB = value
        End Set
    End Property
    Public ReadOnly Property MBIsNull() As Boolean
        Get
            Return IIf(Me.MB Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' Like CO, this starts with no value and stays that way until assigned.
    ''' </summary>
    Private _MO As System.Nullable(Of DateTime) = Nothing
    Public Property MO() As System.Nullable(Of DateTime)
        Get
            Return Me._MO
        End Get
        Set(ByVal value As System.Nullable(Of DateTime))
            Me._MO = value
        End Set
    End Property
    Public ReadOnly Property MOIsNull() As Boolean
        Get
            Return IIf(Me.MO Is Nothing, True, False)
        End Get
    End Property
    ''' <summary>
    ''' The array order is the column order: index 0 is BranchCode and index 13 is MO. Anyone
    ''' reading it by position depends on this order, so adding or reordering properties here shifts
    ''' every later index.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            ' CompanyCode, Address1 through HeadOffice, MB and MO are swapped to DBNull.Value when
            ' they are Nothing. BranchCode, BranchName, CB and CO are inserted as they are. For
            ' example, with BranchCode "B1", CompanyCode Nothing and MO set, index 0 is "B1",
            ' index 2 is DBNull.Value and index 13 is the boxed DateTime. IIf evaluates both
            ' branches every time, which is harmless here because the getters only read fields.
            Return {Me.BranchCode, Me.BranchName, IIf(Me.CompanyCode Is Nothing, DBNull.Value, Me.CompanyCode), IIf(Me.Address1 Is Nothing, DBNull.Value, Me.Address1), IIf(Me.Address2 Is Nothing, DBNull.Value, Me.Address2), IIf(Me.Phone1 Is Nothing, DBNull.Value, Me.Phone1), IIf(Me.Phone2 Is Nothing, DBNull.Value, Me.Phone2), IIf(Me.Info1 Is Nothing, DBNull.Value, Me.Info1), IIf(Me.Info2 Is Nothing, DBNull.Value, Me.Info2), IIf(Me.HeadOffice Is Nothing, DBNull.Value, Me.HeadOffice), Me.CB, Me.CO, IIf(Me.MB Is Nothing, DBNull.Value, Me.MB), IIf(Me.MO Is Nothing, DBNull.Value, Me.MO)}
        End Get
    End Property
End Class
