' Defines message and body types for operations of a webs SOAP service. Each request or response
' class is an unwrapped message contract whose single Body field becomes the element directly
' under the SOAP body. For requests that element is named after the operation; for responses it is
' the operation name plus Response. The body classes are data contracts with ordered, optional
' members that carry parameters or a result. A caller creates a request, assigns Body and sends it
' through a channel, as the views client in this document does, and then reads the result field
' from the matching response body.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace WebServiceWebs

    ''' <summary>
    ''' Request message for GetActivatedFeatures. The Body element name must match the operation
    ''' element the service expects, because IsWrapped false adds no wrapper around it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetActivatedFeaturesRequest
        
        ''' <summary>
        ''' Order 0 is for the single body member, which is written straight under the SOAP body in
        ''' the soap namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetActivatedFeatures", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As GetActivatedFeaturesRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets Body in one step. With the parameterless constructor, Body stays Nothing until it
        ''' is assigned.
        ''' </summary>
        Public Sub New(ByVal Body As GetActivatedFeaturesRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for GetAllSubWebCollection. Its Body element takes the operation's name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetAllSubWebCollectionRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetAllSubWebCollection", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As GetAllSubWebCollectionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As GetAllSubWebCollectionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for GetAllSubWebCollection. The Body element name carries the Response
    ''' suffix that the reply uses.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetAllSubWebCollectionResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetAllSubWebCollectionResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As GetAllSubWebCollectionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As GetAllSubWebCollectionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds the GetAllSubWebCollection result as a raw XmlElement, which the caller reads itself.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetAllSubWebCollectionResponseBody
        
        ''' <summary>
        ''' Optional with EmitDefaultValue false: a reply without this element leaves the field
        ''' Nothing, so callers must check before reading it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public GetAllSubWebCollectionResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetAllSubWebCollectionResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetAllSubWebCollectionResult = GetAllSubWebCollectionResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for GetColumns, following the same single-Body, unwrapped layout as the
    ''' other requests here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetColumnsRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetColumns", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As GetColumnsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As GetColumnsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for GetColumns. Its Body element is named GetColumnsResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetColumnsResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetColumnsResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As GetColumnsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As GetColumnsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for GetContentType. Its Body element is named GetContentType.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetContentTypeRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetContentType", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As GetContentTypeRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As GetContentTypeRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for CreateContentType. The Body holds a CreateContentTypeRequestBody with
    ''' four ordered members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class CreateContentTypeRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CreateContentType", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As CreateContentTypeRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As CreateContentTypeRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Payload for CreateContentType. Order values 0 to 3 put displayName first, then parentType,
    ''' newFields and contentTypeProperties.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class CreateContentTypeRequestBody
        
        ''' <summary>
        ''' A Nothing displayName is not written at all, because EmitDefaultValue is false; an empty
        ''' string, by contrast, is still sent as an element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public displayName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1, EmitDefaultValue:=false)>  _
        Public parentType As String
        
        ''' <summary>
        ''' newFields and contentTypeProperties are XML fragments sent as they are. If left as
        ''' Nothing, they are omitted from the request.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2, EmitDefaultValue:=false)>  _
        Public newFields As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3, EmitDefaultValue:=false)>  _
        Public contentTypeProperties As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Fills all four fields in their wire order. The parameterless constructor lets a caller
        ''' set them one at a time instead.
        ''' </summary>
        Public Sub New(ByVal displayName As String, ByVal parentType As String, ByVal newFields As System.Xml.XmlElement, ByVal contentTypeProperties As System.Xml.XmlElement)
            MyBase.New
            Me.displayName = displayName
            Me.parentType = parentType
            Me.newFields = newFields
            Me.contentTypeProperties = contentTypeProperties
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class CreateContentTypeResponse
        
        ''' <summary>
        ''' Body element for the CreateContentType reply, named with the Response suffix at Order 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CreateContentTypeResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As CreateContentTypeResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As CreateContentTypeResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds the CreateContentType result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class CreateContentTypeResponseBody
        
        ''' <summary>
        ''' Unlike the other result fields in this document, this one is a String rather than an
        ''' XmlElement. An absent element reads as Nothing, which is not the same as an empty
        ''' string.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public CreateContentTypeResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal CreateContentTypeResult As String)
            MyBase.New
            Me.CreateContentTypeResult = CreateContentTypeResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for CustomizeCss. Its Body element is named CustomizeCss in the soap
    ''' namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class CustomizeCssRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CustomizeCss", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As CustomizeCssRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As CustomizeCssRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for CustomizeCss. Its Body element is named CustomizeCssResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class CustomizeCssResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="CustomizeCssResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As CustomizeCssResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As CustomizeCssResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for DeleteContentType, following the same unwrapped single-Body layout as
    ''' the other messages here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class DeleteContentTypeRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteContentType", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As DeleteContentTypeRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As DeleteContentTypeRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for DeleteContentType, whose body carries an XmlElement result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class DeleteContentTypeResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteContentTypeResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As DeleteContentTypeResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As DeleteContentTypeResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds the DeleteContentType result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteContentTypeResponseBody
        
        ''' <summary>
        ''' Returned as XML rather than a flag. A reply without this element leaves the field
        ''' Nothing, following the same EmitDefaultValue false rule as the other result holders.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public DeleteContentTypeResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal DeleteContentTypeResult As System.Xml.XmlElement)
            MyBase.New
            Me.DeleteContentTypeResult = DeleteContentTypeResult
        End Sub
    End Class
    
End Namespace
