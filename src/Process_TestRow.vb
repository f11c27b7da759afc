' Holds one row of a nullable date and a string, with null checks and an object array of both
' values.
Imports System.Data.SqlClient

Public Class Process_TestRow
    Private _CreatedOn As Date? = Nothing
    Private _TestString As String = Nothing

    Public Sub New()
    End Sub


    ' Properties
    Public Property CreatedOn As Date?
        Get
            Return Me._CreatedOn
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Me._CreatedOn = value
        End Set
    End Property
    Public ReadOnly Property CreatedOnIsNull As Boolean
        Get
            ' IIf returns Object, so its True or False result is converted back to Boolean on
            ' return.
            Return IIf(Me.CreatedOn Is Nothing, True, False)
        End Get
    End Property

    Public Property TestString As String
        Get
            Return Me._TestString
        End Get
        Set(ByVal value As String)
            Me._TestString = value
        End Set
    End Property
    Public ReadOnly Property TestStringIsNull As Boolean
        Get
            Return IIf(Me.TestString Is Nothing, True, False)
        End Get
    End Property

    Public ReadOnly Property RowArray As Object()
        Get
            ' The array order is CreatedOn, then TestString; a Nothing TestString becomes
            ' DBNull.Value, while CreatedOn goes in as its own value.
            Return New Object() {Me.CreatedOn, IIf(Me.TestString Is Nothing, DBNull.Value, CType(Me.TestString, Object))}
        End Get
    End Property

End Class
