Imports System.Configuration
Imports System.ServiceModel.Configuration
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports System.ServiceModel.Dispatcher
Imports System.Runtime.Serialization.Json

''' <summary>
''' The webHttp endpoint behavior element with defaultBodyStyle and defaultOutgoingResponseFormat, which
''' Mono's own element does not read; Web.config registers it under the name "webHttp".
''' </summary>
Public Class WebHttpElement
    Inherits BehaviorExtensionElement

    ''' <summary>
    ''' When the config element omits this attribute, Bare is read. With Bare, the behavior below
    ''' keeps the base formatters for both requests and replies.
    ''' </summary>
    <ConfigurationProperty("defaultBodyStyle", DefaultValue:=WebMessageBodyStyle.Bare)>
    Public Property DefaultBodyStyle As WebMessageBodyStyle
        Get
            ' Reads the value from the element's configuration property bag, filled when the
            ' section is parsed. CType unboxes the stored enum.
            Return CType(Me("defaultBodyStyle"), WebMessageBodyStyle)
        End Get
        Set(value As WebMessageBodyStyle)
            Me("defaultBodyStyle") = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to Xml. The reply formatter is replaced only when this is Json and the body style
    ''' is Wrapped.
    ''' </summary>
    <ConfigurationProperty("defaultOutgoingResponseFormat", DefaultValue:=WebMessageFormat.Xml)>
    Public Property DefaultOutgoingResponseFormat As WebMessageFormat
        Get
            Return CType(Me("defaultOutgoingResponseFormat"), WebMessageFormat)
        End Get
        Set(value As WebMessageFormat)
            Me("defaultOutgoingResponseFormat") = value
        End Set
    End Property

    Public Overrides ReadOnly Property BehaviorType As Type
        Get
            ' Tells the configuration system which type CreateBehavior returns.
            Return GetType(WrappedJsonWebHttpBehavior)
        End Get
    End Property

    Protected Overrides Function CreateBehavior() As Object
        ' Copies both config values onto a new behavior, where the two formatter overrides below
        ' read them back.
        Return New WrappedJsonWebHttpBehavior With {.DefaultBodyStyle = DefaultBodyStyle, .DefaultOutgoingResponseFormat = DefaultOutgoingResponseFormat}
    End Function
End Class

