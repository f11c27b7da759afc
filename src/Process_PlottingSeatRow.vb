' Holds two string values, KodePlotting and NoBangku, which both start as Nothing, and exposes
' each with a null check and both together as an object array.
Imports Microsoft.VisualBasic
Imports System

Public Class Process_PlottingSeatRow
	Private _KodePlotting As String
	Private _NoBangku As String


    Public Sub New()
        _KodePlotting = Nothing
		_NoBangku = Nothing

    End Sub


    Public Property KodePlotting() As String
        Get
            Return _KodePlotting
        End Get
        Set(value As String)
            _KodePlotting = value
        End Set
    End Property

    Public ReadOnly Property KodePlottingIsNull() As Boolean
        Get
            ' Only Nothing counts as null here, so an empty string gives False.
            Return IIf(Me.KodePlotting Is Nothing, True, False)
        End Get
    End Property

    Public Property NoBangku() As String
        Get
            Return _NoBangku
        End Get
        Set(value As String)
            _NoBangku = value
        End Set
    End Property

    Public ReadOnly Property NoBangkuIsNull() As Boolean
        Get
            Return IIf(Me.NoBangku Is Nothing, True, False)
        End Get
    End Property

	Public ReadOnly Property RowArray() As Object()
		Get
			' The order is fixed, with KodePlotting at index 0 and NoBangku at index 1, and unset
			' values stay Nothing in the array.
			Return New Object() {Me.KodePlotting, Me.NoBangku}
		End Get
	End Property
End Class
