Namespace WebServiceWebs
    
    ''' <summary>
    ''' Request body for GetWebCollection with no data members. DataContractSerializer writes it as
    ''' an empty element in the SharePoint soap namespace, so the request carries nothing beyond the
    ''' operation element itself. DebuggerStepThrough makes the debugger step over its code, and
    ''' EditorBrowsable Advanced keeps it out of IntelliSense lists when advanced members are
    ''' hidden. The same attribute set repeats on every type below.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetWebCollectionRequestBody
        
        ''' <summary>
        ''' Only chains to the Object constructor, because there are no fields to initialize.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Empty request body for GetListTemplates. It pairs with GetListTemplatesResponseBody further
    ''' down, which carries the reply as a raw XmlElement.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListTemplatesRequestBody
        
        ''' <summary>
        ''' Nothing to initialize, so the constructor only calls the base constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Empty request body for GetAllSubWebCollection. Like the other member-less bodies, it
    ''' serializes to an empty element named by the surrounding operation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetAllSubWebCollectionRequestBody
        
        ''' <summary>
        ''' No state exists, so the constructor only calls the base constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Empty request body for GetContentTypes. The reply arrives as GetContentTypesResponseBody,
    ''' declared below.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetContentTypesRequestBody
        
        ''' <summary>
        ''' Only calls the base constructor, because there are no members.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Empty request body for GetColumns. The matching reply is GetColumnsResponseBody, which holds
    ''' one XmlElement result.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetColumnsRequestBody
        
        ''' <summary>
        ''' No fields, so the constructor only calls the base constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Empty request body for GetActivatedFeatures. Its reply, GetActivatedFeaturesResponseBody, is
    ''' the one response here whose result is a String rather than an XmlElement.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetActivatedFeaturesRequestBody
        
        ''' <summary>
        ''' Only chains to the base constructor, because the type has no data.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Message contract for the GetWeb request. With IsWrapped set to false, WCF adds no wrapper
    ''' element of its own, so the single Body member is written directly as the child of the SOAP
    ''' body. The element name and namespace therefore come entirely from the MessageBodyMember
    ''' attribute on Body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetWebRequest
        
        ''' <summary>
        ''' Produces the GetWeb element in the SharePoint soap namespace on the wire. Order 0 places
        ''' it first, and it is the only body member.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetWeb", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceWebs.GetWebRequestBody
        
        ''' <summary>
        ''' Leaves Body as Nothing until a caller assigns it.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Visual Basic is case-insensitive, so the parameter Body hides the field. The Me
        ''' qualifier is what makes this a store into the field; without it, the line would assign
        ''' the parameter to itself and the field would stay Nothing.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceWebs.GetWebRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Message contract for the GetWeb reply. Because IsWrapped is false, WCF reads the
    ''' GetWebResponse element straight out of the SOAP body into Body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetWebResponse
        
        ''' <summary>
        ''' The name and namespace must match the element in the reply for the deserializer to map
        ''' it onto this field.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetWebResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceWebs.GetWebResponseBody
        
        ''' <summary>
        ''' Leaves Body as Nothing; on receipt, WCF fills it from the reply.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Me is needed here because the parameter and the field share a name.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceWebs.GetWebResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped message contract for the GetCustomizedPageStatus reply. Its Body is read from the
    ''' GetCustomizedPageStatusResponse element directly under the SOAP body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetCustomizedPageStatusResponse
        
        ''' <summary>
        ''' The element name and namespace must match the reply for the body to bind to this field.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetCustomizedPageStatusResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceWebs.GetCustomizedPageStatusResponseBody
        
        ''' <summary>
        ''' Body stays Nothing until it is assigned or filled by deserialization.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Me separates the field from the parameter of the same name, so the field is actually
        ''' set.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceWebs.GetCustomizedPageStatusResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped message contract for the GetActivatedFeatures reply. The
    ''' GetActivatedFeaturesResponse element in the SOAP body maps onto Body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetActivatedFeaturesResponse
        
        ''' <summary>
        ''' The element name and namespace here decide which element of the reply body binds to this
        ''' field.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetActivatedFeaturesResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceWebs.GetActivatedFeaturesResponseBody
        
        ''' <summary>
        ''' Leaves Body as Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Without Me, this assignment would target the parameter Body instead of the field.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceWebs.GetActivatedFeaturesResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped message contract for the GetObjectIdFromUrl request. Its Body, a
    ''' GetObjectIdFromUrlRequestBody, becomes the GetObjectIdFromUrl element directly inside the
    ''' SOAP body, with objectUrl as its child.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetObjectIdFromUrlRequest
        
        ''' <summary>
        ''' Order 0 and the single member mean this element is the whole body content.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetObjectIdFromUrl", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceWebs.GetObjectIdFromUrlRequestBody
        
        ''' <summary>
        ''' Body is Nothing until set.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Me is needed because the parameter shadows the field of the same name.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceWebs.GetObjectIdFromUrlRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for GetListTemplates. The result is kept as an untyped XmlElement, so callers
    ''' must walk the returned XML themselves; no typed model is built here.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListTemplatesResponseBody
        
        ''' <summary>
        ''' EmitDefaultValue false omits the element when the field is Nothing. On read, a reply
        ''' without this element leaves the field Nothing rather than failing, because the member is
        ''' not marked required.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetListTemplatesResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Me is what makes the parameter value land in the field.
        ''' </summary>
        Public Sub New(ByVal GetListTemplatesResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetListTemplatesResult = GetListTemplatesResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for GetContentTypes, again holding the result as a raw XmlElement for the caller
    ''' to parse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetContentTypesResponseBody
        
        ''' <summary>
        ''' The element name is the field name exactly; XML names are case-sensitive, so renaming
        ''' this field changes which reply element it binds to.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetContentTypesResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Me keeps the assignment from targeting the parameter itself.
        ''' </summary>
        Public Sub New(ByVal GetContentTypesResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetContentTypesResult = GetContentTypesResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for GetContentType, the single-item counterpart of GetContentTypesResponseBody,
    ''' with the result as an XmlElement.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetContentTypeResponseBody
        
        ''' <summary>
        ''' If the reply lacks this element, the field stays Nothing, so callers should check it
        ''' before use.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetContentTypeResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Me makes this a store into the field.
        ''' </summary>
        Public Sub New(ByVal GetContentTypeResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetContentTypeResult = GetContentTypeResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for GetColumns, with the result as an untyped XmlElement.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetColumnsResponseBody
        
        ''' <summary>
        ''' It is omitted when Nothing on write, and it is left Nothing when absent on read.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetColumnsResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Me distinguishes the field from the parameter of the same name.
        ''' </summary>
        Public Sub New(ByVal GetColumnsResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetColumnsResult = GetColumnsResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for UpdateColumns. The server's result comes back as an XmlElement.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateColumnsResponseBody
        
        ''' <summary>
        ''' The element name follows the field name, so this field must keep its exact spelling and
        ''' casing to match the reply.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public UpdateColumnsResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Without Me, the parameter would be assigned to itself.
        ''' </summary>
        Public Sub New(ByVal UpdateColumnsResult As System.Xml.XmlElement)
            MyBase.New
            Me.UpdateColumnsResult = UpdateColumnsResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for RemoveContentTypeXmlDocument. The result arrives as an XmlElement.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class RemoveContentTypeXmlDocumentResponseBody
        
        ''' <summary>
        ''' A missing element in the reply leaves this field Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public RemoveContentTypeXmlDocumentResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Me is needed because the parameter shadows the field.
        ''' </summary>
        Public Sub New(ByVal RemoveContentTypeXmlDocumentResult As System.Xml.XmlElement)
            MyBase.New
            Me.RemoveContentTypeXmlDocumentResult = RemoveContentTypeXmlDocumentResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for GetContentType carrying one string. Since DataMember gives no Name, the
    ''' wire element is named contentTypeId exactly as the field is spelled.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetContentTypeRequestBody
        
        ''' <summary>
        ''' With EmitDefaultValue false, a Nothing value sends no contentTypeId element at all,
        ''' rather than an empty one.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public contentTypeId As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' In Visual Basic, contentTypeId alone would refer to the parameter, so Me is required to
        ''' set the field.
        ''' </summary>
        Public Sub New(ByVal contentTypeId As String)
            MyBase.New
            Me.contentTypeId = contentTypeId
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for DeleteContentType. It has the same shape as GetContentTypeRequestBody but
    ''' is a separate type, so each operation keeps its own contract.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteContentTypeRequestBody
        
        ''' <summary>
        ''' A Nothing value drops this element from the request.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public contentTypeId As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Me routes the value to the field rather than back into the parameter.
        ''' </summary>
        Public Sub New(ByVal contentTypeId As String)
            MyBase.New
            Me.contentTypeId = contentTypeId
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for CustomizeCss, carrying a single cssFile string. The reply is the
    ''' member-less CustomizeCssResponseBody.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class CustomizeCssRequestBody
        
        ''' <summary>
        ''' If cssFile is Nothing, the element is left out of the serialized request.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public cssFile As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameter has the same name as the field, so Me is what sets the field.
        ''' </summary>
        Public Sub New(ByVal cssFile As String)
            MyBase.New
            Me.cssFile = cssFile
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for GetObjectIdFromUrl, placed in GetObjectIdFromUrlRequest.Body. Its objectUrl
    ''' field becomes the objectUrl child element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetObjectIdFromUrlRequestBody
        
        ''' <summary>
        ''' Leaving objectUrl as Nothing sends the operation element with no objectUrl child.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public objectUrl As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Me is required for the field to receive the value.
        ''' </summary>
        Public Sub New(ByVal objectUrl As String)
            MyBase.New
            Me.objectUrl = objectUrl
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for GetObjectIdFromUrl, with the result as a raw XmlElement.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetObjectIdFromUrlResponseBody
        
        ''' <summary>
        ''' When the reply omits this element, the field remains Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetObjectIdFromUrlResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Me separates the field from the identically named parameter.
        ''' </summary>
        Public Sub New(ByVal GetObjectIdFromUrlResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetObjectIdFromUrlResult = GetObjectIdFromUrlResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for GetCustomizedPageStatus. Unlike the other members in this file, its
    ''' DataMember keeps the default EmitDefaultValue, so a default value is still written out on
    ''' serialization rather than omitted.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetCustomizedPageStatusResponseBody
        
        ''' <summary>
        ''' Order 0 places this result element first in the body.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public GetCustomizedPageStatusResult As Renlavex.SharePointConnector.WebServiceWebs.CustomizedPageStatus
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The Me qualifier ensures the field, not the parameter, is assigned.
        ''' </summary>
        Public Sub New(ByVal GetCustomizedPageStatusResult As Renlavex.SharePointConnector.WebServiceWebs.CustomizedPageStatus)
            MyBase.New
            Me.GetCustomizedPageStatusResult = GetCustomizedPageStatusResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for GetActivatedFeatures. The result is a plain String, not XML, so any structure
    ''' inside it is left for the caller to interpret.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetActivatedFeaturesResponseBody
        
        ''' <summary>
        ''' A missing element leaves the string Nothing rather than empty, so check for Nothing
        ''' before using it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetActivatedFeaturesResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Me makes the assignment reach the field.
        ''' </summary>
        Public Sub New(ByVal GetActivatedFeaturesResult As String)
            MyBase.New
            Me.GetActivatedFeaturesResult = GetActivatedFeaturesResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body for RevertFileContentStream with no members. The reply carries no data, and
    ''' receiving it yields an instance with nothing to read.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class RevertFileContentStreamResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Empty reply body for CustomizeCss. Success is signaled only by the reply arriving.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class CustomizeCssResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Empty reply body for RevertCss, with no data members to read.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class RevertCssResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
End Namespace
