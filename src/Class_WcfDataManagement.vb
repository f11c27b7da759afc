' Declares the messages exchanged through a WCF service as plain classes. Their auto-properties
' are opted into DataContractSerializer by DataMember attributes. CheckPrice, CheckSeatNumbers,
' SeatNumbers, BeliTiket and ScanTiket each carry UserId, Authentication and Code alongside their
' own fields. BeliTiketExecution nests a list of BeliTiketInformation objects. The classes hold no
' logic, so any validation of these values happens in the code that receives them.
Imports System.Runtime.Serialization

#Region "Calonpengantarbus"
''' <summary>
''' No Name is set on the attributes, so each property name is also its wire element name, and
''' renaming one breaks clients built against the current contract. Without Order, the serializer
''' writes members alphabetically rather than in declaration order.
''' </summary>
<DataContract()> _
Public Class RuteLayananDestination
    <DataMember()> Public Property KodeRuteDestinasi As String
    <DataMember()> Public Property KodeRute As String
    <DataMember()> Public Property KodeDestinasi As String
    ''' <summary>
    ''' NoUrutan and PotonganHarga are typed String, so the contract itself enforces no number
    ''' format or range.
    ''' </summary>
    <DataMember()> Public Property NoUrutan As String
    <DataMember()> Public Property PotonganHarga As String
    <DataMember()> Public Property DestinationPoint As String
    <DataMember()> Public Property AlamatDestinationPoint As String
    <DataMember()> Public Property DetailKontak As String
    <DataMember()> Public Property NamaPIC As String
End Class
#End Region

#Region "Pembelianmasal"
<DataContract()> _
Public Class CheckPrice
    <DataMember()> Public Property KodePerjalanan As String
    <DataMember()> Public Property TipeBangku As String
    <DataMember()> Public Property KodePickup As String
    <DataMember()> Public Property KodeDestinasi As String
    <DataMember()> Public Property UserId As String
    <DataMember()> Public Property Authentication As String
    <DataMember()> Public Property Code As String
End Class
#End Region

#Region "TitipUang"
<DataContract()> _
Public Class CheckSeatNumbers
    <DataMember()> Public Property KodePerjalanan As String
    ''' <summary>
    ''' The properties have no initializer, so a list missing from the incoming message stays
    ''' Nothing, and the receiver must check before iterating.
    ''' </summary>
    <DataMember()> Public Property SeatNumberList As List(Of String)
    <DataMember()> Public Property UserId As String
    <DataMember()> Public Property Authentication As String
    <DataMember()> Public Property Code As String
    <DataMember()> Public Property KodePickup As String
    <DataMember()> Public Property KodeDestinasi As String
End Class

<DataContract()> _
Public Class SeatNumbers
    <DataMember()> Public Property KodePerjalanan As String
    <DataMember()> Public Property KodeTipeBus As String
    <DataMember()> Public Property UserId As String
    <DataMember()> Public Property Authentication As String
    <DataMember()> Public Property Code As String
End Class

<DataContract()> _
Public Class SeatNumbersResult
    <DataMember()> Public Property NoUrut As String
    <DataMember()> Public Property NoBangku As String
End Class

<DataContract()> _
Public Class DaftarPenumpang
    <DataMember()> Public Property Nama As String
    <DataMember()> Public Property NoHP As String
End Class

<DataContract()> _
Public Class BeliTiket
    <DataMember()> Public Property KodePerjalanan As String
    ''' <summary>
    ''' SeatNumberList, NamaList and NoHPList are independent members, and nothing here ties their
    ''' lengths or positions together. The receiving code decides how their entries line up.
    ''' </summary>
    <DataMember()> Public Property SeatNumberList As List(Of String)
    <DataMember()> Public Property NamaList As List(Of String)
    <DataMember()> Public Property NoHPList As List(Of String)
    <DataMember()> Public Property Harga As String
    <DataMember()> Public Property KodePickup As String
    <DataMember()> Public Property KodeDestinasi As String
    <DataMember()> Public Property UserId As String
    <DataMember()> Public Property Authentication As String
    <DataMember()> Public Property Code As String
    <DataMember()> Public Property IdentityNo As String
    <DataMember()> Public Property IdentityType As String
    ''' <summary>
    ''' This is nullable, so a request may omit it, and the receiver then sees Nothing rather than
    ''' 0.
    ''' </summary>
    <DataMember()> Public Property IdMenuMakanan As Integer?
End Class
<DataContract()> _
Public Class BeliTiketExecution
    <DataMember()> Public Property Result As String
    <DataMember()> Public Property Information As List(Of BeliTiketInformation)
    ''' <summary>
    ''' When absent from the message, these Integer counts default to 0, unlike the String and list
    ''' members, which default to Nothing.
    ''' </summary>
    <DataMember()> Public Property TotalSuccess As Integer
    <DataMember()> Public Property TotalFailed As Integer
    <DataMember()> Public Property DaftarBangkuSoldOut As List(Of String)
    <DataMember()> Public Property DipassResult As String
    <DataMember()> Public Property TtpgResult As String
End Class
<DataContract()> _
Public Class BeliTiketInformation
    <DataMember()> Public Property KodeTiket As String
    <DataMember()> Public Property NamaPenumpang As String
    <DataMember()> Public Property AsalTujuan As String
    <DataMember()> Public Property PickupPoint As String
    <DataMember()> Public Property WaktuKeberangkatan As String
    <DataMember()> Public Property NamaTipeBus As String
    <DataMember()> Public Property NomorBangku As String
    <DataMember()> Public Property Harga As String
    <DataMember()> Public Property Catatan As String
    <DataMember()> Public Property NoPlatKendaraan As String
    <DataMember()> Public Property DestinationPoint As String
    <DataMember()> Public Property MenuTitle As String
End Class
<DataContract()> _
Public Class TitipUangLogin
    <DataMember()> Public Property Result As String
    <DataMember()> Public Property UserId As String
    <DataMember()> Public Property EmployeeCode As String
End Class

#End Region
''' <summary>
''' ScanTiket carries the same UserId, Authentication and Code trio as the other requests, plus only
''' KodeTiket.
''' </summary>
<DataContract()>
Public Class ScanTiket
    <DataMember()> Public Property KodeTiket As String
    <DataMember()> Public Property UserId As String
    <DataMember()> Public Property Authentication As String
    <DataMember()> Public Property Code As String
End Class

<DataContract()>
Public Class ScanKonfirmasiTiketExecution
    <DataMember()> Public Property Result As String
    <DataMember()> Public Property Message As String
    ''' <summary>
    ''' TotalScan is String, while the counts in BeliTiketExecution are Integer, so clients should
    ''' not assume a numeric element here.
    ''' </summary>
    <DataMember()> Public Property TotalScan As String
End Class
