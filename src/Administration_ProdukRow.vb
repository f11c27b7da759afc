''' <summary>
''' Holds one product record as seven nullable fields, each with an IsNull check, and packs them
''' into an object array that marks unset values with DBNull.
''' </summary>
Public Class Administration_ProdukRow

    ''' <summary>
    ''' Every field starts as Nothing, so a new instance reports each IsNull property as True until
    ''' that field is assigned.
    ''' </summary>
    Public Property KodeProduk As String = Nothing
    Public ReadOnly Property KodeProdukIsNull As Boolean
        Get
            ' IIf returns an Object holding True or False, which is converted back to Boolean on
            ' return; every IsNull property below uses the same pattern.
            Return IIf(KodeProduk Is Nothing, True, False)
        End Get
    End Property

    Public Property NamaProduk As String = Nothing
    Public ReadOnly Property NamaProdukIsNull As Boolean
        Get
            Return IIf(NamaProduk Is Nothing, True, False)
        End Get
    End Property

    Public Property Flag As String = Nothing
    Public ReadOnly Property FlagIsNull As Boolean
        Get
            Return IIf(Flag Is Nothing, True, False)
        End Get
    End Property

    Public Property CB As String = Nothing
    Public ReadOnly Property CBIsNull As Boolean
        Get
            Return IIf(CB Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Because this is a nullable Date, Nothing means no value rather than Date.MinValue, which
    ''' lets COIsNull detect it.
    ''' </summary>
    Public Property CO As Date? = Nothing
    Public ReadOnly Property COIsNull As Boolean
        Get
            Return IIf(CO Is Nothing, True, False)
        End Get
    End Property

    Public Property MB As String = Nothing
    Public ReadOnly Property MBIsNull As Boolean
        Get
            Return IIf(MB Is Nothing, True, False)
        End Get
    End Property

    Public Property MO As Date? = Nothing
    Public ReadOnly Property MOIsNull As Boolean
        Get
            Return IIf(MO Is Nothing, True, False)
        End Get
    End Property

    ''' <summary>
    ''' The order is fixed as KodeProduk, NamaProduk, Flag, CB, CO, MB, MO, so any reader that goes
    ''' by position depends on it.
    ''' </summary>
    Public ReadOnly Property RowArray As Object()
        Get
            ' KodeProduk is passed as-is, so Nothing stays Nothing, while every other unset field
            ' becomes DBNull.Value; for example, setting only KodeProduk to "A1" yields "A1"
            ' followed by six DBNull values.
            Return {KodeProduk, _
                    IIf(NamaProduk Is Nothing, DBNull.Value, NamaProduk), _
                    IIf(Flag Is Nothing, DBNull.Value, Flag), _
                    IIf(CB Is Nothing, DBNull.Value, CB), _
                    IIf(CO Is Nothing, DBNull.Value, CO), _
                    IIf(MB Is Nothing, DBNull.Value, MB), _
                    IIf(MO Is Nothing, DBNull.Value, MO)}
        End Get
    End Property

End Class
