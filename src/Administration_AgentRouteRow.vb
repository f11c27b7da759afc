' Holds one agent-to-route pairing as two strings that start as Nothing, reports whether each is
' still unset, and packs both into an array.
#Region "Agent Route"
#Region "Structures"
Public Class Administration_AgentRouteRow
    Sub New()
        _KodeAgen = Nothing
        _KodeRute = Nothing
    End Sub
    Public Property KodeAgen As String
    Public ReadOnly Property KodeAgenIsNull As Boolean
        Get
            Return IIf(KodeAgen Is Nothing, True, False)
        End Get
    End Property
    Public Property KodeRute As String
    Public ReadOnly Property KodeRuteIsNull As Boolean
        Get
            Return IIf(KodeRute Is Nothing, True, False)
        End Get
    End Property
    Public ReadOnly Property RowArray As Object()
        Get
            ' Element 0 is KodeAgen and element 1 is KodeRute, and an unset value stays as Nothing
            ' in the array.
            Return New Object() {KodeAgen, KodeRute}
        End Get
    End Property
End Class

#End Region

#End Region
