''' <summary>
''' The attribute sets no Name or Namespace, so the wire name is the class name and the namespace
''' comes from RensaTix. Renaming either breaks existing clients. Only members marked DataMember
''' are serialized.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class CekTarifRetail_Execution
    ''' <summary>
    ''' No DataMember sets Order, so DataContractSerializer writes these members alphabetically
    ''' rather than in declaration order. Each wire element name is the property name exactly as
    ''' spelled, case included.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Property Result As String
    <System.Runtime.Serialization.DataMember()> Public Property Message As String
    <System.Runtime.Serialization.DataMember()> Public Property KodeProduk As String
    <System.Runtime.Serialization.DataMember()> Public Property Produk As String
    ''' <summary>
    ''' Decimal members are value types, so an absent element deserializes as 0 rather than Nothing.
    ''' A reader cannot tell a zero weight or fee from an omitted one.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Property Berat As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property BeratDimensi As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property BeratFinal As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property BiayaAsuransi As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property PersenDiskonSpesial As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property NilaiDiskonSpesial As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property PersenDiskonUmum As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property NilaiDiskonUmum As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property BiayaKirimDasar As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property TotalBiayaTanpaAsuransi As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property TotalBiayaKirim As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property Catatan As String
    <System.Runtime.Serialization.DataMember()> Public Property KodeAgenTujuan As String
    <System.Runtime.Serialization.DataMember()> Public Property AgenTujuan As String
    ''' <summary>
    ''' The lowercase leading d is also the wire name, so clients must match it exactly. When the
    ''' element is absent, the list stays Nothing rather than becoming an empty list.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Property daftarPerjalananTersediaList As List(Of DaftarPerjalananTersedia)
End Class

''' <summary>
''' No Name or Namespace is set here either, so the same naming rules as the class above apply. Each
''' entry is written as a nested element inside daftarPerjalananTersediaList.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class DaftarPerjalananTersedia
    <System.Runtime.Serialization.DataMember()> Public Property KodePerjalanan As String
    <System.Runtime.Serialization.DataMember()> Public Property OriginDestination As String
    ''' <summary>
    ''' The departure time travels as plain text, so serialization neither parses nor checks its
    ''' format and passes it through unchanged.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Property WaktuKeberangkatan As String
    <System.Runtime.Serialization.DataMember()> Public Property TipeBus As String
    <System.Runtime.Serialization.DataMember()> Public Property NoPlatKendaraan As String
End Class

''' <summary>
''' Members missing from incoming data keep their defaults: 0 for Koli, Berat and NilaiBarang, and
''' Nothing for the strings. Nothing in this class rejects such input.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class CekTarifB2B
    <System.Runtime.Serialization.DataMember()> Public Property Koli As Integer
    <System.Runtime.Serialization.DataMember()> Public Property Berat As Decimal
    ''' <summary>
    ''' Asuransi is free text rather than Boolean, so this contract accepts any string and leaves
    ''' its meaning to the code that reads it.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Property Asuransi As String
    <System.Runtime.Serialization.DataMember()> Public Property NilaiBarang As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property KodePickup As String
    <System.Runtime.Serialization.DataMember()> Public Property KodeDestinasi As String
    <System.Runtime.Serialization.DataMember()> Public Property KodeLayanan As String
    <System.Runtime.Serialization.DataMember()> Public Property KodeCustomer As String
    <System.Runtime.Serialization.DataMember()> Public Property UserId As String
    ''' <summary>
    ''' Authentication and Code are ordinary string members and are serialized alongside the rest
    ''' with no special handling in this class.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Property Authentication As String
    <System.Runtime.Serialization.DataMember()> Public Property Code As String
End Class

''' <summary>
''' This class shares most member names with CekTarifRetail_Execution but does not inherit from it.
''' A member added to one contract does not appear in the other.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class CekTarifB2B_Execution
    <System.Runtime.Serialization.DataMember()> Public Property Result As String
    <System.Runtime.Serialization.DataMember()> Public Property Message As String
    <System.Runtime.Serialization.DataMember()> Public Property MaxBeratPerKoli As Decimal
    ''' <summary>
    ''' The Koli on CekTarifB2B is Integer, but this Koli is Decimal, so it is written in decimal
    ''' form on the wire.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Property Koli As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property PengaliKoli As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property BiayaAsuransi As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property PersenDiskonSpesial As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property NilaiDiskonSpesial As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property PersenDiskonUmum As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property NilaiDiskonUmum As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property BiayaKirimDasar As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property TotalBiayaTanpaAsuransi As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property TotalBiayaKirim As Decimal
    <System.Runtime.Serialization.DataMember()> Public Property Catatan As String
    <System.Runtime.Serialization.DataMember()> Public Property KodeAgenTujuan As String
    <System.Runtime.Serialization.DataMember()> Public Property AgenTujuan As String
    ''' <summary>
    ''' This reuses DaftarPerjalananTersedia, so any change to that class alters both response
    ''' contracts at once.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Property daftarPerjalananTersediaList As List(Of DaftarPerjalananTersedia)
End Class
