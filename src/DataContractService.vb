Imports System.Runtime.Serialization

#Region "JadwalPerjalanan"
''' <summary>
''' Element of the JadwalPerjalanan replies of both Service1 and JaldeBexApiService.
''' </summary>
<DataContract()> _
Public Class JadwalPerjalanan
    ''' <summary>
    ''' Every member is a String, including times and counts such as WaktuKeberangkatan and
    ''' AvailableSeat. Whoever fills the object does the formatting, and clients receive text they
    ''' must parse themselves.
    ''' </summary>
    <DataMember()> Public Property KodePerjalanan As String
    <DataMember()> Public Property KodeRute As String
    <DataMember()> Public Property KodeBus As String
    <DataMember()> Public Property KodeDriver As String
    <DataMember()> Public Property KodeKenek As String
    <DataMember()> Public Property WaktuKeberangkatan As String
    <DataMember()> Public Property WaktuSampai As String
    <DataMember()> Public Property Catatan As String
    ''' <summary>
    ''' No DataMember sets a Name or Order, so each wire name is the property name. Members without
    ''' an Order are written alphabetically, not in declaration order. Renaming a property here
    ''' changes the contract that clients see.
    ''' </summary>
    <DataMember()> Public Property Origin As String
    <DataMember()> Public Property Destination As String
    <DataMember()> Public Property CatatanRute As String
    <DataMember()> Public Property CatatanRute2 As String
    <DataMember()> Public Property KodeTipeBus As String
    <DataMember()> Public Property NamaTipeBus As String
    <DataMember()> Public Property NoPlatKendaraan As String
    <DataMember()> Public Property NamaSupir As String
    <DataMember()> Public Property NamaKenek As String
    <DataMember()> Public Property AvailableSeat As String
End Class

''' <summary>
''' All settings for one trip travel in a single object: scalar values as Strings plus three lists.
''' A list left Nothing is serialized as null rather than as an empty list, so clients must handle
''' both.
''' </summary>
<DataContract()> _
Public Class JadwalPerjalananSettings
    <DataMember()> Public Property KodePerjalanan As String
    <DataMember()> Public Property KodeRute As String
    <DataMember()> Public Property HargaRekomendasi As String
    <DataMember()> Public Property PotonganHarga As String
    <DataMember()> Public Property BasedPrice As String
    ''' <summary>
    ''' RLPickup holds RuteLayananPickup elements. RLDestination holds RuteLayananDestination, whose
    ''' shape is defined elsewhere.
    ''' </summary>
    <DataMember()> Public Property RLPickup As List(Of RuteLayananPickup)
    <DataMember()> Public Property RLDestination As List(Of RuteLayananDestination)
    <DataMember()> Public Property ShortTrip As String
    <DataMember()> Public Property MessageKuota As String
    <DataMember()> Public Property Kuota As String
    ''' <summary>
    ''' This has the same List(Of String) shape as SeatSettingsResult.AvailableNumber, so seat
    ''' numbers look identical in both replies.
    ''' </summary>
    <DataMember()> Public Property AvailableNumber As List(Of String)
    <DataMember()> Public Property AvailableStand As String
End Class

''' <summary>
''' Each element describes one pickup stop of a route. NoUrutan is a String, so sorting it as text
''' puts "10" before "2".
''' </summary>
<DataContract()> _
Public Class RuteLayananPickup
    <DataMember()> Public Property KodeRutePickup As String
    <DataMember()> Public Property KodeRute As String
    <DataMember()> Public Property KodePickup As String
    <DataMember()> Public Property NoUrutan As String
    <DataMember()> Public Property PotonganHarga As String
    <DataMember()> Public Property PickupPoint As String
    <DataMember()> Public Property AlamatPickupPoint As String
    <DataMember()> Public Property DetailKontak As String
    <DataMember()> Public Property NamaPIC As String
End Class

''' <summary>
''' Alongside the trip, pickup and destination codes, this carries UserId, Authentication and Code.
''' RefundTiket, AbsensiDriver and TitipUang repeat that same trio.
''' </summary>
<DataContract()> _
Public Class SeatSettings
    <DataMember()> Public Property KodePerjalanan As String
    <DataMember()> Public Property KodePickup As String
    <DataMember()> Public Property KodeDestinasi As String
    ''' <summary>
    ''' No member is marked IsRequired, so a request that omits any of these fields deserializes
    ''' with that property left as Nothing.
    ''' </summary>
    <DataMember()> Public Property UserId As String
    <DataMember()> Public Property Authentication As String
    <DataMember()> Public Property Code As String
