Namespace WebServiceLists
    
    ''' <summary>
    ''' Message contract for an outgoing request. IsWrapped:=false stops WCF from adding its own
    ''' operation wrapper element, so the element named by the single Body member's
    ''' MessageBodyMemberAttribute becomes the direct child of the SOAP body. DebuggerStepThrough
    ''' makes the debugger step over these constructors. EditorBrowsable Advanced keeps the type out
    ''' of the default IntelliSense lists.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateListItemsRequest
        
        ''' <summary>
        ''' The Name and Namespace strings fix the XML element the server receives, whatever the
        ''' Visual Basic field is called, so editing either string changes the wire format. Order:=0
        ''' only ranks this member against other body members, and there is just this one.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateListItems", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.UpdateListItemsRequestBody
        
        ''' <summary>
        ''' Leaves Body as Nothing, so a caller using this overload must assign Body before the
        ''' message is sent.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the reference it is given, with no check or copy. Passing Nothing gives the same
        ''' state as the parameterless constructor.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.UpdateListItemsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped request whose only body part is the AddAttachment element. Everything the call
    ''' carries, including the attachment bytes, lives inside the Body object rather than in
    ''' separate message parts.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class AddAttachmentRequest
        
        ''' <summary>
        ''' The element is written in the namespace given here. The body type's own data contract
        ''' namespace matches it, so the child elements land in the same namespace as the operation
        ''' element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="AddAttachment", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.AddAttachmentRequestBody
        
        ''' <summary>
        ''' Body starts as Nothing; nothing is sent for the operation until it is assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps a reference to the caller's body. Changes made to that object before the call is
        ''' sent are what goes on the wire.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.AddAttachmentRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for deleting a content type. Its body part is emitted as a DeleteContentType
    ''' element, and the list name and content type id fields of the body become that element's
    ''' children in their Order sequence.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class DeleteContentTypeRequest
        
        ''' <summary>
        ''' Renaming this field in code has no effect on the XML, because the element name comes
        ''' from the Name argument, not the field name.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteContentType", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Same pattern as the other request wrappers: the constructor only pairs a body with the
        ''' message and does no validation.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message whose body part carries three strings: a list name, a content type id and a
    ''' document URI. It is sent unwrapped, so the DeleteContentTypeXmlDocument element sits
    ''' directly under the SOAP body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class DeleteContentTypeXmlDocumentRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteContentTypeXmlDocument", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeXmlDocumentRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The body reference is stored as is; a Nothing body leaves the message with no content
        ''' for the operation.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeXmlDocumentRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message contract, which works in the reverse direction. WCF looks for a SOAP body
    ''' child whose local name and namespace both equal the MessageBodyMemberAttribute values and
    ''' deserializes it into Body. Because IsWrapped is false, no extra wrapper is expected around
    ''' that element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListAndViewResponse
        
        ''' <summary>
        ''' Matching is by this exact name and namespace, so both must agree with the element the
        ''' server returns for Body to be filled.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetListAndViewResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.GetListAndViewResponseBody
        
        ''' <summary>
        ''' Body is Nothing until deserialization or the other constructor supplies it, so code
        ''' reading a response should not assume it is set.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.GetListAndViewResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message whose single body part is read from the GetVersionCollectionResponse element
    ''' and deserialized into the body type named on the field.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetVersionCollectionResponse
        
        ''' <summary>
        ''' Element name and namespace must both match the reply for WCF to bind it to this member.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetVersionCollectionResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.GetVersionCollectionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.GetVersionCollectionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for the attachment collection call. It follows the same unwrapped,
    ''' single-member layout as the other response wrappers.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetAttachmentCollectionResponse
        
        ''' <summary>
        ''' Deserialization binds the element with this name and namespace to Body. The Visual Basic
        ''' field name plays no part in the match.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetAttachmentCollectionResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.GetAttachmentCollectionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.GetAttachmentCollectionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message that reads the GetListContentTypeResponse element into Body. Only the
    ''' attribute's Name decides which element is bound.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListContentTypeResponse
        
        ''' <summary>
        ''' Element name and namespace used to locate this member in the reply.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetListContentTypeResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.GetListContentTypeResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.GetListContentTypeResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for content type deletion; the returned element is bound to Body by name and
    ''' namespace.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class DeleteContentTypeResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteContentTypeResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for the UpdateContentTypesXmlDocument call; it holds one unwrapped body part.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateContentTypesXmlDocumentResponse
        
        ''' <summary>
        ''' Matching is exact on this Name value, including letter case, since XML names are case
        ''' sensitive.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateContentTypesXmlDocumentResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypesXmlDocumentResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypesXmlDocumentResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper whose Body receives whatever the DeleteContentTypeXmlDocumentResponse element
    ''' holds; interpreting the result is left to the body type.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class DeleteContentTypeXmlDocumentResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteContentTypeXmlDocumentResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeXmlDocumentResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeXmlDocumentResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Data contract for a request body. DataContractSerializer writes each DataMember as a child
    ''' element named exactly after the field, in the namespace given here, sorted by ascending
    ''' Order. Renaming a field or renumbering Order therefore changes the XML sent to the server.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListAndViewRequestBody
        
        ''' <summary>
        ''' EmitDefaultValue:=false leaves a member out of the XML entirely when it holds its type's
        ''' default. For String that default is Nothing, so a Nothing listName produces no element
        ''' instead of a nil one.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        ''' <summary>
        ''' Order:=1 places viewName after listName. For example, New
        ''' GetListAndViewRequestBody("Tasks", Nothing) writes only a listName child, because the
        ''' Nothing viewName is skipped.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public viewName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments map by position: the first goes to listName and the second to viewName. Both
        ''' are String, so swapping them at a call site still compiles and silently sends them to
        ''' the wrong elements.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal viewName As String)
            MyBase.New
            Me.listName = listName
            Me.viewName = viewName
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteListRequestBody
        
        ''' <summary>
        ''' The only member of this body; if it is Nothing, the operation element is written with no
        ''' children.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the list name to be sent; no trimming or checking happens here.
        ''' </summary>
        Public Sub New(ByVal listName As String)
            MyBase.New
            Me.listName = listName
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class AddListRequestBody
        
        ''' <summary>
        ''' First element of the AddList body. It is omitted when Nothing, like the description
        ''' after it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        ''' <summary>
        ''' Order 1 places description between listName and templateID; a Nothing value drops the
        ''' element and leaves the other two in place.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public description As String
        
        ''' <summary>
        ''' Unlike the strings, this member has no EmitDefaultValue:=false, so the Integer is always
        ''' written. Zero is sent as 0 rather than omitted. For example, New
        ''' AddListRequestBody("Docs", Nothing, 0) writes listName and templateID but no
        ''' description.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public templateID As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns all three members in their Order sequence. templateID is passed through
        ''' unchanged, so a caller must already hold the numeric value the call needs.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal description As String, ByVal templateID As Integer)
            MyBase.New
            Me.listName = listName
            Me.description = description
            Me.templateID = templateID
        End Sub
    End Class
    
    ''' <summary>
    ''' Body with no members; it serializes to an empty element in the contract namespace, and there
    ''' is nothing for a caller to fill.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListCollectionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class AddDiscussionBoardItemRequestBody
        
        ''' <summary>
        ''' Name of the target list, sent first and omitted when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        ''' <summary>
        ''' A Byte array is written by DataContractSerializer as base64 text inside one element, and
        ''' a Nothing array is omitted. Base64 grows the data by a third: 300 bytes become 400
        ''' characters.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public message() As Byte
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The array reference is stored rather than copied, so changing its contents after this
        ''' call but before sending alters the payload.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal message() As Byte)
            MyBase.New
            Me.listName = listName
            Me.message = message
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetVersionCollectionRequestBody
        
        ''' <summary>
        ''' Identifiers travel as strings, so a numeric id must be turned into text by the caller.
        ''' The field names, with their exact casing such as strlistID, become the element names.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public strlistID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public strlistItemID As String
        
        ''' <summary>
        ''' Third and last element of the body; a Nothing field name leaves only the two id
        ''' elements.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public strFieldName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameter order matches Order 0, 1 and 2. Since all three are String, a call with
        ''' the arguments in the wrong order still compiles.
        ''' </summary>
        Public Sub New(ByVal strlistID As String, ByVal strlistItemID As String, ByVal strFieldName As String)
            MyBase.New
            Me.strlistID = strlistID
            Me.strlistItemID = strlistItemID
            Me.strFieldName = strFieldName
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class AddAttachmentRequestBody
        
        ''' <summary>
        ''' First of four ordered members; DataContractSerializer writes them as listName,
        ''' listItemID, fileName, attachment.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        ''' <summary>
        ''' The item id is a String, not a number, so whatever text the caller provides is sent
        ''' unchanged.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public listItemID As String
        
        ''' <summary>
        ''' File name for the new attachment. If it is Nothing the element is dropped, but the other
        ''' three are still written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public fileName As String
        
        ''' <summary>
        ''' Attachment content, written as one base64 element. A 3-byte file becomes 4 characters,
        ''' and a 3,000-byte file becomes 4,000, which sets the size of the request.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public attachment() As Byte
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the caller's array reference directly, so the same buffer must not be reused for
        ''' other data until the request has been serialized.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal listItemID As String, ByVal fileName As String, ByVal attachment() As Byte)
            MyBase.New
            Me.listName = listName
            Me.listItemID = listItemID
            Me.fileName = fileName
            Me.attachment = attachment
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteAttachmentRequestBody
        
        ''' <summary>
        ''' List name element, first in the order and omitted when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public listItemID As String
        
        ''' <summary>
        ''' Third element, identifying the attachment to remove. As a String it is passed through
        ''' without any URL parsing or encoding in this class.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public url As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Positional mapping to listName, listItemID and url; all are String, so argument order is
        ''' not checked by the compiler.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal listItemID As String, ByVal url As String)
            MyBase.New
            Me.listName = listName
            Me.listItemID = listItemID
            Me.url = url
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class CheckInFileRequestBody
        
        ''' <summary>
        ''' Page URL of the file, written first. The field name pageUrl, in that casing, is the
        ''' element name.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public pageUrl As String
        
        ''' <summary>
        ''' Optional text; when Nothing the element is left out and the remaining members keep their
        ''' relative order.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public comment As String
        
        ''' <summary>
        ''' A String rather than an enum, so any text is accepted here and sent verbatim. The
        ''' element name follows the field's casing, CheckinType.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public CheckinType As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Fills the three members in Order sequence without validating CheckinType.
        ''' </summary>
        Public Sub New(ByVal pageUrl As String, ByVal comment As String, ByVal CheckinType As String)
            MyBase.New
            Me.pageUrl = pageUrl
            Me.comment = comment
            Me.CheckinType = CheckinType
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListContentTypesRequestBody
        
        ''' <summary>
        ''' List name, written as the first child element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        ''' <summary>
        ''' Second child. Leaving it Nothing omits it instead of sending an empty element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public contentTypeId As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Both arguments are String and map positionally to listName then contentTypeId.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal contentTypeId As String)
            MyBase.New
            Me.listName = listName
            Me.contentTypeId = contentTypeId
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteContentTypeRequestBody
        
        ''' <summary>
        ''' Same two-member shape as the body above, but a distinct type, so it is serialized under
        ''' its own contract for the delete call.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public contentTypeId As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Positional: listName first, contentTypeId second, matching Order 0 and 1.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal contentTypeId As String)
            MyBase.New
            Me.listName = listName
            Me.contentTypeId = contentTypeId
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteContentTypeXmlDocumentRequestBody
        
        ''' <summary>
        ''' First of three ordered strings sent for the delete-document call.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public contentTypeId As String
        
        ''' <summary>
        ''' Third element. It is a plain String, so no URI parsing happens before it is sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public documentUri As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the three strings in Order sequence, unchanged.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal contentTypeId As String, ByVal documentUri As String)
            MyBase.New
            Me.listName = listName
            Me.contentTypeId = contentTypeId
            Me.documentUri = documentUri
        End Sub
    End Class
    
    ''' <summary>
    ''' Data contract for a response body. GetListResult is bound to the child element of that name
    ''' and kept as a raw XmlElement, so callers must navigate the returned XML themselves. If the
    ''' element is absent, the field stays Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListResponseBody
        
        ''' <summary>
        ''' EmitDefaultValue affects only writing. On reading, a missing element leaves Nothing,
        ''' since the member is not marked IsRequired.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetListResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetListResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetListResult = GetListResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListAndViewResponseBody
        
        ''' <summary>
        ''' Holds the returned XML fragment unparsed. The list and view data inside it are not
        ''' mapped to typed members.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetListAndViewResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetListAndViewResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetListAndViewResult = GetListAndViewResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Response body with no members, so it carries no data; reading it tells the caller nothing
    ''' beyond that the reply was deserialized.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteListResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class AddListResponseBody
        
        ''' <summary>
        ''' XML returned by the add call, kept as an XmlElement; Nothing if the reply lacks this
        ''' element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public AddListResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal AddListResult As System.Xml.XmlElement)
            MyBase.New
            Me.AddListResult = AddListResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateListResponseBody
        
        ''' <summary>
        ''' Raw XML result of the update call. Any structure inside must be read by the caller.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public UpdateListResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal UpdateListResult As System.Xml.XmlElement)
            MyBase.New
            Me.UpdateListResult = UpdateListResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListItemsResponseBody
        
        ''' <summary>
        ''' The items come back as one XmlElement rather than a typed collection, so callers walk
        ''' its child nodes for the rows.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetListItemsResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetListItemsResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetListItemsResult = GetListItemsResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListItemChangesResponseBody
        
        ''' <summary>
        ''' Change data returned as unparsed XML; Nothing when the reply has no matching child
        ''' element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetListItemChangesResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetListItemChangesResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetListItemChangesResult = GetListItemChangesResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListItemChangesSinceTokenResponseBody
        
        ''' <summary>
        ''' Result element for the token-based change query, stored as raw XML. Any token or change
        ''' set inside must be read from the XML by the caller.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetListItemChangesSinceTokenResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetListItemChangesSinceTokenResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetListItemChangesSinceTokenResult = GetListItemChangesSinceTokenResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateListItemsResponseBody
        
        ''' <summary>
        ''' Result of a batch item update, kept as an XmlElement for the caller to inspect.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public UpdateListItemsResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal UpdateListItemsResult As System.Xml.XmlElement)
            MyBase.New
            Me.UpdateListItemsResult = UpdateListItemsResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class AddAttachmentResponseBody
        
        ''' <summary>
        ''' Returned as a String, not XML. A missing element leaves it Nothing, which a caller
        ''' cannot tell apart from an explicitly absent value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public AddAttachmentResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal AddAttachmentResult As String)
            MyBase.New
            Me.AddAttachmentResult = AddAttachmentResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteAttachmentResponseBody
        
        ''' <summary>
        ''' Empty response body; the delete reply carries no values to read.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UndoCheckOutResponseBody
        
        ''' <summary>
        ''' Boolean with no EmitDefaultValue setting. If the reply omits this element, the field
        ''' keeps its default False, which looks the same as a real False result.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public UndoCheckOutResult As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets the flag directly; used when building a response object in code rather than reading
        ''' one.
        ''' </summary>
        Public Sub New(ByVal UndoCheckOutResult As Boolean)
            MyBase.New
            Me.UndoCheckOutResult = UndoCheckOutResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class CheckInFileResponseBody
        
        ''' <summary>
        ''' Same Boolean rule as the undo result: a missing element reads as False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public CheckInFileResult As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal CheckInFileResult As Boolean)
            MyBase.New
            Me.CheckInFileResult = CheckInFileResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListContentTypesResponseBody
        
        ''' <summary>
        ''' Content type data comes back as raw XML for the caller to parse.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetListContentTypesResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetListContentTypesResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetListContentTypesResult = GetListContentTypesResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class CreateContentTypeResponseBody
        
        ''' <summary>
        ''' String result of the create call; Nothing if the element is absent from the reply.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public CreateContentTypeResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal CreateContentTypeResult As String)
            MyBase.New
            Me.CreateContentTypeResult = CreateContentTypeResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateContentTypeResponseBody
        
        ''' <summary>
        ''' Update result kept as an XmlElement, with no typed mapping of its contents.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public UpdateContentTypeResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal UpdateContentTypeResult As System.Xml.XmlElement)
            MyBase.New
            Me.UpdateContentTypeResult = UpdateContentTypeResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateContentTypeXmlDocumentResponseBody
        
        ''' <summary>
        ''' Raw XML result of the document update; the caller must read its children.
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
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteContentTypeXmlDocumentResponseBody
        
        ''' <summary>
        ''' Result of the document delete, held as an XmlElement; Nothing when the reply does not
        ''' include it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public DeleteContentTypeXmlDocumentResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal DeleteContentTypeXmlDocumentResult As System.Xml.XmlElement)
            MyBase.New
            Me.DeleteContentTypeXmlDocumentResult = DeleteContentTypeXmlDocumentResult
        End Sub
    End Class
    
End Namespace
