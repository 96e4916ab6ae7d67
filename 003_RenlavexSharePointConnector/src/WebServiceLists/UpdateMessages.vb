' Defines the SOAP message shapes used with WCF for several SharePoint list operations, covering
' list updates, list item updates, content type updates and undoing a checkout. Each
' message-contract class is unwrapped and holds one Body member, so that member's Name and
' Namespace become the outermost element of the SOAP body. The Body object is a data contract
' whose fields are written as child elements in their Order sequence. A caller fills a request
' body, wraps it, and after the call reads the result from the reply wrapper's Body. Every data
' member sets EmitDefaultValue to false, so a field left as Nothing is left out of the message
' rather than sent as a nil element.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Xml


Namespace WebServiceLists
    
    ''' <summary>
    ''' Request body for UndoCheckOut with one field, pageUrl, serialized as a child element in the
    ''' SharePoint SOAP namespace named by DataContract. If pageUrl is Nothing its element is
    ''' dropped and the body element goes out empty.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UndoCheckOutRequestBody
        
        ''' <summary>
        ''' Order 0 fixes its position. EmitDefaultValue false drops the field only when it is
        ''' Nothing; an empty string is not the default value, so it is still written as an empty
        ''' element.
        ''' </summary>
        <Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public pageUrl As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Both constructors give the same object shape; the parameterless one leaves pageUrl
        ''' Nothing, which removes it from the message until it is assigned.
        ''' </summary>
        Public Sub New(ByVal pageUrl As String)
            MyBase.New
            Me.pageUrl = pageUrl
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for UndoCheckOut. Because IsWrapped is false, the reply's top body element
    ''' must be UndoCheckOutResponse in the SharePoint SOAP namespace to bind to Body, so changing
    ''' Name or Namespace breaks the match with the service's reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UndoCheckOutResponse
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="UndoCheckOutResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As UndoCheckOutResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As UndoCheckOutResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for UpdateContentType. The top body element is named after the operation
    ''' itself, while the matching reply wrapper uses the operation name followed by Response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateContentTypeRequest
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="UpdateContentType", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As UpdateContentTypeRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As UpdateContentTypeRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Seven ordered fields for UpdateContentType. For example, with listName and contentTypeId
    ''' set, newFields given and the rest Nothing, the body holds listName, contentTypeId and
    ''' newFields in that order, and contentTypeProperties, updateFields, deleteFields and addToView
    ''' are absent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateContentTypeRequestBody
        
        <Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public listName As String
        
        <Runtime.Serialization.DataMemberAttribute(Order:=1, EmitDefaultValue:=false)>  _
        Public contentTypeId As String
        
        ''' <summary>
        ''' The XmlElement fields carry fragments the caller builds; the serializer writes each
        ''' inside its member element, and nothing in these classes checks their inner structure.
        ''' </summary>
        <Runtime.Serialization.DataMemberAttribute(Order:=2, EmitDefaultValue:=false)>  _
        Public contentTypeProperties As System.Xml.XmlElement
        
        <Runtime.Serialization.DataMemberAttribute(Order:=3, EmitDefaultValue:=false)>  _
        Public newFields As System.Xml.XmlElement
        
        <Runtime.Serialization.DataMemberAttribute(Order:=4, EmitDefaultValue:=false)>  _
        Public updateFields As System.Xml.XmlElement
        
        <Runtime.Serialization.DataMemberAttribute(Order:=5, EmitDefaultValue:=false)>  _
        Public deleteFields As System.Xml.XmlElement
        
        ''' <summary>
        ''' addToView is sent as text, not XML, and comes last because of Order 6. Renumbering any
        ''' Order value changes the element sequence the service receives.
        ''' </summary>
        <Runtime.Serialization.DataMemberAttribute(Order:=6, EmitDefaultValue:=false)>  _
        Public addToView As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments map one-to-one onto the fields in Order sequence. Passing Nothing for any
        ''' argument removes that element from the request, and XmlElement arguments are stored by
        ''' reference, so caller edits made before serialization are included.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlElement, ByVal newFields As System.Xml.XmlElement, ByVal updateFields As System.Xml.XmlElement, ByVal deleteFields As System.Xml.XmlElement, ByVal addToView As String)
            MyBase.New
            Me.listName = listName
            Me.contentTypeId = contentTypeId
            Me.contentTypeProperties = contentTypeProperties
            Me.newFields = newFields
            Me.updateFields = updateFields
            Me.deleteFields = deleteFields
            Me.addToView = addToView
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for UpdateContentType; after the call the service's answer is read from Body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateContentTypeResponse
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="UpdateContentTypeResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As UpdateContentTypeResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As UpdateContentTypeResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for UpdateContentTypesXmlDocument, whose body is keyed by list name only.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateContentTypesXmlDocumentRequest
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="UpdateContentTypesXmlDocument", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As UpdateContentTypesXmlDocumentRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As UpdateContentTypesXmlDocumentRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Two-field body, listName at Order 0 and then newDocument as an XML element. Unlike the
    ''' singular UpdateContentTypeXmlDocument body below, it has no contentTypeId.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateContentTypesXmlDocumentRequestBody
        
        <Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public listName As String
        
        <Runtime.Serialization.DataMemberAttribute(Order:=1, EmitDefaultValue:=false)>  _
        Public newDocument As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal listName As String, ByVal newDocument As System.Xml.XmlElement)
            MyBase.New
            Me.listName = listName
            Me.newDocument = newDocument
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body whose single field holds the service's result as raw XML. Only a parameterized
    ''' constructor is defined; DataContractSerializer creates instances without running
    ''' constructors, so reading a reply does not depend on it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateContentTypesXmlDocumentResponseBody
        
        <Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public UpdateContentTypesXmlDocumentResult As System.Xml.XmlElement
        
        Public Sub New(ByVal UpdateContentTypesXmlDocumentResult As System.Xml.XmlElement)
            MyBase.New
            Me.UpdateContentTypesXmlDocumentResult = UpdateContentTypesXmlDocumentResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for the singular UpdateContentTypeXmlDocument operation; its top body
    ''' element carries that operation name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateContentTypeXmlDocumentRequest
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="UpdateContentTypeXmlDocument", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As UpdateContentTypeXmlDocumentRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As UpdateContentTypeXmlDocumentRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Three ordered fields: listName, contentTypeId, newDocument. Leaving contentTypeId Nothing
    ''' drops its element, but the body still travels under the singular operation's element name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateContentTypeXmlDocumentRequestBody
        
        <Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public listName As String
        
        <Runtime.Serialization.DataMemberAttribute(Order:=1, EmitDefaultValue:=false)>  _
        Public contentTypeId As String
        
        <Runtime.Serialization.DataMemberAttribute(Order:=2, EmitDefaultValue:=false)>  _
        Public newDocument As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The XmlElement is stored by reference and not validated here, so any change the caller
        ''' makes to it before the message is serialized is sent.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlElement)
            MyBase.New
            Me.listName = listName
            Me.contentTypeId = contentTypeId
            Me.newDocument = newDocument
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for UpdateContentTypeXmlDocument; Name and Namespace must match the reply's
    ''' top body element for Body to be filled.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateContentTypeXmlDocumentResponse
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="UpdateContentTypeXmlDocumentResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As UpdateContentTypeXmlDocumentResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As UpdateContentTypeXmlDocumentResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for UpdateListItems: listName at Order 0, then updates, an XML element holding
    ''' the changes. If updates is Nothing only listName is sent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateListItemsRequestBody
        
        <Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public listName As String
        
        <Runtime.Serialization.DataMemberAttribute(Order:=1, EmitDefaultValue:=false)>  _
        Public updates As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal listName As String, ByVal updates As System.Xml.XmlElement)
            MyBase.New
            Me.listName = listName
            Me.updates = updates
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for UpdateListItems; its Body element name must stay UpdateListItemsResponse
    ''' in the SharePoint namespace to match the reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateListItemsResponse
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="UpdateListItemsResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As UpdateListItemsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As UpdateListItemsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for UpdateList; the unwrapped contract puts the UpdateList element directly
    ''' in the SOAP body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateListRequest
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="UpdateList", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As UpdateListRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As UpdateListRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Six ordered fields for UpdateList. For example, setting only listName and listProperties
    ''' yields a body with just those two elements; newFields, updateFields, deleteFields and
    ''' listVersion are omitted because they are Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateListRequestBody
        
        <Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public listName As String
        
        ''' <summary>
        ''' listProperties and the three field-change members are XML fragments built by the caller
        ''' and written inside their member elements.
        ''' </summary>
        <Runtime.Serialization.DataMemberAttribute(Order:=1, EmitDefaultValue:=false)>  _
        Public listProperties As System.Xml.XmlElement
        
        <Runtime.Serialization.DataMemberAttribute(Order:=2, EmitDefaultValue:=false)>  _
        Public newFields As System.Xml.XmlElement
        
        <Runtime.Serialization.DataMemberAttribute(Order:=3, EmitDefaultValue:=false)>  _
        Public updateFields As System.Xml.XmlElement
        
        <Runtime.Serialization.DataMemberAttribute(Order:=4, EmitDefaultValue:=false)>  _
        Public deleteFields As System.Xml.XmlElement
        
        ''' <summary>
        ''' listVersion is sent as text, so a caller holding a number must format it as a string
        ''' before assigning it.
        ''' </summary>
        <Runtime.Serialization.DataMemberAttribute(Order:=5, EmitDefaultValue:=false)>  _
        Public listVersion As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments fill the fields in Order sequence; Nothing for any of them omits that element
        ''' from the request.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal listProperties As System.Xml.XmlElement, ByVal newFields As System.Xml.XmlElement, ByVal updateFields As System.Xml.XmlElement, ByVal deleteFields As System.Xml.XmlElement, ByVal listVersion As String)
            MyBase.New
            Me.listName = listName
            Me.listProperties = listProperties
            Me.newFields = newFields
            Me.updateFields = updateFields
            Me.deleteFields = deleteFields
            Me.listVersion = listVersion
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for UpdateList; after the call the result is read from Body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateListResponse
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="UpdateListResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As UpdateListResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As UpdateListResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
End Namespace