End Class

''' <summary>
''' This is a reply with a single member. If the list was never assigned, it goes out as null.
''' </summary>
<DataContract()> _
Public Class SeatSettingsResult
    <DataMember()> Public Property AvailableNumber As List(Of String)
End Class
#End Region

#Region "Scan"
''' <summary>
''' This type and ScanKuponMakanExecution have identical members but separate contract names. Either
''' one can change without affecting the other's clients.
''' </summary>
<DataContract()> _
Public Class ScanCheckPointExecution
    <DataMember()> Public Property Result As String
    <DataMember()> Public Property Message As String
    ''' <summary>
    ''' TotalScan is text like every other count in these contracts.
    ''' </summary>
    <DataMember()> Public Property TotalScan As String
End Class

<DataContract()> _
Public Class ScanKuponMakanExecution
    <DataMember()> Public Property Result As String
    <DataMember()> Public Property Message As String
    <DataMember()> Public Property TotalScan As String
End Class
#End Region

#Region "Refund"
''' <summary>
''' This confirmation holds fifteen String members. Harga and RefundValue are text, not numbers, so
''' any arithmetic on them needs a parse first.
''' </summary>
<DataContract()> _
Public Class RefundTiketConfirmation
    <DataMember()> Public Property Result As String
    <DataMember()> Public Property Message As String
    <DataMember()> Public Property KodeTiket As String
    <DataMember()> Public Property NamaPenumpang As String
    <DataMember()> Public Property AsalTujuan As String
    <DataMember()> Public Property PickupPoint As String
    <DataMember()> Public Property WaktuKeberangkatan As String
    <DataMember()> Public Property NamaTipeBus As String
    <DataMember()> Public Property NomorBangku As String
    <DataMember()> Public Property Harga As String
    <DataMember()> Public Property RefundValue As String
    <DataMember()> Public Property Catatan As String
    <DataMember()> Public Property NoPlatKendaraan As String
    <DataMember()> Public Property DestinationPoint As String
    <DataMember()> Public Property MenuTitle As String
End Class

''' <summary>
''' This carries only the ticket code plus the UserId, Authentication and Code trio.
''' </summary>
<DataContract()> _
Public Class RefundTiket
    <DataMember()> Public Property KodeTiket As String
    <DataMember()> Public Property UserId As String
    <DataMember()> Public Property Authentication As String
    <DataMember()> Public Property Code As String
End Class

''' <summary>
''' Replies report messages as a list in MessageList, unlike the single Message String in the other
''' Execution types.
''' </summary>
<DataContract()> _
Public Class RefundTiketExecution
    <DataMember()> Public Property Result As String
    <DataMember()> Public Property MessageList As List(Of String)
End Class
#End Region

#Region "Driver"
''' <summary>
''' The image travels in-line as one String member, so the message size grows with the picture.
''' Latitude and Longitude are text as well.
''' </summary>
<DataContract()> _
Public Class AbsensiDriver
    <DataMember()> Public Property ImageBase64String As String
    <DataMember()> Public Property Latitude As String
    <DataMember()> Public Property Longitude As String
    <DataMember()> Public Property UserId As String
    <DataMember()> Public Property Authentication As String
    <DataMember()> Public Property Code As String
End Class

<DataContract()> _
Public Class AbsensiDriverExecution
    <DataMember()> Public Property Result As String
    <DataMember()> Public Property Message As String
End Class

''' <summary>
''' This carries UserId and Code but no Authentication member, unlike AbsensiDriver and TitipUang.
''' </summary>
<DataContract()> _
Public Class RealTimePosition
    <DataMember()> Public Property Latitude As String
    <DataMember()> Public Property Longitude As String
    <DataMember()> Public Property UserId As String
    <DataMember()> Public Property Code As String
End Class

''' <summary>
''' The reply holds only Result and carries no message text.
''' </summary>
<DataContract()> _
Public Class RealTimePositionExecution
    <DataMember()> Public Property Result As String
End Class

''' <summary>
''' Result comes back together with the KodeLog code.
''' </summary>
<DataContract()> _
Public Class LogPenumpangExecution
    <DataMember()> Public Property Result As String
    <DataMember()> Public Property KodeLog As String
