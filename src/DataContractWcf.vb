' Declares the data contract types that a WCF service and its clients exchange: requests to
' insert, edit and delete B2B customers and to check a retail tariff, the replies to those calls,
' a customer list row, and a shipping settings object built from three lookup lists. Every class
' is a plain holder in which each DataMember property reads and writes one private backing field,
' with no constructor, validation or logic, so a message carries exactly what the sender set. The
' three customer requests and the tariff request also carry UserId, Authentication and Code beside
' their data, while each _Execution reply reports a Result and Message string pair. No DataMember
' sets Order, so DataContractSerializer writes each class's members sorted by name, not in
' declaration order.
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Runtime.Serialization

''' <summary>
''' Reply to a ticket reprint call. Each DataMember property is written under its own name, in a
''' contract namespace the serializer derives from RensaTix. Renaming a property, or moving
''' a class to another namespace, changes the wire format that existing clients expect.
''' </summary>
<DataContract()> _
Public Class PrintUlangTiket

    ''' <summary>
    ''' Result and Message form the same pair of strings as the _Execution replies, so a client can
    ''' read the outcome of every reply here the same way.
    ''' </summary>
    Private _Result As String
    <DataMember()> _
    Public Property Result() As String
        Get
            Return _Result
        End Get
        Set(value As String)
            _Result = value
        End Set
    End Property

    Private _Message As String
    <DataMember()> _
    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(value As String)
            _Message = value
        End Set
    End Property

    ''' <summary>
    ''' Information nests a further contract object and stays Nothing unless the sender assigns it;
    ''' EmitDefaultValue keeps its default, so a Nothing value is still written as a nil element,
    ''' and receivers must test it before reading its members.
    ''' </summary>
    Private _Information As BeliTiketInformation
    <DataMember()> _
    Public Property Information() As BeliTiketInformation
        Get
            Return _Information
        End Get
        Set(value As BeliTiketInformation)
            _Information = value
        End Set
    End Property
End Class

''' <summary>
''' One row of a customer listing, holding customer data only, with no UserId, Authentication or
''' Code, and the only customer class here that has KodeAgen.
''' </summary>
<DataContract()> _
Public Class CustomerB2BList
    Private _KodeCustomer As String
    <DataMember()> _
    Public Property KodeCustomer() As String
        Get
            Return _KodeCustomer
        End Get
        Set(value As String)
            _KodeCustomer = value
        End Set
    End Property

    Private _Nama As String
    <DataMember()> _
    Public Property Nama() As String
        Get
            Return _Nama
        End Get
        Set(value As String)
            _Nama = value
        End Set
    End Property

    Private _Alamat As String
    <DataMember()> _
    Public Property Alamat() As String
        Get
            Return _Alamat
        End Get
        Set(value As String)
            _Alamat = value
        End Set
    End Property

    Private _Telp As String
    <DataMember()> _
    Public Property Telp() As String
        Get
            Return _Telp
        End Get
        Set(value As String)
            _Telp = value
        End Set
    End Property

    Private _Email As String
    <DataMember()> _
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(value As String)
            _Email = value
        End Set
    End Property

    Private _PIC As String
    <DataMember()> _
    Public Property PIC() As String
        Get
            Return _PIC
        End Get
        Set(value As String)
            _PIC = value
        End Set
    End Property

    Private _Tag As String
    <DataMember()> _
    Public Property Tag() As String
        Get
            Return _Tag
        End Get
        Set(value As String)
            _Tag = value
        End Set
    End Property

    ''' <summary>
    ''' KodeAgen appears only here and in PengirimanPaketSetting; neither InsertCustomerB2B nor
    ''' EditCustomerB2B carries it, so a value read from this row has no member to travel back in on
    ''' those calls.
    ''' </summary>
    Private _KodeAgen As String
    <DataMember()> _
    Public Property KodeAgen() As String
        Get
            Return _KodeAgen
        End Get
        Set(value As String)
            _KodeAgen = value
        End Set
    End Property
End Class

''' <summary>
''' Request to add a customer, with the same fields as EditCustomerB2B minus KodeCustomer, so the
''' request has no way to supply a customer code. IsRequired is left false, so any element missing
''' from the message leaves its property Nothing. Members go on the wire in name order: Alamat,
''' Authentication, Code, Email, Nama, PIC, Tag, Telp, UserId.
''' </summary>
<DataContract()>
Public Class InsertCustomerB2B
    Private _Nama As String
    <DataMember()> _
    Public Property Nama() As String
        Get
            Return _Nama
        End Get
        Set(value As String)
            _Nama = value
        End Set
    End Property

    Private _Alamat As String
    <DataMember()> _
    Public Property Alamat() As String
        Get
            Return _Alamat
        End Get
        Set(value As String)
            _Alamat = value
        End Set
    End Property

    Private _Telp As String
    <DataMember()> _
    Public Property Telp() As String
        Get
            Return _Telp
        End Get
        Set(value As String)
            _Telp = value
        End Set
    End Property

    Private _Email As String
    <DataMember()> _
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(value As String)
            _Email = value
        End Set
    End Property

    Private _PIC As String
    <DataMember()> _
    Public Property PIC() As String
        Get
            Return _PIC
        End Get
        Set(value As String)
            _PIC = value
        End Set
    End Property

    Private _Tag As String
    <DataMember()> _
    Public Property Tag() As String
        Get
            Return _Tag
        End Get
        Set(value As String)
            _Tag = value
        End Set
    End Property

    ''' <summary>
    ''' UserId, Authentication and Code are plain strings in the same message body as the customer
    ''' data; nothing in this class checks or alters them, so whatever the client sets is serialized
    ''' as it stands.
    ''' </summary>
    Private _UserId As String
    <DataMember()> _
    Public Property UserId() As String
        Get
            Return _UserId
        End Get
        Set(value As String)
            _UserId = value
        End Set
    End Property

    Private _Authentication As String
    <DataMember()> _
    Public Property Authentication() As String
        Get
            Return _Authentication
        End Get
        Set(value As String)
            _Authentication = value
        End Set
    End Property

    Private _Code As String
    <DataMember()> _
    Public Property Code() As String
        Get
            Return _Code
        End Get
        Set(value As String)
            _Code = value
        End Set
    End Property
