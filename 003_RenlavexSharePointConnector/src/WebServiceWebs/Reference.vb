' Defines the SOAP message shapes used to call operations of the SharePoint Webs service, such as
' GetWebCollection, GetWeb, UpdateColumns, UpdateContentType, RevertCss and
' RemoveContentTypeXmlDocument. Each Request or Response class is an unwrapped WCF message
' contract holding one Body field, and that Body is the element that appears directly inside the
' SOAP body. The Body field points to a data contract class that carries the operation's
' parameters or its result. To send a call, code builds a body object, places it in the matching
' request class and passes that on; on receipt, the serializer fills the response class and its
' body, and results typed as XmlElement stay raw XML for the caller to walk. The classes keep no
' shared state and need no call order beyond setting Body before the message is serialized.
Option Strict On
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.ServiceModel
Imports System.Runtime.Serialization

Namespace WebServiceWebs
    
    ''' <summary>
    ''' Incoming message for the GetContentType operation. IsWrapped false means WCF writes no extra
    ''' wrapper element, so the Body field itself is read as the GetContentTypeResponse element in
    ''' the SharePoint SOAP namespace. That name and namespace must match the service's XML exactly,
    ''' or the element will not be matched to Body when the reply is read.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetContentTypeResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetContentTypeResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.GetContentTypeResponseBody
        
        ''' <summary>
        ''' Leaves Body as Nothing; code that builds or inspects an instance made this way must
        ''' assign Body before relying on it.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the argument without any check, so passing Nothing gives the same state as the
        ''' parameterless constructor.
        ''' </summary>
        Public Sub New(ByVal Body As WebServiceWebs.GetContentTypeResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for GetContentTypes. Its single body part is named GetContentTypes, which
    ''' is the element the service reads to pick the operation's parameters. Order 0 only fixes
    ''' position among body members; with one member it is simply first.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetContentTypesRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetContentTypes", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.GetContentTypesRequestBody
        
        ''' <summary>
        ''' Body stays Nothing until set; a request sent that way carries no
        ''' GetContentTypesRequestBody content.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Lets a caller build the request in one step from a prepared body object.
        ''' </summary>
        Public Sub New(ByVal Body As WebServiceWebs.GetContentTypesRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Incoming message for GetContentTypes; the reply element GetContentTypesResponse is bound to
    ''' Body by its name and the SharePoint SOAP namespace, so both must stay in step with the
    ''' service.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetContentTypesResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetContentTypesResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.GetContentTypesResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As WebServiceWebs.GetContentTypesResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for GetCustomizedPageStatus. The body part uses the operation name as its
    ''' element name, and GetCustomizedPageStatusRequestBody below supplies the fileUrl it carries.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetCustomizedPageStatusRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetCustomizedPageStatus", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.GetCustomizedPageStatusRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Wraps a prepared GetCustomizedPageStatusRequestBody; building the body first and then
        ''' this request is the order that produces a complete message.
        ''' </summary>
        Public Sub New(ByVal Body As WebServiceWebs.GetCustomizedPageStatusRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Parameters for GetCustomizedPageStatus, serialized by the data contract serializer in the
    ''' SharePoint SOAP namespace. EmitDefaultValue false means that when fileUrl is Nothing no
    ''' fileUrl element is written at all, so the service sees the parameter as absent rather than
    ''' as an explicit nil value.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetCustomizedPageStatusRequestBody
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public fileUrl As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets fileUrl directly; Nothing is accepted and leads to the element being left out when
        ''' the body is serialized.
        ''' </summary>
        Public Sub New(ByVal fileUrl As String)
            MyBase.New
            Me.fileUrl = fileUrl
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for GetListTemplates, whose body part is the GetListTemplates element in
    ''' the SharePoint SOAP namespace.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListTemplatesRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetListTemplates", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.GetListTemplatesRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given GetListTemplatesRequestBody unchanged; no validation happens before
        ''' serialization.
        ''' </summary>
        Public Sub New(ByVal Body As WebServiceWebs.GetListTemplatesRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Incoming message for GetListTemplates; Body receives the GetListTemplatesResponse element
    ''' when its name and namespace match the reply.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListTemplatesResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetListTemplatesResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.GetListTemplatesResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As WebServiceWebs.GetListTemplatesResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Incoming message for GetObjectIdFromUrl; the unwrapped layout binds the
    ''' GetObjectIdFromUrlResponse element straight to Body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetObjectIdFromUrlResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetObjectIdFromUrlResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.GetObjectIdFromUrlResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As WebServiceWebs.GetObjectIdFromUrlResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for GetWebCollection. The body part element is GetWebCollection; its
    ''' content comes from GetWebCollectionRequestBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetWebCollectionRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetWebCollection", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.GetWebCollectionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Takes the request body as given; with Nothing, Body remains unset just as after the
        ''' parameterless constructor.
        ''' </summary>
        Public Sub New(ByVal Body As WebServiceWebs.GetWebCollectionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Incoming message for GetWebCollection; the GetWebCollectionResponse element is bound to
    ''' Body, whose result field is defined in GetWebCollectionResponseBody below.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetWebCollectionResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetWebCollectionResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.GetWebCollectionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As WebServiceWebs.GetWebCollectionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Result holder for GetWebCollection. The result is typed as XmlElement, so the returned XML
    ''' subtree is kept as a node rather than mapped to typed members, and callers must read its
    ''' child elements and attributes themselves. Because EmitDefaultValue is false, a reply without
    ''' this element leaves GetWebCollectionResult as Nothing, which readers should check before
    ''' navigating it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetWebCollectionResponseBody
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetWebCollectionResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Accepts an already parsed XmlElement; this path builds a response body in code rather
        ''' than from a received message.
        ''' </summary>
        Public Sub New(ByVal GetWebCollectionResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetWebCollectionResult = GetWebCollectionResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Parameters for the GetWeb operation: the single webUrl string, written as an element in the
    ''' SharePoint SOAP namespace and left out entirely when Nothing because EmitDefaultValue is
    ''' false.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetWebRequestBody
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public webUrl As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets webUrl without checking its format; any string, or Nothing, is passed on to
        ''' serialization as is.
        ''' </summary>
        Public Sub New(ByVal webUrl As String)
            MyBase.New
            Me.webUrl = webUrl
        End Sub
    End Class
    
    ''' <summary>
    ''' Result holder for GetWeb. GetWebResult is kept as an XmlElement, so the web's properties
    ''' arrive as raw XML; when the reply lacks the element the field stays Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetWebResponseBody
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetWebResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Builds a result body from an existing XmlElement, keeping a reference to that element in
        ''' GetWebResult.
        ''' </summary>
        Public Sub New(ByVal GetWebResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetWebResult = GetWebResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for RemoveContentTypeXmlDocument; the RemoveContentTypeXmlDocument element
    ''' is the body part, filled from RemoveContentTypeXmlDocumentRequestBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class RemoveContentTypeXmlDocumentRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="RemoveContentTypeXmlDocument", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.RemoveContentTypeXmlDocumentRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As WebServiceWebs.RemoveContentTypeXmlDocumentRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Parameters for RemoveContentTypeXmlDocument. DataMember Order fixes element order:
    ''' contentTypeId (Order 0) is written before documentUri (Order 1). With both set, the body
    ''' holds contentTypeId then documentUri; with documentUri Nothing, EmitDefaultValue false drops
    ''' it and only contentTypeId is written. Changing an Order value changes the element sequence
    ''' the service receives.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class RemoveContentTypeXmlDocumentRequestBody
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public contentTypeId As String
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public documentUri As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Argument order matches the serialized order. Both parameters are strings, so swapping
        ''' them at a call site still compiles and silently sends each value under the other element
        ''' name.
        ''' </summary>
        Public Sub New(ByVal contentTypeId As String, ByVal documentUri As String)
            MyBase.New
            Me.contentTypeId = contentTypeId
            Me.documentUri = documentUri
        End Sub
    End Class
    
    ''' <summary>
    ''' Incoming message for RemoveContentTypeXmlDocument; Body is bound to the
    ''' RemoveContentTypeXmlDocumentResponse element by name and namespace.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class RemoveContentTypeXmlDocumentResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="RemoveContentTypeXmlDocumentResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.RemoveContentTypeXmlDocumentResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As WebServiceWebs.RemoveContentTypeXmlDocumentResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for RevertCss; the body part is the RevertCss element, carrying the cssFile
    ''' value from RevertCssRequestBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class RevertCssRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="RevertCss", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.RevertCssRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As WebServiceWebs.RevertCssRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Parameters for RevertCss: one cssFile string in the SharePoint SOAP namespace. When cssFile
    ''' is Nothing the element is omitted because EmitDefaultValue is false.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class RevertCssRequestBody
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public cssFile As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns cssFile without validation; what counts as an acceptable value is decided by the
        ''' service, not here.
        ''' </summary>
        Public Sub New(ByVal cssFile As String)
            MyBase.New
            Me.cssFile = cssFile
        End Sub
    End Class
    
    ''' <summary>
    ''' Incoming message for RevertCss; the RevertCssResponse element maps to Body through the
    ''' unwrapped contract.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class RevertCssResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="RevertCssResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.RevertCssResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As WebServiceWebs.RevertCssResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for RevertFileContentStream, whose body part is the RevertFileContentStream
    ''' element filled from RevertFileContentStreamRequestBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class RevertFileContentStreamRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="RevertFileContentStream", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.RevertFileContentStreamRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As WebServiceWebs.RevertFileContentStreamRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Parameters for RevertFileContentStream: one fileUrl string, written at Order 0 and left out
    ''' when Nothing because EmitDefaultValue is false.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class RevertFileContentStreamRequestBody
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public fileUrl As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores fileUrl as given, Nothing included.
        ''' </summary>
        Public Sub New(ByVal fileUrl As String)
            MyBase.New
            Me.fileUrl = fileUrl
        End Sub
    End Class
    
    ''' <summary>
    ''' Incoming message for RevertFileContentStream; Body is matched to the
    ''' RevertFileContentStreamResponse element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class RevertFileContentStreamResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="RevertFileContentStreamResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.RevertFileContentStreamResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As WebServiceWebs.RevertFileContentStreamResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for UpdateColumns; its UpdateColumns body element carries the three field
    ''' sets from UpdateColumnsRequestBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateColumnsRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateColumns", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.UpdateColumnsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As WebServiceWebs.UpdateColumnsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Parameters for UpdateColumns as three raw XML fragments written in Order 0, 1, 2: newFields,
    ''' updateFields, deleteFields. Each XmlElement goes out as supplied, with no schema check here.
    ''' Any of them left Nothing is omitted, since EmitDefaultValue is false; for example, with only
    ''' newFields and deleteFields set the body holds newFields followed by deleteFields, and no
    ''' updateFields element appears.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateColumnsRequestBody
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public newFields As System.Xml.XmlElement
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public updateFields As System.Xml.XmlElement
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public deleteFields As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameter order matches the serialized Order values. All three are XmlElement, so a
        ''' misordered call compiles and sends, say, deletions under the newFields element.
        ''' </summary>
        Public Sub New(ByVal newFields As System.Xml.XmlElement, ByVal updateFields As System.Xml.XmlElement, ByVal deleteFields As System.Xml.XmlElement)
            MyBase.New
            Me.newFields = newFields
            Me.updateFields = updateFields
            Me.deleteFields = deleteFields
        End Sub
    End Class
    
    ''' <summary>
    ''' Incoming message for UpdateColumns; the UpdateColumnsResponse element is bound to Body by
    ''' name and namespace.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateColumnsResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateColumnsResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.UpdateColumnsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As WebServiceWebs.UpdateColumnsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing message for UpdateContentType; the UpdateContentType body element is filled from
    ''' UpdateContentTypeRequestBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateContentTypeRequest
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateContentType", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.UpdateContentTypeRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As WebServiceWebs.UpdateContentTypeRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Parameters for UpdateContentType, written in Order 0 to 4: contentTypeId,
    ''' contentTypeProperties, newFields, updateFields, deleteFields. Only contentTypeId is a
    ''' string; the other four are raw XmlElement fragments passed through unchanged. A member left
    ''' Nothing is dropped, so sending only contentTypeId and newFields yields exactly those two
    ''' elements in that order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateContentTypeRequestBody
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public contentTypeId As String
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public contentTypeProperties As System.Xml.XmlElement
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public newFields As System.Xml.XmlElement
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public updateFields As System.Xml.XmlElement
        
        '''<remarks/>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public deleteFields As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments follow the serialized Order values. The four XmlElement parameters share a
        ''' type, so misordering them at a call site is not caught by the compiler.
        ''' </summary>
        Public Sub New(ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlElement, ByVal newFields As System.Xml.XmlElement, ByVal updateFields As System.Xml.XmlElement, ByVal deleteFields As System.Xml.XmlElement)
            MyBase.New
            Me.contentTypeId = contentTypeId
            Me.contentTypeProperties = contentTypeProperties
            Me.newFields = newFields
            Me.updateFields = updateFields
            Me.deleteFields = deleteFields
        End Sub
    End Class
    
    ''' <summary>
    ''' Incoming message for UpdateContentType; the UpdateContentTypeResponse element in the
    ''' SharePoint SOAP namespace is bound to Body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateContentTypeResponse
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateContentTypeResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As WebServiceWebs.UpdateContentTypeResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the supplied UpdateContentTypeResponseBody without checks, so Nothing leaves Body
        ''' unset.
        ''' </summary>
        Public Sub New(ByVal Body As WebServiceWebs.UpdateContentTypeResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
End Namespace