End Class

''' <summary>
''' Each entry is a flat Kode, Nama and Cabang triple.
''' </summary>
<DataContract()> _
Public Class DaftarNamaDriver
    <DataMember()> Public Property Kode As String
    <DataMember()> Public Property Nama As String
    <DataMember()> Public Property Cabang As String
End Class
#End Region

#Region "Agen"
<DataContract()> _
Public Class KomisiAgen
    <DataMember()> Public Property KodeAgen As String
    <DataMember()> Public Property NamaAgen As String
    <DataMember()> Public Property KodePerjalanan As String
    <DataMember()> Public Property WaktuKeberangkatan As String
    <DataMember()> Public Property AsalTujuan As String
    <DataMember()> Public Property NamaTipeBus As String
    <DataMember()> Public Property KodeBus As String
    <DataMember()> Public Property TotalTiket As String
End Class

''' <summary>
''' Each element is one manifest line. Every flag and code, including CB, CO and ScanTiket, is a
''' String.
''' </summary>
<DataContract()> _
Public Class ManifestPerjalanan
    <DataMember()> Public Property NomorBangku As String
    <DataMember()> Public Property NamaPenumpang As String
    <DataMember()> Public Property PickupPoint As String
    <DataMember()> Public Property DestinationPoint As String
    <DataMember()> Public Property NamaAgen As String
    <DataMember()> Public Property CB As String
    <DataMember()> Public Property CO As String
    <DataMember()> Public Property ScanTiket As String
    <DataMember()> Public Property RedBus As String
    <DataMember()> Public Property Traveloka As String
    <DataMember()> Public Property KodeTiket As String
End Class
#End Region

#Region "TitipUang"
''' <summary>
''' Each element is one reference entry with a code, name, amount and date.
''' </summary>
<DataContract()> _
Public Class DaftarTitipUangReferensi
    <DataMember()> Public Property Kode As String
    <DataMember()> Public Property Nama As String
    ''' <summary>
    ''' Nominal is the only Double member in these contracts, so it travels as a number rather than
    ''' text. Double is binary floating point, so a value such as 0.1 is held approximately.
    ''' </summary>
    <DataMember()> Public Property Nominal As Double
    <DataMember()> Public Property Tanggal As String
End Class

''' <summary>
''' NominalTitip is a String here, although the reference list's Nominal is a Double. Any comparison
''' between the two needs a conversion.
''' </summary>
<DataContract()> _
Public Class TitipUang
    <DataMember()> Public Property TanggalTitip As String
    <DataMember()> Public Property NominalTitip As String
    <DataMember()> Public Property Note As String
    <DataMember()> Public Property KodePenerima As String
    <DataMember()> Public Property KodeReferensiTitip As String
    <DataMember()> Public Property Lintang As String
    <DataMember()> Public Property Bujur As String
    <DataMember()> Public Property UserId As String
    <DataMember()> Public Property Authentication As String
    <DataMember()> Public Property Code As String
End Class

''' <summary>
''' Result comes back together with the KodeTitip code.
''' </summary>
<DataContract()> _
Public Class TitipUangExecution
    <DataMember()> Public Property Result As String
    <DataMember()> Public Property KodeTitip As String
End Class
#End Region

#Region "SPJ"
''' <summary>
''' Reply of Service1.CreateSPJ, which is not an operation of any contract.
''' </summary>
<DataContract()> _
Public Class CreateSPJ
    ''' <summary>
    ''' All fourteen members are Strings, dates and totals included. The TitipUang member here is
    ''' plain text and shares only its name with the TitipUang class.
    ''' </summary>
    <DataMember()> Public Property KodeJalan As String
    <DataMember()> Public Property NoPlatKendaraan As String
    <DataMember()> Public Property Driver As String
    <DataMember()> Public Property Kenek As String
    <DataMember()> Public Property Rute As String
    <DataMember()> Public Property Tanggal As String
    <DataMember()> Public Property Jam As String
    <DataMember()> Public Property Asal As String
    <DataMember()> Public Property Tujuan As String
    <DataMember()> Public Property TotalPenumpang As String
    <DataMember()> Public Property TotalSetorNetto As String
    <DataMember()> Public Property TitipUang As String
    <DataMember()> Public Property UangBekal As String
    <DataMember()> Public Property Catatan As String
End Class
#End Region