End Class

''' <summary>
''' Reply to InsertCustomerB2B. Result and Message are free strings with no enum behind them, so the
''' values a client may test for are fixed only by whatever fills them, not by this contract.
''' </summary>
<DataContract()> _
Public Class InsertCustomerB2B_Execution
    Private _Result As String
    <DataMember()> _
    Public Property Result() As String
        Get
            Return _Result
        End Get
        Set(value As String)
            _Result = value
        End Set
    End Property

    Private _Message As String
    <DataMember()> _
    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(value As String)
            _Message = value
        End Set
    End Property

    ''' <summary>
    ''' KodeCustomer is the only customer code returned by any reply here, and EditCustomerB2B and
    ''' DeleteCustomerB2B both need one; it stays Nothing when left unset.
    ''' </summary>
    Private _KodeCustomer As String
    <DataMember()> _
    Public Property KodeCustomer() As String
        Get
            Return _KodeCustomer
        End Get
        Set(value As String)
            _KodeCustomer = value
        End Set
    End Property
End Class

''' <summary>
''' Request to change a customer: the fields of InsertCustomerB2B plus KodeCustomer. Because
''' IsRequired is left false, an element missing from the message leaves its property Nothing, which
''' the receiver cannot tell apart from a value sent as nil. Tag is declared before PIC, but the
''' wire order is by name either way: Alamat, Authentication, Code, Email, KodeCustomer, Nama, PIC,
''' Tag, Telp, UserId.
''' </summary>
<DataContract()> _
Public Class EditCustomerB2B
    Private _KodeCustomer As String
    <DataMember()> _
    Public Property KodeCustomer() As String
        Get
            Return _KodeCustomer
        End Get
        Set(value As String)
            _KodeCustomer = value
        End Set
    End Property

    Private _Nama As String
    <DataMember()> _
    Public Property Nama() As String
        Get
            Return _Nama
        End Get
        Set(value As String)
            _Nama = value
        End Set
    End Property

    Private _Alamat As String
    <DataMember()> _
    Public Property Alamat() As String
        Get
            Return _Alamat
        End Get
        Set(value As String)
            _Alamat = value
        End Set
    End Property

    Private _Telp As String
    <DataMember()> _
    Public Property Telp() As String
        Get
            Return _Telp
        End Get
        Set(value As String)
            _Telp = value
        End Set
    End Property

    Private _Email As String
    <DataMember()> _
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(value As String)
            _Email = value
        End Set
    End Property
    Private _Tag As String
    <DataMember()> _
    Public Property Tag() As String
        Get
            Return _Tag
        End Get
        Set(value As String)
            _Tag = value
        End Set
    End Property

    Private _PIC As String
    <DataMember()> _
    Public Property PIC() As String
        Get
            Return _PIC
        End Get
        Set(value As String)
            _PIC = value
        End Set
    End Property

    Private _UserId As String
    <DataMember()> _
    Public Property UserId() As String
        Get
            Return _UserId
        End Get
        Set(value As String)
            _UserId = value
        End Set
    End Property

    Private _Authentication As String
    <DataMember()> _
    Public Property Authentication() As String
        Get
            Return _Authentication
        End Get
        Set(value As String)
            _Authentication = value
        End Set
    End Property

    Private _Code As String
    <DataMember()> _
    Public Property Code() As String
        Get
            Return _Code
        End Get
        Set(value As String)
            _Code = value
        End Set
    End Property
End Class

''' <summary>
''' Reply to an edit, with only the Result and Message pair; it has the same shape as
''' DeleteCustomerB2B_Execution, but they are separate contract types, so changing one leaves the
''' other's wire format as it is.
''' </summary>
<DataContract()> _
Public Class EditCustomerB2B_Execution
    Private _Result As String
    <DataMember()> _
    Public Property Result() As String
        Get
            Return _Result
        End Get
        Set(value As String)
            _Result = value
        End Set
    End Property

    Private _Message As String
    <DataMember()> _
    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(value As String)
            _Message = value
        End Set
    End Property
