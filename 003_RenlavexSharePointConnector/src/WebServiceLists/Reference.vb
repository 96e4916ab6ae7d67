' Defines the typed SOAP messages that a WCF client sends to and receives from a SharePoint lists
' web service. Each operation has a request or response message contract whose single Body field
' holds a data-contract class with the actual parameters or result. Because every message contract
' sets IsWrapped to false, the Body member's element, named after the operation (for example
' AddList or AddListResponse), sits directly inside the SOAP body in the SharePoint SOAP
' namespace. The parameter and result fields are serialized in their declared Order. Fields left
' as Nothing are omitted from the XML rather than sent as empty or nil elements.
Option Strict On
Option Explicit On


Namespace WebServiceLists
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class AddListRequest
        
        ''' <summary>
        ''' The Name here becomes the top-level element inside the SOAP body, so it must stay
        ''' exactly "AddList" in this namespace; renaming it would send an element the service does
        ''' not recognise as that operation.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="AddList", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.AddListRequestBody
        
        ''' <summary>
        ''' The parameterless constructor lets WCF create the message when it deserializes; Body
        ''' stays Nothing until the caller or the serializer assigns it.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the caller's body object by reference, so changes made to that object before the
        ''' call is sent still appear in the outgoing message.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.AddListRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class AddListResponse
        
        ''' <summary>
        ''' The response element is expected under the name "AddListResponse"; if the service
        ''' replies under any other name, Body is not populated from it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="AddListResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.AddListResponseBody
        
        ''' <summary>
        ''' Used by the serializer on the receiving side; Body is filled from the reply after
        ''' construction.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Mainly useful for building a response by hand, for example in tests, since the proxy
        ''' normally builds it from the reply.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.AddListResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class ApplyContentTypeToListRequest
        
        ''' <summary>
        ''' Wraps the parameters of the ApplyContentTypeToList call; with IsWrapped false this
        ''' element alone forms the SOAP body content.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="ApplyContentTypeToList", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.ApplyContentTypeToListRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Takes a fully built parameter object; the three parameters themselves are set on the
        ''' body, not here.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.ApplyContentTypeToListRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class ApplyContentTypeToListRequestBody
        
        ''' <summary>
        ''' Order 0 puts webUrl first in the element sequence. A Nothing value is left out of the
        ''' request entirely because EmitDefaultValue is false.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public webUrl As String
        
        ''' <summary>
        ''' Carried as plain text with no format check on this side; whatever string the caller
        ''' supplies is sent unchanged as the second element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public contentTypeId As String
        
        ''' <summary>
        ''' The third element. Reordering these Order values would change the XML sequence the
        ''' service receives, even though the field names stay the same.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public listName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets the fields in the same order as their serialization Order, so for example New(url,
        ''' id, name) yields webUrl, contentTypeId, listName in the request.
        ''' </summary>
        Public Sub New(ByVal webUrl As String, ByVal contentTypeId As String, ByVal listName As String)
            MyBase.New
            Me.webUrl = webUrl
            Me.contentTypeId = contentTypeId
            Me.listName = listName
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class ApplyContentTypeToListResponse
        
        ''' <summary>
        ''' Receiving side of ApplyContentTypeToList; the reply is read from the element named
        ''' "ApplyContentTypeToListResponse".
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="ApplyContentTypeToListResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.ApplyContentTypeToListResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given result body as-is; no result inspection happens in this class.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.ApplyContentTypeToListResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class ApplyContentTypeToListResponseBody
        
        ''' <summary>
        ''' The result arrives as a raw XML element, not as typed fields, so callers must read its
        ''' attributes and children themselves. If the reply has no such element, the field stays
        ''' Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public ApplyContentTypeToListResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Holds the XML result element directly; the node is kept as the same object, not cloned.
        ''' </summary>
        Public Sub New(ByVal ApplyContentTypeToListResult As System.Xml.XmlElement)
            MyBase.New
            Me.ApplyContentTypeToListResult = ApplyContentTypeToListResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class CheckInFileRequest
        
        ''' <summary>
        ''' Request message for CheckInFile, sent as a "CheckInFile" element in the SharePoint SOAP
        ''' namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckInFile", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.CheckInFileRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The file location and check-in details belong on the body object passed in here.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.CheckInFileRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class CheckInFileResponse
        
        ''' <summary>
        ''' Reply for CheckInFile, read from the "CheckInFileResponse" element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckInFileResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.CheckInFileResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.CheckInFileResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class CheckOutFileRequest
        
        ''' <summary>
        ''' Request message for CheckOutFile; the body's element name "CheckOutFile" identifies the
        ''' operation on the wire.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckOutFile", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.CheckOutFileRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.CheckOutFileRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class CheckOutFileRequestBody
        
        ''' <summary>
        ''' First element of the CheckOutFile parameters; omitted when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public pageUrl As String
        
        ''' <summary>
        ''' Although it reads like a flag, it is a String, so the caller must supply the textual
        ''' form the service expects; no conversion from a Boolean happens here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public checkoutToLocal As String
        
        ''' <summary>
        ''' Also a String rather than a date type, so any date formatting is up to the caller.
        ''' Passing Nothing leaves the element out of the request.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public lastmodified As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the three parameters in their serialization order: pageUrl, then
        ''' checkoutToLocal, then lastmodified.
        ''' </summary>
        Public Sub New(ByVal pageUrl As String, ByVal checkoutToLocal As String, ByVal lastmodified As String)
            MyBase.New
            Me.pageUrl = pageUrl
            Me.checkoutToLocal = checkoutToLocal
            Me.lastmodified = lastmodified
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class CheckOutFileResponse
        
        ''' <summary>
        ''' Reply for CheckOutFile, read from the "CheckOutFileResponse" element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CheckOutFileResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.CheckOutFileResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.CheckOutFileResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class CheckOutFileResponseBody
        
        ''' <summary>
        ''' Unlike the other fields here, this member does not set EmitDefaultValue to false, so
        ''' False is written out rather than omitted. When reading a reply that lacks the element,
        ''' the field keeps its default of False, which looks the same as a failed check-out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public CheckOutFileResult As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Lets a caller or test build a response carrying a known True or False outcome.
        ''' </summary>
        Public Sub New(ByVal CheckOutFileResult As Boolean)
            MyBase.New
            Me.CheckOutFileResult = CheckOutFileResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class CreateContentTypeRequest
        
        ''' <summary>
        ''' Request message for CreateContentType, sent as a "CreateContentType" element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CreateContentType", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.CreateContentTypeRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' All six CreateContentType parameters travel inside this single body object.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.CreateContentTypeRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class CreateContentTypeRequestBody
        
        ''' <summary>
        ''' Order 0 through 5 below fix the element sequence. A field left as Nothing is skipped, so
        ''' the service sees only the parameters that were set.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public displayName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public parentType As String
        
        ''' <summary>
        ''' Passed as an XML element, so the caller builds the field definitions as markup; this
        ''' class neither checks nor changes that markup.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public fields As System.Xml.XmlElement
        
        ''' <summary>
        ''' Also raw XML; for example, a properties element built by the caller is embedded as the
        ''' fifth element of the request.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public contentTypeProperties As System.Xml.XmlElement
        
        ''' <summary>
        ''' Sent as text in the last position; a Boolean-like value must already be formatted as a
        ''' string by the caller.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public addToView As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns every parameter in the same sequence as its Order value; supplying Nothing for
        ''' an optional one, such as addToView, drops that element from the request.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal displayName As String, ByVal parentType As String, ByVal fields As System.Xml.XmlElement, ByVal contentTypeProperties As System.Xml.XmlElement, ByVal addToView As String)
            MyBase.New
            Me.listName = listName
            Me.displayName = displayName
            Me.parentType = parentType
            Me.fields = fields
            Me.contentTypeProperties = contentTypeProperties
            Me.addToView = addToView
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class CreateContentTypeResponse
        
        ''' <summary>
        ''' Reply for CreateContentType, read from the "CreateContentTypeResponse" element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CreateContentTypeResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.CreateContentTypeResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.CreateContentTypeResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class DeleteAttachmentRequest
        
        ''' <summary>
        ''' Request message for DeleteAttachment, identified on the wire by the "DeleteAttachment"
        ''' element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteAttachment", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.DeleteAttachmentRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.DeleteAttachmentRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class DeleteAttachmentResponse
        
        ''' <summary>
        ''' Reply for DeleteAttachment, read from the "DeleteAttachmentResponse" element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteAttachmentResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.DeleteAttachmentResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.DeleteAttachmentResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class DeleteContentTypeResponseBody
        
        ''' <summary>
        ''' The DeleteContentType outcome comes back as an XML element to be inspected by the
        ''' caller; an absent element leaves this Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public DeleteContentTypeResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the given XML node as the result without parsing it.
        ''' </summary>
        Public Sub New(ByVal DeleteContentTypeResult As System.Xml.XmlElement)
            MyBase.New
            Me.DeleteContentTypeResult = DeleteContentTypeResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class DeleteListRequest
        
        ''' <summary>
        ''' Request message for DeleteList, sent as the "DeleteList" element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteList", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.DeleteListRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.DeleteListRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class DeleteListResponse
        
        ''' <summary>
        ''' Reply for DeleteList, read from the "DeleteListResponse" element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteListResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.DeleteListResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.DeleteListResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class GetAttachmentCollectionRequest
        
        ''' <summary>
        ''' Request message for GetAttachmentCollection, sent as the "GetAttachmentCollection"
        ''' element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetAttachmentCollection", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.GetAttachmentCollectionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.GetAttachmentCollectionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class GetAttachmentCollectionRequestBody
        
        ''' <summary>
        ''' First parameter of GetAttachmentCollection; omitted from the request when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        ''' <summary>
        ''' The item identifier is a String, so a numeric ID must be converted to text by the
        ''' caller, for example 7 sent as "7".
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public listItemID As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets the list and item identifiers in their serialization order.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal listItemID As String)
            MyBase.New
            Me.listName = listName
            Me.listItemID = listItemID
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class GetAttachmentCollectionResponseBody
        
        ''' <summary>
        ''' The attachment list arrives as one XML element; callers walk its child nodes to find
        ''' each attachment, and get Nothing if the reply carried no result element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetAttachmentCollectionResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the XML result node as received.
        ''' </summary>
        Public Sub New(ByVal GetAttachmentCollectionResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetAttachmentCollectionResult = GetAttachmentCollectionResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class GetListAndViewRequest
        
        ''' <summary>
        ''' Request message for GetListAndView, sent as a "GetListAndView" element in the SharePoint
        ''' SOAP namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetListAndView", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.GetListAndViewRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given parameter body for sending; the list and view identifiers are set on
        ''' that body, not on this message.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.GetListAndViewRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
End Namespace
