Imports System.CodeDom
Imports System.ServiceModel
Imports System.Runtime.Serialization

<ServiceContract()>
Partial Public Interface I_BRIVETROService

    ''' <summary>
    ''' The OperationContract attribute turns each member into a WCF operation. This one, like most
    ''' of the read operations, takes the caller's UserId, Authentication and Code as plain string
    ''' parameters. The contract keeps no credentials between calls, so a client has to send all
    ''' three on every request.
    ''' </summary>
    <OperationContract()> Function ListBusRestoran(UserId As String, Authentication As String, Code As String) As List(Of BusDetailRestoran)
    ''' <summary>
    ''' KodePerjalanan comes last here, but it comes first in ManifestPerjalanan further down. A
    ''' caller that passes arguments by position must follow each signature exactly. The return type
    ''' is the same ManifestPerjalananDriver class that the ManifestPerjalananDriver operation
    ''' returns.
    ''' </summary>
    <OperationContract()> Function ManifestPerjalananRestoran(UserId As String, Authentication As String, Code As String, KodePerjalanan As String) As ManifestPerjalananDriver
    ''' <summary>
    ''' Unlike its neighbours, this operation takes no credential strings. Its answer depends only
    ''' on the seat list and the two integer limits that are passed in, and it comes back as a
    ''' single Boolean.
    ''' </summary>
    <OperationContract()> Function IsSeatNumberValid(seatNumberList As List(Of Integer), maxCapacity As Integer, totalEmptySeat As Integer) As Boolean

    <OperationContract()> Function ViewListClaimBon(UserId As String, Authentication As String, Code As String) As List(Of ClaimBon)
    ''' <summary>
    ''' This is the single-record form of ViewListClaimBon. It returns one ClaimBon picked out by
    ''' Idx, and Idx travels as a String, not as a number.
    ''' </summary>
    <OperationContract()> Function ViewClaimBon(UserId As String, Authentication As String, Code As String, Idx As String) As ClaimBon
    ''' <summary>
    ''' Write operations bundle all their inputs into one request object, p_. They return a matching
    ''' result class whose name usually ends in _Execution. Here the request class is InputClaimBon
    ''' and the result is InputClaimBon_Execution.
    ''' </summary>
    <OperationContract()> Function InsertClaimBon(p_ As InputClaimBon) As InputClaimBon_Execution
    ''' <summary>
    ''' The trip code comes first here, ahead of the three credential strings, which is the opposite
    ''' of ListBusRestoran above.
    ''' </summary>
    <OperationContract()> Function MenuMakananByPerjalanan(KodePerjalanan As String, UserId As String, Authentication As String, Code As String) As List(Of MenuMakananByPerjalanan)

    ''' <summary>
    ''' The request type, PaymentRequest, does not share the operation's name, unlike most p_
    ''' operations. The result type, however, follows the usual _Execution pattern.
    ''' </summary>
    <OperationContract()> Function PaymentResult(p_ As PaymentRequest) As PaymentResult_Execution

    ''' <summary>
    ''' Result class names are not uniform. Some end in Execution with no underscore, as here, and
    ''' others end in _Execution, as on the next lines. Client code has to use each name exactly as
    ''' it is declared.
    ''' </summary>
    <OperationContract()> Function AbsensiDriver(p_ As AbsensiDriver) As AbsensiDriverExecution
    <OperationContract()> Function BeliTiket(p_ As BeliTiket) As BeliTiketExecution
    <OperationContract()> Function CekTarifB2B(p_ As CekTarifB2B) As CekTarifB2B_Execution
    <OperationContract()> Function CekTarifPengirimanMotor(p_ As CekTarifPengirimanMotor) As CekTarifPengirimanMotor_Execution
    <OperationContract()> Function CekTarifRetail(p_ As CekTarifRetail) As CekTarifRetail_Execution
    ''' <summary>
    ''' This returns a bare String, not a result class. The contract therefore gives callers no
    ''' typed fields for the price answer.
    ''' </summary>
    <OperationContract()> Function CheckPrice(p_ As CheckPrice) As String
    ''' <summary>
    ''' The seat check returns a list of strings, not a Boolean like IsSeatNumberValid. Whatever the
    ''' caller learns from it is carried in those strings.
    ''' </summary>
    <OperationContract()> Function CheckSeatNumbers(p_ As CheckSeatNumbers) As List(Of String)
    ''' <summary>
    ''' ByVal is the Visual Basic default. Parameters marked with it behave the same as the unmarked
    ''' parameters elsewhere in this interface.
    ''' </summary>
    <OperationContract()> Function CustomerB2BList(ByVal KodeAgen As String, ByVal UserId As String, ByVal Authentication As String, ByVal Code As String) As List(Of CustomerB2BList)
    <OperationContract()> Function DaftarDriverReport(UserId As String, Authentication As String, Code As String) As List(Of DaftarDriverReport)
    ''' <summary>
    ''' System.Collections.Generic.List here is the same type as the short List form used on the
    ''' other lines. The fully qualified name changes nothing on the wire.
    ''' </summary>
    <OperationContract()> Function DaftarKonfirmasiSuratJalanAgen(KodeAgen As String, UserId As String, Authentication As String, Code As String) As System.Collections.Generic.List(Of DaftarKonfirmasiSuratJalanAgen)
    <OperationContract()> Function DaftarKonfirmasiSuratJalanKenek(KodeKenek As String, UserId As String, Authentication As String, Code As String) As System.Collections.Generic.List(Of DaftarKonfirmasiSuratJalanKenek)
    <OperationContract()> Function DaftarNamaDriver(UserId As String, Authentication As String, Code As String) As List(Of DaftarNamaDriver)
    <OperationContract()> Function DaftarPengambilanPaket(KodeAgen As String, UserId As String, Authentication As String, Code As String) As List(Of DaftarPengambilanPaket)
    <OperationContract()> Function DaftarPengirimanBelumDiambil(KodeAgen As String, UserId As String, Authentication As String, Code As String) As List(Of DaftarPengirimanBelumDiambil)
    <OperationContract()> Function DaftarSuratJalanMasukKeluar(UserId As String, Authentication As String, Code As String) As DaftarSuratJalanMasukKeluar
    <OperationContract()> Function DaftarTitipUangReferensi(UserId As String, Authentication As String, Code As String) As List(Of DaftarTitipUangReferensi)
    <OperationContract()> Function DataPengirimanTersediaSuratJalan(KodeAgen As String, KodeDestinasi As String, UserId As String, Authentication As String, Code As String) As List(Of DataPengirimanTersediaSuratJalan)
    <OperationContract()> Function DeleteCustomerB2B(ByVal p_ As DeleteCustomerB2B) As DeleteCustomerB2B_Execution
    <OperationContract()> Function DestinasiSuratJalan(KodeAgen As String, UserId As String, Authentication As String, Code As String) As List(Of DestinasiSuratJalan)
    <OperationContract()> Function DriverReport(p_ As DriverReport) As DriverReportExecution
    <OperationContract()> Function EditCustomerB2B(ByVal p_ As EditCustomerB2B) As EditCustomerB2B_Execution
    ''' <summary>
    ''' Neither this nor GetDriverReportImageUrl takes parameters or credentials. Each returns just
    ''' a String.
    ''' </summary>
    <OperationContract()> Function GetAbsensiDriverImageUrl() As String
    <OperationContract()> Function GetDriverReportImageUrl() As String
    <OperationContract()> Function GetKodeBangkuBus(KodeTipeBus As String) As String
    ''' <summary>
    ''' WCF returns ByRef parameters to the client in the reply message. A caller therefore gets
    ''' both the Double return value and the updated KomisiAgen value back from one call.
    ''' </summary>
    <OperationContract()> Function GetKomisiAgen(KodePerjalanan As String, KodeAgen As String, ByRef KomisiAgen As Double) As Double
    ''' <summary>
    ''' Details and TicketSold are ByRef, so WCF sends them back beside the String result. A single
    ''' call yields three outputs, with the price Harga as the only numeric input.
    ''' </summary>
    <OperationContract()> Function GetKomisiAndNetIncomeAgen(KodePerjalanan As String, KodeAgen As String, Harga As Integer, ByRef Details As String, ByRef TicketSold As Integer) As String
    ''' <summary>
    ''' The Boolean cont is an input alongside the bus type code and seat id. It can change the
    ''' returned String for the same KodeTipeBus and IdSeat.
    ''' </summary>
    <OperationContract()> Function GetNoBangkuBus(KodeTipeBus As String, IdSeat As String, cont As Boolean) As String
    <OperationContract()> Function InputKonfirmasiSuratJalanKenek(p_ As InputKonfirmasiSuratJalanKenek) As InputKonfirmasiSuratJalanKenek_Execution
    <OperationContract()> Function InputKonfirmasiSuratJalanPaket(p_ As InputKonfirmasiSuratJalanPaket) As InputKonfirmasiSuratJalanPaket_Execution
    <OperationContract()> Function InputPengambilanPaket(p_ As InputPengambilanPaket) As InputPengambilanPaket_Execution
    <OperationContract()> Function InputPengirimanMotor(p_ As InputPengirimanMotor) As InputPengirimanMotor_Execution
    <OperationContract()> Function InputPengirimanPaket(p_ As InputPengirimanPaket) As InputPengirimanPaket_Execution
    <OperationContract()> Function InputSuratJalanPengirimanPaket(p_ As InputSuratJalanPengirimanPaket) As InputSuratJalanPengirimanPaket_Execution
    <OperationContract()> Function InsertCustomerB2B(ByVal p_ As InsertCustomerB2B) As InsertCustomerB2B_Execution
    ''' <summary>
    ''' Dates travel as Strings throughout the contract, and it fixes no format. Client and service
    ''' must agree on one outside these signatures.
    ''' </summary>
    <OperationContract()> Function JadwalPerjalanan(UserId As String, SearchDate As String, Authentication As String, Code As String) As List(Of JadwalPerjalanan)
    <OperationContract()> Function JadwalPerjalananSettings(ByVal KodePerjalanan As String, ByVal UserId As String, Authentication As String, Code As String) As JadwalPerjalananSettings
    <OperationContract()> Function JadwalTersediaSuratJalan(KodeAgen As String, KodeDestinasi As String, UserId As String, Authentication As String, Code As String) As List(Of JadwalTersediaSuratJalan)
    ''' <summary>
    ''' The end date comes before the start date here. KomisiPaketAgen on the next line takes
    ''' TglAwal before TglAkhir, so swapping the two argument orders silently swaps the date range.
    ''' </summary>
    <OperationContract()> Function KomisiAgen(TanggalAkhir As String, TanggalAwal As String, UserId As String, Authentication As String, Code As String) As List(Of KomisiAgen)
    <OperationContract()> Function KomisiPaketAgen(KodeAgen As String, TglAwal As String, TglAkhir As String, UserId As String, Authentication As String, Code As String) As KomisiPaketAgen
    <OperationContract()> Function KomisiPaketKenek(KodeKenek As String, UserId As String, Authentication As String, Code As String) As KomisiPaketKenek
    <OperationContract()> Function LogPenumpang(p_ As LogPenumpang) As LogPenumpangExecution
    <OperationContract()> Function ManifestPerjalanan(KodePerjalanan As String, UserId As String, Authentication As String, Code As String) As List(Of ManifestPerjalanan)
    <OperationContract()> Function ManifestPerjalananDriver(UserId As String, Authentication As String, Code As String) As ManifestPerjalananDriver
    <OperationContract()> Function PaketInformation(NoPengiriman As String, UserId As String, Authentication As String, Code As String) As PaketInformation
    <OperationContract()> Function PemindahanSuratJalanKenek(p_ As PemindahanSuratJalanKenek) As PemindahanSuratJalanKenek_Execution
    <OperationContract()> Function PengirimanMotorHariIni(KodeAgen As String, UserId As String, Authentication As String, Code As String) As List(Of PengirimanPaketHariIni)
    <OperationContract()> Function PengirimanMotorSetting(UserId As String, Authentication As String, Code As String) As PengirimanMotorSetting
    <OperationContract()> Function PengirimanPaketHariIni(KodeAgen As String, UserId As String, Authentication As String, Code As String) As List(Of PengirimanPaketHariIni)
    <OperationContract()> Function PengirimanPaketRiwayat(KodeAgen As String, TipeCustomer As String, StartDate As String, EndDate As String, UserId As String, Authentication As String, Code As String) As List(Of PengirimanPaketRiwayat)
    <OperationContract()> Function PengirimanPaketSetting(ByVal UserId As String, ByVal Authentication As String, ByVal Code As String) As PengirimanPaketSetting
    <OperationContract()> Function PrintPengirimanPaket(NoPengiriman As String, UserId As String, Authentication As String, Code As String) As PrintPengirimanPaket
    <OperationContract()> Function PrintSuratJalanPengiriman(NoSuratJalan As String, UserId As String, Authentication As String, Code As String) As PrintSuratJalanPengiriman
    <OperationContract()> Function PrintUlangTiket(ByVal KodeTiket As String, ByVal UserId As String, ByVal Authentication As String, ByVal Code As String) As PrintUlangTiket
    <OperationContract()> Function RealTimePosition(p_ As RealTimePosition) As RealTimePositionExecution
    <OperationContract()> Function RefundTiket(p_ As RefundTiket) As RefundTiketExecution
    <OperationContract()> Function RefundTiketConfirmation(KodeTiket As String, UserId As String, Authentication As String, Code As String) As RefundTiketConfirmation
    <OperationContract()> Function ReminderServiceBus(UserId As String, Authentication As String, Code As String) As ReminderServiceBus
    ''' <summary>
    ''' This operation has no credentials and only one string input. The seat-number clean-up it
    ''' performs is exposed to clients as a service call of its own.
    ''' </summary>
    <OperationContract()> Function RemoveNonNumericCharacters(ByVal NomorBangku As String) As String
    ''' <summary>
    ''' ScanCheckPoint, ScanKonfirmasiTiket and ScanKuponMakan all take the same ScanTiket request.
    ''' Each returns its own result type, so one scan payload can be sent to whichever of the three
    ''' the client needs.
    ''' </summary>
    <OperationContract()> Function ScanCheckPoint(p_ As ScanTiket) As ScanCheckPointExecution
    <OperationContract()> Function ScanKonfirmasiTiket(p_ As ScanTiket) As ScanKonfirmasiTiketExecution
    <OperationContract()> Function ScanKuponMakan(p_ As ScanTiket) As ScanKuponMakanExecution
    <OperationContract()> Function SearchData(Search As String, UserId As String, Authentication As String, Code As String) As List(Of DaftarPenumpang)
    <OperationContract()> Function SeatSettings(p_ As SeatSettings) As SeatSettingsResult
    <OperationContract()> Function SuratJalanInformation(NoSuratJalan As String, UserId As String, Authentication As String, Code As String) As SuratJalanInformation
    <OperationContract()> Function TitipUang(p_ As TitipUang) As TitipUangExecution
    ''' <summary>
    ''' This is the only operation that takes a Password instead of the Authentication string. Its
    ''' UserId, Password and Code triple sits where the other operations put their credentials.
    ''' </summary>
    <OperationContract()> Function TitipUangLogin(UserId As String, Password As String, Code As String) As TitipUangLogin
    ''' <summary>
    ''' Unlike the other p_ operations, which each return one result object, this one returns a list
    ''' of TrackingFilter_Execution records.
    ''' </summary>
    <OperationContract()> Function TrackingFilter(p_ As TrackingFilter) As List(Of TrackingFilter_Execution)
    <OperationContract()> Function TrackingPengirimanPaket(NoPengiriman As String, UserId As String, Authentication As String, Code As String) As TrackingPengirimanPaket
