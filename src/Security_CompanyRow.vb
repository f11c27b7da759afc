''' <summary>
''' Holds one company record as properties that start as Nothing, each paired with a read-only flag
''' that is True only while that value is Nothing. RowArray reads all thirteen values at call time
''' and packs them into an object array in declaration order, turning Nothing into DBNull.Value for
''' most columns. Properties are independent, so they can be set in any order before RowArray is
''' read.
''' </summary>
Public Class Security_CompanyRow
    Public Property CompanyCode() As [String] = Nothing
    ''' <summary>
    ''' The flag tests only for Nothing, so an empty string counts as present and gives False.
    ''' </summary>
    Public ReadOnly Property CompanyCodeIsNull() As Boolean
        Get
            Return If(CompanyCode Is Nothing, True, False)
        End Get
    End Property

    Public Property CompanyName() As [String] = Nothing
    Public ReadOnly Property CompanyNameIsNull() As Boolean
        Get
            Return If(CompanyName Is Nothing, True, False)
        End Get
    End Property

    Public Property Address1() As [String] = Nothing
    Public ReadOnly Property Address1IsNull() As Boolean
        Get
            Return If(Address1 Is Nothing, True, False)
        End Get
    End Property

    Public Property Address2() As [String] = Nothing
    Public ReadOnly Property Address2IsNull() As Boolean
        Get
            Return If(Address2 Is Nothing, True, False)
        End Get
    End Property

    Public Property Phone1() As [String] = Nothing
    Public ReadOnly Property Phone1IsNull() As Boolean
        Get
            Return If(Phone1 Is Nothing, True, False)
        End Get
    End Property

    Public Property Phone2() As [String] = Nothing
    Public ReadOnly Property Phone2IsNull() As Boolean
        Get
            Return If(Phone2 Is Nothing, True, False)
        End Get
    End Property

    Public Property Info1() As [String] = Nothing
    Public ReadOnly Property Info1IsNull() As Boolean
        Get
            Return If(Info1 Is Nothing, True, False)
        End Get
    End Property

    Public Property Info2() As [String] = Nothing
    Public ReadOnly Property Info2IsNull() As Boolean
        Get
            Return If(Info2 Is Nothing, True, False)
        End Get
    End Property

    Public Property HoldingCompany() As [String] = Nothing
    Public ReadOnly Property HoldingCompanyIsNull() As Boolean
        Get
            Return If(HoldingCompany Is Nothing, True, False)
        End Get
    End Property

    Public Property CB() As [String] = Nothing
    Public ReadOnly Property CBIsNull() As Boolean
        Get
            Return If(CB Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Nullable DateTime: "CO Is Nothing" is True exactly when CO has no value, so COIsNull matches
    ''' Not CO.HasValue.
    ''' </summary>
    Public Property CO() As Nullable(Of DateTime) = Nothing
    Public ReadOnly Property COIsNull() As Boolean
        Get
            Return If(CO Is Nothing, True, False)
        End Get
    End Property

    Public Property MB() As [String] = Nothing
    Public ReadOnly Property MBIsNull() As Boolean
        Get
            Return If(MB Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' MO works like CO, and RowArray boxes a set MO as a plain DateTime.
    ''' </summary>
    Public Property MO() As Nullable(Of DateTime) = Nothing
    Public ReadOnly Property MOIsNull() As Boolean
        Get
            Return If(MO Is Nothing, True, False)
        End Get
    End Property

    Public ReadOnly Property RowArray() As Object()
        Get
            ' CompanyCode, CompanyName, CB and CO are placed without the DBNull check, so a
            ' missing one appears as Nothing rather than DBNull.Value. Every other column is
            ' checked. For example, with Address1 unset and Phone1 = "x", index 2 holds
            ' DBNull.Value and index 4 holds "x". Index 12 is MO.
            Return New Object() {CompanyCode, CompanyName, If(Address1 Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(Address1, Object)), If(Address2 Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(Address2, Object)), If(Phone1 Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(Phone1, Object)), If(Phone2 Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(Phone2, Object)), If(Info1 Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(Info1, Object)), If(Info2 Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(Info2, Object)), If(HoldingCompany Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(HoldingCompany, Object)), CB, _
                CO, If(MB Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(MB, Object)), If(MO Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(MO, Object))}
        End Get
    End Property
End Class
