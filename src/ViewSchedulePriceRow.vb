' Holds one schedule price row as six settable values, each paired with an IsNull flag that
' reports whether it is still Nothing. RowArray packs the values into an object array in a fixed
' order for use with SqlClient-style data handling.
Imports System.Data.SqlClient

Public Class ViewSchedulePriceRow
	Public Property KodePerjalanan As String = Nothing
	Public ReadOnly Property KodePerjalananIsNull As Boolean
    Get
    Return IIf(KodePerjalanan Is Nothing, True, False)
    End Get
    End Property
    
    Public Property TipeBangku As String = Nothing
	Public ReadOnly Property TipeBangkuIsNull As Boolean
    Get
    Return IIf(TipeBangku Is Nothing, True, False)
    End Get
    End Property
    
    Public Property KodeRute As String = Nothing
	Public ReadOnly Property KodeRuteIsNull As Boolean
    Get
    Return IIf(KodeRute Is Nothing, True, False)
    End Get
    End Property
    
    Public Property KodePickup As String = Nothing
	Public ReadOnly Property KodePickupIsNull As Boolean
    Get
    Return IIf(KodePickup Is Nothing, True, False)
    End Get
    End Property
    
    Public Property KodeDestinasi As String = Nothing
	Public ReadOnly Property KodeDestinasiIsNull As Boolean
    Get
    Return IIf(KodeDestinasi Is Nothing, True, False)
    End Get
    End Property
    
    ''' <summary>
    ''' Harga is a nullable Decimal, so HargaIsNull is True only when no value is set, not when the
    ''' price is zero.
    ''' </summary>
    Public Property Harga As Nullable(Of Decimal) = Nothing
	Public ReadOnly Property HargaIsNull As Boolean
    Get
    Return IIf(Harga Is Nothing, True, False)
    End Get
    End Property
    
    ''' <summary>
    ''' The array always holds six slots in this order, and only TipeBangku and Harga turn Nothing
    ''' into DBNull.Value. A fresh row gives {Nothing, DBNull, Nothing, Nothing, Nothing, DBNull}.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            Return New Object(){
            KodePerjalanan,
            IIf(TipeBangku Is Nothing, DBNull.Value, TipeBangku),
            KodeRute,
            KodePickup,
            KodeDestinasi,
            IIf(Harga Is Nothing, DBNull.Value, Harga)
            }
        End Get
    End Property
    
End Class