''' <summary>
''' Mono's formatter reads a wrapped request body once per parameter and fails from the second on;
''' this one reads the JSON object once and gives each parameter its member of the same name.
''' </summary>
Public Class WrappedJsonWebHttpBehavior
    Inherits WebHttpBehavior

    Protected Overrides Function GetRequestDispatchFormatter(operationDescription As OperationDescription, endpoint As ServiceEndpoint) As IDispatchMessageFormatter
        Dim Inner As IDispatchMessageFormatter = MyBase.GetRequestDispatchFormatter(operationDescription, endpoint)
        ' Only Wrapped bodies are taken over; Bare requests keep the base formatter.
        If DefaultBodyStyle <> WebMessageBodyStyle.Wrapped Then Return Inner
        Return New WrappedJsonRequestFormatter(Inner, operationDescription)
    End Function

    Protected Overrides Function GetReplyDispatchFormatter(operationDescription As OperationDescription, endpoint As ServiceEndpoint) As IDispatchMessageFormatter
        Dim Inner As IDispatchMessageFormatter = MyBase.GetReplyDispatchFormatter(operationDescription, endpoint)
        ' Messages(0) is the request and Messages(1) the reply. A one-way operation has fewer than
        ' two messages, and OrElse stops before Messages(1) is indexed. A reply with no body parts
        ' has no ByRef values to add, so it also keeps the base formatter.
        If DefaultBodyStyle <> WebMessageBodyStyle.Wrapped OrElse DefaultOutgoingResponseFormat <> WebMessageFormat.Json OrElse operationDescription.Messages.Count < 2 OrElse operationDescription.Messages(1).Body.Parts.Count = 0 Then Return Inner
        Return New WrappedJsonReplyFormatter(Inner, operationDescription)
    End Function

    ''' <summary>
    ''' Mono's wrapped JSON reply holds the result only; this one adds the ByRef parameters next to it,
    ''' each under its own name, as .NET's does.
    ''' </summary>
    Private Class WrappedJsonReplyFormatter
        Implements IDispatchMessageFormatter

        Private ReadOnly _inner As IDispatchMessageFormatter
        Private ReadOnly _operation As OperationDescription

        Public Sub New(inner As IDispatchMessageFormatter, operation As OperationDescription)
            _inner = inner
            _operation = operation
        End Sub

        ''' <summary>
        ''' Requests pass through unchanged; only the reply is reshaped by this class.
        ''' </summary>
        Public Sub DeserializeRequest(message As Message, parameters() As Object) Implements IDispatchMessageFormatter.DeserializeRequest
            _inner.DeserializeRequest(message, parameters)
        End Sub

        Public Function SerializeReply(messageVersion As MessageVersion, parameters() As Object, result As Object) As Message Implements IDispatchMessageFormatter.SerializeReply
            Dim Reply As Message = _inner.SerializeReply(messageVersion, parameters, result)
            ' Reading the body consumes the reply, which is why a new message is built from Body
            ' below.
            Dim Body As XElement = XElement.Load(Reply.GetReaderAtBodyContents())
            ' Each body part of the reply is a ByRef parameter. Part.Index is its slot in
            ' parameters, which holds the value the operation left there.
            For Each Part As MessagePartDescription In _operation.Messages(1).Body.Parts
                Using Writer As Xml.XmlWriter = Body.CreateWriter()
                    ' Writes the value as a JSON-XML element named Part.Name, appended as a child
                    ' of the body's root object. For example, a ByRef String named msg holding
                    ' "ok" adds <msg type="string">ok</msg>, so the JSON gains "msg":"ok" beside
                    ' the result member.
                    Call New DataContractJsonSerializer(Part.Type, Part.Name).WriteObject(Writer, parameters(Part.Index))
                End Using
            Next
            Dim Merged As Message = Message.CreateMessage(Reply.Version, Reply.Headers.Action, Body.CreateReader())
            ' Keeps the reply's properties, among them the web body-format property that makes the
            ' encoder write JSON rather than XML.
            Merged.Properties.CopyProperties(Reply.Properties)
            Return Merged
        End Function
    End Class

    ''' <summary>
    ''' Used only for Wrapped request bodies. It loads the whole JSON object once and fills each
    ''' parameter from the member of the same name.
    ''' </summary>
    Private Class WrappedJsonRequestFormatter
        Implements IDispatchMessageFormatter

        Private ReadOnly _inner As IDispatchMessageFormatter
        Private ReadOnly _operation As OperationDescription

        Public Sub New(inner As IDispatchMessageFormatter, operation As OperationDescription)
            _inner = inner
            _operation = operation
        End Sub

        Public Sub DeserializeRequest(message As Message, parameters() As Object) Implements IDispatchMessageFormatter.DeserializeRequest
            ' An empty body leaves every parameter as the dispatcher passed it in.
            If message.IsEmpty Then Return
            ' The body arrives in the JSON-XML mapping: a root object element whose children are
            ' named after the JSON members.
            Dim Body As XElement = XElement.Load(message.GetReaderAtBodyContents())
            For Each Part As MessagePartDescription In _operation.Messages(0).Body.Parts
                ' Matching is by exact, case-sensitive element name. A missing member leaves its
                ' parameter unset, and extra members are ignored. For example, {"a":1,"b":"x"} for
                ' a As Integer at index 0 and b As String at index 1 gives parameters(0)=1 and
                ' parameters(1)="x".
                Dim Member As XElement = Body.Element(Part.Name)
                If Member IsNot Nothing Then
                    ' Passing Part.Name as the root name makes the serializer accept the member
                    ' element under its own name.
                    parameters(Part.Index) = New DataContractJsonSerializer(Part.Type, Part.Name).ReadObject(Member.CreateReader())
                End If
            Next
        End Sub

        Public Function SerializeReply(messageVersion As MessageVersion, parameters() As Object, result As Object) As Message Implements IDispatchMessageFormatter.SerializeReply
            ' Replies go through the base formatter unchanged.
            Return _inner.SerializeReply(messageVersion, parameters, result)
        End Function
    End Class
End Class