End Class

''' <summary>
''' Request to remove a customer: just KodeCustomer plus the UserId, Authentication and Code
''' strings, written in the order Authentication, Code, KodeCustomer, UserId.
''' </summary>
<DataContract()> _
Public Class DeleteCustomerB2B
    Private _KodeCustomer As String
    <DataMember()> _
    Public Property KodeCustomer() As String
        Get
            Return _KodeCustomer
        End Get
        Set(value As String)
            _KodeCustomer = value
        End Set
    End Property

    Private _UserId As String
    <DataMember()> _
    Public Property UserId() As String
        Get
            Return _UserId
        End Get
        Set(value As String)
            _UserId = value
        End Set
    End Property

    Private _Authentication As String
    <DataMember()> _
    Public Property Authentication() As String
        Get
            Return _Authentication
        End Get
        Set(value As String)
            _Authentication = value
        End Set
    End Property

    Private _Code As String
    <DataMember()> _
    Public Property Code() As String
        Get
            Return _Code
        End Get
        Set(value As String)
            _Code = value
        End Set
    End Property
End Class

''' <summary>
''' A client that sends a DeleteCustomerB2B reads the outcome only from these two strings; no code
''' or row is echoed back.
''' </summary>
<DataContract()> _
Public Class DeleteCustomerB2B_Execution
    Private _Result As String
    <DataMember()> _
    Public Property Result() As String
        Get
            Return _Result
        End Get
        Set(value As String)
            _Result = value
        End Set
    End Property

    Private _Message As String
    <DataMember()> _
    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(value As String)
            _Message = value
        End Set
    End Property
End Class

''' <summary>
''' One entry of the product lookup held in PengirimanPaketSetting.produkList; KodeProduk has the
''' same name and type as CekTarifRetail.KodeProduk.
''' </summary>
<DataContract()> _
Public Class ProdukList
    Private _KodeProduk As String
    <DataMember()> _
    Public Property KodeProduk() As String
        Get
            Return _KodeProduk
        End Get
        Set(value As String)
            _KodeProduk = value
        End Set
    End Property

    Private _NamaProduk As String
    <DataMember()> _
    Public Property NamaProduk() As String
        Get
            Return _NamaProduk
        End Get
        Set(value As String)
            _NamaProduk = value
        End Set
    End Property