End Interface


''' <summary>
''' With Serializable, the runtime serializer writes every field of the class, here No and
''' PointCode. The class declares no parameterless constructor, so code can only create one by
''' supplying both values.
''' </summary>
<System.Serializable> Public Class Point
    Public No As Integer
    Public PointCode As String

    Public Sub New(_No As Integer, _Code As String)
        Me.No = _No
        Me.PointCode = _Code
    End Sub
End Class

''' <summary>
''' This adds a SeatNo string to the number and point code that Point holds. The constructor again
''' needs all three values, in the order number, seat, code.
''' </summary>
<System.Serializable> Public Class SeatPoint
    Public No As Integer
    Public SeatNo As String
    Public PointCode As String

    Public Sub New(_No As Integer, _SeatNo As String, _Code As String)
        Me.No = _No
        Me.SeatNo = _SeatNo
        Me.PointCode = _Code
    End Sub
End Class

''' <summary>
''' Under DataContract, serialization is opt-in. Only members marked DataMember are written to or
''' read from the message, and both properties here are marked.
''' </summary>
<DataContract()> Public Class CompositeType

    ''' <summary>
    ''' This is an auto-implemented property, so the compiler supplies the backing storage. When the
    ''' value is absent from an incoming message, it deserializes as False.
    ''' </summary>
    <DataMember()> Public Property BoolValue() As Boolean

    <DataMember()> Public Property StringValue() As String

End Class
