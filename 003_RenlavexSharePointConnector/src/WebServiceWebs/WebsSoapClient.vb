' Provides message types for the SharePoint Webs SOAP operations UpdateContentType,
' UpdateContentTypeXmlDocument and WebUrlFromPageUrl, and a WCF client that exposes the operations
' of the WebsSoap contract. Each request or response class wraps a single body object, and that
' body's data members become the child elements of the operation element in the
' schemas.microsoft.com/sharepoint/soap namespace. A call on the client starts in a convenience
' overload that takes plain strings or XML elements. That overload copies them into a new request
' and body and passes the request through the WebsSoap interface to the member bound to that
' operation. That member forwards it to the ClientBase channel, and the overload then returns the
' single result field from the response body. The client declares no fields of its own, so its
' only setup is the binding and endpoint address given to its constructor.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization

Namespace WebServiceWebs
    
    ''' <summary>
    ''' Body of the UpdateContentType reply. The DataContract namespace decides which XML namespace
    ''' the serializer expects for the member element, so it has to match the namespace the service
    ''' writes or the field stays Nothing after deserialization.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateContentTypeResponseBody
        
        ''' <summary>
        ''' EmitDefaultValue false means a Nothing value produces no element when this object is
        ''' serialized, and Order 0 places it first among the members.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public UpdateContentTypeResult As System.Xml.XmlElement
        
        Public Sub New(ByVal UpdateContentTypeResult As System.Xml.XmlElement)
            MyBase.New
            Me.UpdateContentTypeResult = UpdateContentTypeResult
        End Sub
    End Class
    
    ''' <summary>
    ''' With IsWrapped false no extra wrapper element is written around the body members, so the
    ''' Body member itself becomes the element placed directly inside soap:Body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateContentTypeXmlDocumentRequest
        
        ''' <summary>
        ''' Name and Namespace fix the operation element the service receives,
        ''' UpdateContentTypeXmlDocument in the SharePoint soap namespace; renaming the VB field
        ''' does not change the XML, but changing either argument here does.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateContentTypeXmlDocument", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeXmlDocumentRequestBody
        
        ''' <summary>
        ''' Leaves Body as Nothing; the client's convenience method assigns a fresh body right after
        ''' calling this constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeXmlDocumentRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Serialized as the content of the UpdateContentTypeXmlDocument element, with one child
    ''' element per data member, written in ascending Order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateContentTypeXmlDocumentRequestBody
        
        ''' <summary>
        ''' Order 0 writes this element before newDocument; when the string is Nothing the element
        ''' is left out entirely instead of being sent empty.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public contentTypeId As String
        
        ''' <summary>
        ''' Carries an arbitrary XML fragment as the element's content. For contentTypeId "id1" and
        ''' a document element, the body holds a contentTypeId element containing "id1", then a
        ''' newDocument element wrapping the fragment; if this field is Nothing only the
        ''' contentTypeId element is sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public newDocument As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores both references as given; no validation, so either may be Nothing, which simply
        ''' drops that element from the message.
        ''' </summary>
        Public Sub New(ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlElement)
            MyBase.New
            Me.contentTypeId = contentTypeId
            Me.newDocument = newDocument
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for UpdateContentTypeXmlDocument; because it is unwrapped, the deserializer
    ''' reads the element directly under soap:Body into Body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateContentTypeXmlDocumentResponse
        
        ''' <summary>
        ''' The reply must carry an element named UpdateContentTypeXmlDocumentResponse in this
        ''' namespace; a differently named element is not bound to this member.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateContentTypeXmlDocumentResponse", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeXmlDocumentResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeXmlDocumentResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateContentTypeXmlDocumentResponseBody
        
        ''' <summary>
        ''' Kept as a raw XmlElement, so any XML the service returns is passed through unparsed and
        ''' callers read it themselves; a missing result element leaves the field Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public UpdateContentTypeXmlDocumentResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal UpdateContentTypeXmlDocumentResult As System.Xml.XmlElement)
            MyBase.New
            Me.UpdateContentTypeXmlDocumentResult = UpdateContentTypeXmlDocumentResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for WebUrlFromPageUrl, built the same way as the request above: a single
    ''' unwrapped body member that is renamed to the operation element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class WebUrlFromPageUrlRequest
        
        ''' <summary>
        ''' Element name WebUrlFromPageUrl in the SharePoint soap namespace is what the service
        ''' receives under soap:Body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="WebUrlFromPageUrl", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceWebs.WebUrlFromPageUrlRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceWebs.WebUrlFromPageUrlRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds the only argument of WebUrlFromPageUrl as the one child element of the operation
    ''' element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class WebUrlFromPageUrlRequestBody
        
        ''' <summary>
        ''' A Nothing pageUrl is omitted from the XML because of EmitDefaultValue false, so the
        ''' service then receives an operation element with no pageUrl child.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public pageUrl As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal pageUrl As String)
            MyBase.New
            Me.pageUrl = pageUrl
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for WebUrlFromPageUrl, read unwrapped from the WebUrlFromPageUrlResponse
    ''' element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class WebUrlFromPageUrlResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="WebUrlFromPageUrlResponse", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceWebs.WebUrlFromPageUrlResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceWebs.WebUrlFromPageUrlResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Body of the WebUrlFromPageUrl reply with a single string result.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class WebUrlFromPageUrlResponseBody
        
        ''' <summary>
        ''' Returned as plain text rather than XML; stays Nothing when the reply has no
        ''' WebUrlFromPageUrlResult element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public WebUrlFromPageUrlResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal WebUrlFromPageUrlResult As String)
            MyBase.New
            Me.WebUrlFromPageUrlResult = WebUrlFromPageUrlResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Most operations appear as a pair of members: one bound to the WebsSoap interface member that
    ''' forwards the whole request message to the channel, and one public overload with plain
    ''' arguments that builds that message and unwraps the reply. The debugger attribute makes
    ''' stepping pass over these members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class WebsSoapClient
        Inherits System.ServiceModel.ClientBase(Of Renlavex.SharePointConnector.WebServiceWebs.WebsSoap)
        Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap
        
        ''' <summary>
        ''' Only constructor, so callers must create the binding and endpoint address in code.
        ''' ClientBase creates its channel the first time Channel is read and opens the client on
        ''' the first call if it has not been opened explicitly.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Interface implementation that forwards the request unchanged to the channel;
        ''' EditorBrowsable Advanced hides this message-level overload from default IntelliSense so
        ''' the plain overload below is what callers see.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetWebCollection(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.GetWebCollectionRequest) As Renlavex.SharePointConnector.WebServiceWebs.GetWebCollectionResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.GetWebCollection
            Return MyBase.Channel.GetWebCollection(request)
        End Function
        
        ''' <summary>
        ''' The request body is created with nothing set, so the operation is sent with no
        ''' arguments; the reply's GetWebCollectionResult XML is returned as is.
        ''' </summary>
        Public Function GetWebCollection() As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.GetWebCollectionRequest = New Renlavex.SharePointConnector.WebServiceWebs.GetWebCollectionRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.GetWebCollectionRequestBody()
            ' Casting Me to WebsSoap routes the call through the interface, so it reaches
            ' whichever method carries Implements WebsSoap.GetWebCollection, here the overload
            ' above, rather than recursing into this method.
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.GetWebCollectionResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).GetWebCollection(inValue)
            Return retVal.Body.GetWebCollectionResult
        End Function
        
        ''' <summary>
        ''' The VB name is irrelevant to callers of the contract; Implements binds it to
        ''' WebsSoap.GetWeb, and the GetWeb overload below reaches it only through the interface
        ''' cast.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceWebs_WebsSoap_GetWeb(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.GetWebRequest) As Renlavex.SharePointConnector.WebServiceWebs.GetWebResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.GetWeb
            Return MyBase.Channel.GetWeb(request)
        End Function
        
        ''' <summary>
        ''' Copies webUrl into the request body and returns the GetWebResult XML of the reply.
        ''' </summary>
        Public Function GetWeb(ByVal webUrl As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.GetWebRequest = New Renlavex.SharePointConnector.WebServiceWebs.GetWebRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.GetWebRequestBody()
            inValue.Body.webUrl = webUrl
            ' A SOAP fault from the service surfaces as an exception from this channel call, so
            ' nothing after it runs on failure.
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.GetWebResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).GetWeb(inValue)
            ' Body is read without a check, so the method depends on the reply message having its
            ' body member filled in.
            Return retVal.Body.GetWebResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetListTemplates(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.GetListTemplatesRequest) As Renlavex.SharePointConnector.WebServiceWebs.GetListTemplatesResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.GetListTemplates
            Return MyBase.Channel.GetListTemplates(request)
        End Function
        
        ''' <summary>
        ''' Sends an empty request body and returns the GetListTemplatesResult XML.
        ''' </summary>
        Public Function GetListTemplates() As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.GetListTemplatesRequest = New Renlavex.SharePointConnector.WebServiceWebs.GetListTemplatesRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.GetListTemplatesRequestBody()
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.GetListTemplatesResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).GetListTemplates(inValue)
            Return retVal.Body.GetListTemplatesResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetAllSubWebCollection(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.GetAllSubWebCollectionRequest) As Renlavex.SharePointConnector.WebServiceWebs.GetAllSubWebCollectionResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.GetAllSubWebCollection
            Return MyBase.Channel.GetAllSubWebCollection(request)
        End Function
        
        ''' <summary>
        ''' Same shape as GetListTemplates: no arguments, returns the GetAllSubWebCollectionResult
        ''' XML.
        ''' </summary>
        Public Function GetAllSubWebCollection() As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.GetAllSubWebCollectionRequest = New Renlavex.SharePointConnector.WebServiceWebs.GetAllSubWebCollectionRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.GetAllSubWebCollectionRequestBody()
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.GetAllSubWebCollectionResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).GetAllSubWebCollection(inValue)
            Return retVal.Body.GetAllSubWebCollectionResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceWebs_WebsSoap_WebUrlFromPageUrl(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.WebUrlFromPageUrlRequest) As Renlavex.SharePointConnector.WebServiceWebs.WebUrlFromPageUrlResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.WebUrlFromPageUrl
            Return MyBase.Channel.WebUrlFromPageUrl(request)
        End Function
        
        ''' <summary>
        ''' Uses the WebUrlFromPageUrl message types defined in this file: pageUrl goes into
        ''' WebUrlFromPageUrlRequestBody, and the string in WebUrlFromPageUrlResponseBody comes
        ''' back; passing Nothing sends the operation element without a pageUrl child.
        ''' </summary>
        Public Function WebUrlFromPageUrl(ByVal pageUrl As String) As String
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.WebUrlFromPageUrlRequest = New Renlavex.SharePointConnector.WebServiceWebs.WebUrlFromPageUrlRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.WebUrlFromPageUrlRequestBody()
            inValue.Body.pageUrl = pageUrl
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.WebUrlFromPageUrlResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).WebUrlFromPageUrl(inValue)
            Return retVal.Body.WebUrlFromPageUrlResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetContentTypes(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.GetContentTypesRequest) As Renlavex.SharePointConnector.WebServiceWebs.GetContentTypesResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.GetContentTypes
            Return MyBase.Channel.GetContentTypes(request)
        End Function
        
        ''' <summary>
        ''' No arguments; returns the GetContentTypesResult XML from the reply.
        ''' </summary>
        Public Function GetContentTypes() As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.GetContentTypesRequest = New Renlavex.SharePointConnector.WebServiceWebs.GetContentTypesRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.GetContentTypesRequestBody()
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.GetContentTypesResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).GetContentTypes(inValue)
            Return retVal.Body.GetContentTypesResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceWebs_WebsSoap_GetContentType(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.GetContentTypeRequest) As Renlavex.SharePointConnector.WebServiceWebs.GetContentTypeResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.GetContentType
            Return MyBase.Channel.GetContentType(request)
        End Function
        
        ''' <summary>
        ''' Sends only the content type id and returns the GetContentTypeResult XML.
        ''' </summary>
        Public Function GetContentType(ByVal contentTypeId As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.GetContentTypeRequest = New Renlavex.SharePointConnector.WebServiceWebs.GetContentTypeRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.GetContentTypeRequestBody()
            inValue.Body.contentTypeId = contentTypeId
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.GetContentTypeResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).GetContentType(inValue)
            Return retVal.Body.GetContentTypeResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CreateContentType(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.CreateContentTypeRequest) As Renlavex.SharePointConnector.WebServiceWebs.CreateContentTypeResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.CreateContentType
            Return MyBase.Channel.CreateContentType(request)
        End Function
        
        ''' <summary>
        ''' Copies all four arguments into the request body before sending; unlike most operations
        ''' here, the result comes back as a string rather than XML.
        ''' </summary>
        Public Function CreateContentType(ByVal displayName As String, ByVal parentType As String, ByVal newFields As System.Xml.XmlElement, ByVal contentTypeProperties As System.Xml.XmlElement) As String
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.CreateContentTypeRequest = New Renlavex.SharePointConnector.WebServiceWebs.CreateContentTypeRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.CreateContentTypeRequestBody()
            inValue.Body.displayName = displayName
            inValue.Body.parentType = parentType
            inValue.Body.newFields = newFields
            inValue.Body.contentTypeProperties = contentTypeProperties
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.CreateContentTypeResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).CreateContentType(inValue)
            Return retVal.Body.CreateContentTypeResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function UpdateContentType(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeRequest) As Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.UpdateContentType
            Return MyBase.Channel.UpdateContentType(request)
        End Function
        
        ''' <summary>
        ''' Each of the five arguments is copied into its own body field, so any of them may be
        ''' Nothing and the rest are still sent; returns the UpdateContentTypeResult XML.
        ''' </summary>
        Public Function UpdateContentType(ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlElement, ByVal newFields As System.Xml.XmlElement, ByVal updateFields As System.Xml.XmlElement, ByVal deleteFields As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeRequest = New Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeRequestBody()
            inValue.Body.contentTypeId = contentTypeId
            inValue.Body.contentTypeProperties = contentTypeProperties
            inValue.Body.newFields = newFields
            inValue.Body.updateFields = updateFields
            inValue.Body.deleteFields = deleteFields
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).UpdateContentType(inValue)
            Return retVal.Body.UpdateContentTypeResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceWebs_WebsSoap_DeleteContentType(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.DeleteContentTypeRequest) As Renlavex.SharePointConnector.WebServiceWebs.DeleteContentTypeResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.DeleteContentType
            Return MyBase.Channel.DeleteContentType(request)
        End Function
        
        ''' <summary>
        ''' Sends only the content type id and returns the DeleteContentTypeResult XML.
        ''' </summary>
        Public Function DeleteContentType(ByVal contentTypeId As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.DeleteContentTypeRequest = New Renlavex.SharePointConnector.WebServiceWebs.DeleteContentTypeRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.DeleteContentTypeRequestBody()
            inValue.Body.contentTypeId = contentTypeId
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.DeleteContentTypeResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).DeleteContentType(inValue)
            Return retVal.Body.DeleteContentTypeResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function UpdateContentTypeXmlDocument(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeXmlDocumentRequest) As Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeXmlDocumentResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.UpdateContentTypeXmlDocument
            Return MyBase.Channel.UpdateContentTypeXmlDocument(request)
        End Function
        
        ''' <summary>
        ''' Builds the message shown by the request types above: contentTypeId and newDocument fill
        ''' UpdateContentTypeXmlDocumentRequestBody in that order, and the
        ''' UpdateContentTypeXmlDocumentResult XML of the reply is returned.
        ''' </summary>
        Public Function UpdateContentTypeXmlDocument(ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeXmlDocumentRequest = New Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeXmlDocumentRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeXmlDocumentRequestBody()
            inValue.Body.contentTypeId = contentTypeId
            inValue.Body.newDocument = newDocument
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.UpdateContentTypeXmlDocumentResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).UpdateContentTypeXmlDocument(inValue)
            Return retVal.Body.UpdateContentTypeXmlDocumentResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function RemoveContentTypeXmlDocument(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.RemoveContentTypeXmlDocumentRequest) As Renlavex.SharePointConnector.WebServiceWebs.RemoveContentTypeXmlDocumentResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.RemoveContentTypeXmlDocument
            Return MyBase.Channel.RemoveContentTypeXmlDocument(request)
        End Function
        
        ''' <summary>
        ''' Sends the content type id and the document URI as two string fields and returns the
        ''' RemoveContentTypeXmlDocumentResult XML.
        ''' </summary>
        Public Function RemoveContentTypeXmlDocument(ByVal contentTypeId As String, ByVal documentUri As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.RemoveContentTypeXmlDocumentRequest = New Renlavex.SharePointConnector.WebServiceWebs.RemoveContentTypeXmlDocumentRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.RemoveContentTypeXmlDocumentRequestBody()
            inValue.Body.contentTypeId = contentTypeId
            inValue.Body.documentUri = documentUri
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.RemoveContentTypeXmlDocumentResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).RemoveContentTypeXmlDocument(inValue)
            Return retVal.Body.RemoveContentTypeXmlDocumentResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetColumns(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.GetColumnsRequest) As Renlavex.SharePointConnector.WebServiceWebs.GetColumnsResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.GetColumns
            Return MyBase.Channel.GetColumns(request)
        End Function
        
        ''' <summary>
        ''' No arguments; returns the GetColumnsResult XML.
        ''' </summary>
        Public Function GetColumns() As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.GetColumnsRequest = New Renlavex.SharePointConnector.WebServiceWebs.GetColumnsRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.GetColumnsRequestBody()
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.GetColumnsResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).GetColumns(inValue)
            Return retVal.Body.GetColumnsResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function UpdateColumns(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.UpdateColumnsRequest) As Renlavex.SharePointConnector.WebServiceWebs.UpdateColumnsResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.UpdateColumns
            Return MyBase.Channel.UpdateColumns(request)
        End Function
        
        ''' <summary>
        ''' Takes the same three field fragments as UpdateContentType but no content type id, and
        ''' returns the UpdateColumnsResult XML.
        ''' </summary>
        Public Function UpdateColumns(ByVal newFields As System.Xml.XmlElement, ByVal updateFields As System.Xml.XmlElement, ByVal deleteFields As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.UpdateColumnsRequest = New Renlavex.SharePointConnector.WebServiceWebs.UpdateColumnsRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.UpdateColumnsRequestBody()
            inValue.Body.newFields = newFields
            inValue.Body.updateFields = updateFields
            inValue.Body.deleteFields = deleteFields
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.UpdateColumnsResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).UpdateColumns(inValue)
            Return retVal.Body.UpdateColumnsResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceWebs_WebsSoap_GetCustomizedPageStatus(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.GetCustomizedPageStatusRequest) As Renlavex.SharePointConnector.WebServiceWebs.GetCustomizedPageStatusResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.GetCustomizedPageStatus
            Return MyBase.Channel.GetCustomizedPageStatus(request)
        End Function
        
        ''' <summary>
        ''' Returns the result field as a CustomizedPageStatus value instead of XML or a string.
        ''' </summary>
        Public Function GetCustomizedPageStatus(ByVal fileUrl As String) As Renlavex.SharePointConnector.WebServiceWebs.CustomizedPageStatus
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.GetCustomizedPageStatusRequest = New Renlavex.SharePointConnector.WebServiceWebs.GetCustomizedPageStatusRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.GetCustomizedPageStatusRequestBody()
            inValue.Body.fileUrl = fileUrl
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.GetCustomizedPageStatusResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).GetCustomizedPageStatus(inValue)
            Return retVal.Body.GetCustomizedPageStatusResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceWebs_WebsSoap_RevertFileContentStream(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.RevertFileContentStreamRequest) As Renlavex.SharePointConnector.WebServiceWebs.RevertFileContentStreamResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.RevertFileContentStream
            Return MyBase.Channel.RevertFileContentStream(request)
        End Function
        
        ''' <summary>
        ''' The reply is received and then dropped, so this Sub returns only after the service
        ''' answers, and a fault still raises an exception.
        ''' </summary>
        Public Sub RevertFileContentStream(ByVal fileUrl As String)
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.RevertFileContentStreamRequest = New Renlavex.SharePointConnector.WebServiceWebs.RevertFileContentStreamRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.RevertFileContentStreamRequestBody()
            inValue.Body.fileUrl = fileUrl
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.RevertFileContentStreamResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).RevertFileContentStream(inValue)
        End Sub
        
        ''' <summary>
        ''' This operation has no request or response message types. The interface member is itself
        ''' a parameterless Sub, so the same method both implements the contract and is what callers
        ''' use, and it calls the channel directly.
        ''' </summary>
        Public Sub RevertAllFileContentStreams() Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.RevertAllFileContentStreams
            MyBase.Channel.RevertAllFileContentStreams
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceWebs_WebsSoap_CustomizeCss(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.CustomizeCssRequest) As Renlavex.SharePointConnector.WebServiceWebs.CustomizeCssResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.CustomizeCss
            Return MyBase.Channel.CustomizeCss(request)
        End Function
        
        ''' <summary>
        ''' Sends cssFile and waits for the reply, whose content is not returned to the caller.
        ''' </summary>
        Public Sub CustomizeCss(ByVal cssFile As String)
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.CustomizeCssRequest = New Renlavex.SharePointConnector.WebServiceWebs.CustomizeCssRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.CustomizeCssRequestBody()
            inValue.Body.cssFile = cssFile
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.CustomizeCssResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).CustomizeCss(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceWebs_WebsSoap_RevertCss(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.RevertCssRequest) As Renlavex.SharePointConnector.WebServiceWebs.RevertCssResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.RevertCss
            Return MyBase.Channel.RevertCss(request)
        End Function
        
        ''' <summary>
        ''' Same pattern as CustomizeCss: sends cssFile, waits for the reply, returns nothing.
        ''' </summary>
        Public Sub RevertCss(ByVal cssFile As String)
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.RevertCssRequest = New Renlavex.SharePointConnector.WebServiceWebs.RevertCssRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.RevertCssRequestBody()
            inValue.Body.cssFile = cssFile
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.RevertCssResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).RevertCss(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetActivatedFeatures(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.GetActivatedFeaturesRequest) As Renlavex.SharePointConnector.WebServiceWebs.GetActivatedFeaturesResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.GetActivatedFeatures
            Return MyBase.Channel.GetActivatedFeatures(request)
        End Function
        
        ''' <summary>
        ''' No arguments; the GetActivatedFeaturesResult comes back as a plain string.
        ''' </summary>
        Public Function GetActivatedFeatures() As String
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.GetActivatedFeaturesRequest = New Renlavex.SharePointConnector.WebServiceWebs.GetActivatedFeaturesRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.GetActivatedFeaturesRequestBody()
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.GetActivatedFeaturesResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).GetActivatedFeatures(inValue)
            Return retVal.Body.GetActivatedFeaturesResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceWebs_WebsSoap_GetObjectIdFromUrl(ByVal request As Renlavex.SharePointConnector.WebServiceWebs.GetObjectIdFromUrlRequest) As Renlavex.SharePointConnector.WebServiceWebs.GetObjectIdFromUrlResponse Implements Renlavex.SharePointConnector.WebServiceWebs.WebsSoap.GetObjectIdFromUrl
            Return MyBase.Channel.GetObjectIdFromUrl(request)
        End Function
        
        ''' <summary>
        ''' Sends objectUrl and returns the GetObjectIdFromUrlResult XML of the reply.
        ''' </summary>
        Public Function GetObjectIdFromUrl(ByVal objectUrl As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceWebs.GetObjectIdFromUrlRequest = New Renlavex.SharePointConnector.WebServiceWebs.GetObjectIdFromUrlRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceWebs.GetObjectIdFromUrlRequestBody()
            inValue.Body.objectUrl = objectUrl
            Dim retVal As Renlavex.SharePointConnector.WebServiceWebs.GetObjectIdFromUrlResponse = CType(Me,Renlavex.SharePointConnector.WebServiceWebs.WebsSoap).GetObjectIdFromUrl(inValue)
            Return retVal.Body.GetObjectIdFromUrlResult
        End Function
    End Class
End Namespace