End Class

''' <summary>
''' One entry of the pickup lookup; KodePickup has the same name and type as
''' CekTarifRetail.KodePickup, and PengirimanPaketSetting pairs KodePickupDefault with PickupDefault
''' the same way this class pairs KodePickup with PickupPoint.
''' </summary>
<DataContract()> _
Public Class PickupPointList
    Private _KodePickup As String
    <DataMember()> _
    Public Property KodePickup() As String
        Get
            Return _KodePickup
        End Get
        Set(value As String)
            _KodePickup = value
        End Set
    End Property

    Private _PickupPoint As String
    <DataMember()> _
    Public Property PickupPoint() As String
        Get
            Return _PickupPoint
        End Get
        Set(value As String)
            _PickupPoint = value
        End Set
    End Property
End Class

''' <summary>
''' One entry of the destination lookup; KodeDestinasi has the same name and type as
''' CekTarifRetail.KodeDestinasi. Unlike pickups, PengirimanPaketSetting has no default destination
''' member.
''' </summary>
<DataContract()> _
Public Class DestinationPointList
    Private _KodeDestinasi As String
    <DataMember()> _
    Public Property KodeDestinasi() As String
        Get
            Return _KodeDestinasi
        End Get
        Set(value As String)
            _KodeDestinasi = value
        End Set
    End Property

    Private _DestinationPoint As String
    <DataMember()> _
    Public Property DestinationPoint() As String
        Get
            Return _DestinationPoint
        End Get
        Set(value As String)
            _DestinationPoint = value
        End Set
    End Property
End Class

