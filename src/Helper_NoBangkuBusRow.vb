' Holds one seat record of a number, a bus type code and a seat label, each with a matching IsNull
' check, and RowArray packs the three values into an object array in that fixed order.
Imports System.Net.Mail
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.ServiceModel.Activation

Public Class Helper_NoBangkuBusRow
    ''' <summary>
    ''' Assigning Nothing to an Integer stores its default value, so a new instance starts with
    ''' NoUrut at 0.
    ''' </summary>
    Private _NoUrut As Integer = Nothing
    Public Property NoUrut() As Integer
        Get
            Return _NoUrut
        End Get
        Set(ByVal Value As Integer)

            _NoUrut = Value

        End Set
    End Property

    Public ReadOnly Property NoUrutIsNull() As Boolean
        Get
            Return IIf(CObj(Me.NoUrut) Is Nothing, True, False)
        End Get
    End Property
    Private _KodeTipeBus As String = Nothing
    Public Property KodeTipeBus() As String
        Get
            Return _KodeTipeBus
        End Get
        Set(ByVal Value As String)

            _KodeTipeBus = Value

        End Set
    End Property

    Public ReadOnly Property KodeTipeBusIsNull() As Boolean
        Get
            Return IIf(KodeTipeBus Is Nothing, True, False)
        End Get
    End Property
    Private _NoBangku As String = Nothing
    Public Property NoBangku() As String
        Get
            Return _NoBangku
        End Get
        Set(ByVal Value As String)

            _NoBangku = Value

        End Set
    End Property

    Public ReadOnly Property NoBangkuIsNull() As Boolean
        Get
            Return IIf(NoBangku Is Nothing, True, False)
        End Get
    End Property


    ''' <summary>
    ''' Element order is NoUrut, KodeTipeBus, NoBangku. A Nothing NoBangku becomes DBNull.Value,
    ''' while KodeTipeBus is placed as it is, so a Nothing code stays Nothing.
    ''' </summary>
    Public ReadOnly Property RowArray() As Object()
        Get
            Return New Object() { _
              IIf(CObj(Me.NoUrut) Is Nothing, DBNull.Value, Me.NoUrut), _
              KodeTipeBus, _
              IIf(NoBangku Is Nothing, DBNull.Value, NoBangku) _
                    }

        End Get
    End Property
End Class
