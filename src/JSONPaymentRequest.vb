' Maps a nested JSON payment notification onto data-contract classes so the whole payload can be
' deserialized as one object graph. The outer request holds business and timestamp fields and
' wraps a data object. That object holds the payment detail and method, and the method nests the
' QR code, its channel properties and billing information. Members typed Object take any JSON
' value, including null, without a fixed shape.
Imports Microsoft.VisualBasic
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.ServiceModel.Web

<DataContract()>
Public Class PaymentRequest
    <DataMember()>
    Public Property created As String
    <DataMember()>
    Public Property business_id As String
    ''' <summary>
    ''' When the JSON has no data member, this stays Nothing, so callers must check it before
    ''' reading nested fields.
    ''' </summary>
    <DataMember()>
    Public Property data As DataX
    <DataMember()>
    Public Property api_version As Object
End Class

<DataContract()>
Public Class DataX
    <DataMember()>
    Public Property id As String
    <DataMember()>
    Public Property items As Object
    ''' <summary>
    ''' Typed as Integer, so only whole-number amounts fit.
    ''' </summary>
    <DataMember()>
    Public Property amount As Integer
    <DataMember()>
    Public Property status As String
    <DataMember()>
    Public Property country As String
    <DataMember()>
    Public Property created As String
    <DataMember()>
    Public Property updated As String
    <DataMember()>
    Public Property currency As String
    <DataMember()>
    Public Property metadata As Object
    <DataMember()>
    Public Property customer_id As Object
    <DataMember()>
    Public Property description As Object
    <DataMember()>
    Public Property failure_code As Object
    <DataMember()>
    Public Property reference_id As String
    <DataMember()>
    Public Property payment_detail As DetailX
    <DataMember()>
    Public Property payment_method As MethodX
    <DataMember()>
    Public Property channel_properties As Object
    <DataMember()>
    Public Property payment_request_id As String
End Class

<DataContract()>
Public Class DetailX
    <DataMember()>
    Public Property receipt_id As String
    <DataMember()>
    Public Property issuer_name As String
End Class

''' <summary>
''' Of the channel-specific members, only qr_code and billing_information have typed shapes. Card,
''' ewallet, direct_debit, virtual_account and the other channels stay untyped Objects.
''' </summary>
<DataContract()>
Public Class MethodX
    <DataMember()>
    Public Property id As String
    <DataMember()>
    Public Property card As Object
    <DataMember()>
    Public Property type As String
    <DataMember()>
    Public Property status As String
    <DataMember()>
    Public Property created As String
    <DataMember()>
    Public Property ewallet As Object
    <DataMember()>
    Public Property qr_code As QR_Code
    <DataMember()>
    Public Property updated As String
    <DataMember()>
    Public Property metadata As Object
    <DataMember()>
    Public Property description As Object
    <DataMember()>
    Public Property reusability As String
    <DataMember()>
    Public Property direct_debit As Object
    <DataMember()>
    Public Property reference_id As String
    <DataMember()>
    Public Property virtual_account As Object
    <DataMember()>
    Public Property over_the_counter As Object
    <DataMember()>
    Public Property billing_information As BillingX
    <DataMember()>
    Public Property direct_bank_transfer As Object
End Class

''' <summary>
''' Its amount and currency repeat the same fields on DataX. Its channel_properties is typed
''' PropertiesX, unlike the Object-typed member of that name on DataX.
''' </summary>
<DataContract()>
Public Class QR_Code
    <DataMember()>
    Public Property amount As Integer
    <DataMember()>
    Public Property currency As String
    <DataMember()>
    Public Property channel_code As String
    <DataMember()>
    Public Property channel_properties As PropertiesX
End Class

<DataContract()>
Public Class PropertiesX
    ''' <summary>
    ''' The QR payload and its expiry time are both kept as unparsed strings.
    ''' </summary>
    <DataMember()>
    Public Property qr_string As String
    <DataMember()>
    Public Property expires_at As String
End Class

''' <summary>
''' Only country is typed as String. The other address parts are Object, so null values deserialize
''' without error.
''' </summary>
<DataContract()>
Public Class BillingX
    <DataMember()>
    Public Property city As Object
    <DataMember()>
    Public Property country As String
    <DataMember()>
    Public Property postal_code As Object
    <DataMember()>
    Public Property street_line1 As Object
    <DataMember()>
    Public Property street_line2 As Object
    <DataMember()>
    Public Property province_state As Object
End Class