''' <summary>
''' Groups KodeAgen and a default pickup with three lookup lists. With no constructor, the list
''' properties start as Nothing rather than empty, and DataContractSerializer runs neither
''' constructors nor field initializers when it reads, so a message without a list element leaves
''' that property Nothing; callers must check before looping.
''' </summary>
<DataContract()> _
Public Class PengirimanPaketSetting
    Private _KodeAgen As String
    <DataMember()> _
    Public Property KodeAgen() As String
        Get
            Return _KodeAgen
        End Get
        Set(value As String)
            _KodeAgen = value
        End Set
    End Property

    Private _KodePickupDefault As String
    <DataMember()> _
    Public Property KodePickupDefault() As String
        Get
            Return _KodePickupDefault
        End Get
        Set(value As String)
            _KodePickupDefault = value
        End Set
    End Property

    Private _PickupDefault As String
    <DataMember()> _
    Public Property PickupDefault() As String
        Get
            Return _PickupDefault
        End Get
        Set(value As String)
            _PickupDefault = value
        End Set
    End Property

    ''' <summary>
    ''' The lower-case names produkList, pickupPointList and destinationPointList are the exact
    ''' element names on the wire; changing their case to match the other members renames those
    ''' elements and breaks existing clients.
    ''' </summary>
    Private _produkList As List(Of ProdukList)
    <DataMember()> _
    Public Property produkList() As List(Of ProdukList)
        Get
            Return _produkList
        End Get
        Set(value As List(Of ProdukList))
            _produkList = value
        End Set
    End Property

    Private _pickupPointList As List(Of PickupPointList)
    <DataMember()> _
    Public Property pickupPointList() As List(Of PickupPointList)
        Get
            Return _pickupPointList
        End Get
        Set(value As List(Of PickupPointList))
            _pickupPointList = value
        End Set
    End Property

    Private _destinationPointList As List(Of DestinationPointList)
    <DataMember()> _
    Public Property destinationPointList() As List(Of DestinationPointList)
        Get
            Return _destinationPointList
        End Get
        Set(value As List(Of DestinationPointList))
            _destinationPointList = value
        End Set
    End Property
End Class

''' <summary>
''' Request to check a retail tariff for a shipment described by Berat, Panjang, Lebar, Tinggi and
''' Qty. Decimal and Integer members are value types, so one missing from the message arrives as 0
''' rather than Nothing: a request that omits Berat looks exactly like one that sends Berat 0.
''' Nothing here limits ranges, so zero or negative values reach the service unchanged.
''' </summary>
<DataContract()> _
Public Class CekTarifRetail
    Private _Berat As Decimal
    <DataMember()> _
    Public Property Berat() As Decimal
        Get
            Return _Berat
        End Get
        Set(value As Decimal)
            _Berat = value
        End Set
    End Property

    Private _Panjang As Decimal
    <DataMember()> _
    Public Property Panjang() As Decimal
        Get
            Return _Panjang
        End Get
        Set(value As Decimal)
            _Panjang = value
        End Set
    End Property

    Private _Lebar As Decimal
    <DataMember()> _
    Public Property Lebar() As Decimal
        Get
            Return _Lebar
        End Get
        Set(value As Decimal)
            _Lebar = value
        End Set
    End Property

    Private _Tinggi As Decimal
    <DataMember()> _
    Public Property Tinggi() As Decimal
        Get
            Return _Tinggi
        End Get
        Set(value As Decimal)
            _Tinggi = value
        End Set
    End Property

    Private _Qty As Integer
    <DataMember()> _
    Public Property Qty() As Integer
        Get
            Return _Qty
        End Get
        Set(value As Integer)
            _Qty = value
        End Set
    End Property

    ''' <summary>
    ''' Asuransi is a String, not a Boolean, so the contract puts no limit on its values;
    ''' NilaiBarang is a Decimal that is always present, 0 by default, whatever Asuransi holds.
    ''' </summary>
    Private _Asuransi As String
    <DataMember()> _
    Public Property Asuransi() As String
        Get
            Return _Asuransi
        End Get
        Set(value As String)
            _Asuransi = value
        End Set
    End Property

    Private _NilaiBarang As Decimal
    <DataMember()> _
    Public Property NilaiBarang() As Decimal
        Get
            Return _NilaiBarang
        End Get
        Set(value As Decimal)
            _NilaiBarang = value
        End Set
    End Property

    ''' <summary>
    ''' KodePickup, KodeDestinasi and KodeProduk share their names with the codes in
    ''' PickupPointList, DestinationPointList and ProdukList.
    ''' </summary>
    Private _KodePickup As String
    <DataMember()> _
    Public Property KodePickup() As String
        Get
            Return _KodePickup
        End Get
        Set(value As String)
            _KodePickup = value
        End Set
    End Property

    Private _KodeDestinasi As String
    <DataMember()> _
    Public Property KodeDestinasi() As String
        Get
            Return _KodeDestinasi
        End Get
        Set(value As String)
            _KodeDestinasi = value
        End Set
    End Property

    Private _KodeProduk As String
    <DataMember()> _
    Public Property KodeProduk() As String
        Get
            Return _KodeProduk
        End Get
        Set(value As String)
            _KodeProduk = value
        End Set
    End Property

    Private _KodeLayanan As String
    <DataMember()> _
    Public Property KodeLayanan() As String
        Get
            Return _KodeLayanan
        End Get
        Set(value As String)
            _KodeLayanan = value
        End Set
    End Property

    ''' <summary>
    ''' With no Order set, this class is written as Asuransi, Authentication, Berat, Code,
    ''' KodeDestinasi, KodeLayanan, KodePickup, KodeProduk, Lebar, NilaiBarang, Panjang, Qty,
    ''' Tinggi, UserId; DataContractSerializer skips elements that arrive out of that order, leaving
    ''' those members at their defaults.
    ''' </summary>
    Private _UserId As String
    <DataMember()> _
    Public Property UserId() As String
        Get
            Return _UserId
        End Get
        Set(value As String)
            _UserId = value
        End Set
    End Property

    Private _Authentication As String
    <DataMember()> _
    Public Property Authentication() As String
        Get
            Return _Authentication
        End Get
        Set(value As String)
            _Authentication = value
        End Set
    End Property

    Private _Code As String
    <DataMember()> _
    Public Property Code() As String
        Get
            Return _Code
        End Get
        Set(value As String)
            _Code = value
        End Set
    End Property
End Class
