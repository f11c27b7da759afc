''' <summary>
''' A column name of a data-access class's DataTable and the heading shown in its place.
''' </summary>
Public Class SubsColName
    Public ColumnName As String
    Public Heading As String

    Public Sub New(pColumnName As String, pHeading As String)
        ColumnName = pColumnName
        Heading = pHeading
    End Sub
End Class
