''' <summary>
''' Holds one destination record from the service's destination list: JavaScriptSerializer fills
''' id_tujuan, provinsi and tujuan from matching JSON keys, and GetDestinationId compares tujuan
''' with a city name to pick out id_tujuan.
''' </summary>
Public Class Positions
    Private _id_tujuan As String
    Private _provinsi As String
    Private _tujuan As String
    Public Property id_tujuan As String
        Get
            Return Me._id_tujuan
        End Get
        Set(value As String)
            Me._id_tujuan = value
        End Set
    End Property
    Public Property provinsi As String
        Get
            Return _provinsi
        End Get
        Set(value As String)
            _provinsi = value
        End Set
    End Property
    Public Property tujuan As String
        Get
            Return _tujuan
        End Get
        Set(value As String)
            _tujuan = value
        End Set
    End Property
End Class
