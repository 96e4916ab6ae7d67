' Describes the SOAP messages exchanged with the SharePoint Lists web service, giving each
' operation a request shape and a response shape for use by a WCF client. Each message class holds
' a single Body field. Because the contract is unwrapped, that field becomes the operation element
' itself inside the SOAP body, named by its MessageBodyMember attribute. Each body class is a data
' contract whose ordered members become that element's children, all in the same SharePoint soap
' namespace. Members left as Nothing are dropped from the XML. Queries, view fields and results
' travel as raw XmlElement fragments rather than typed objects.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Xml

Namespace WebServiceLists
    
    ''' <summary>
    ''' Request message for GetListCollection. IsWrapped false stops WCF from adding a wrapper
    ''' element of its own, so the Body member is written directly as the GetListCollection element.
    ''' Friend limits the type to this assembly. DebuggerStepThrough makes the debugger step over
    ''' its members, and EditorBrowsable Advanced hides it from default IntelliSense listings.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListCollectionRequest
        
        ''' <summary>
        ''' Name and Namespace set the element's qualified name on the wire, so both must match the
        ''' service's schema exactly. Order 0 is trivial here because this is the only body part.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="GetListCollection")>  _
        Public Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListCollectionRequestBody
        
        ''' <summary>
        ''' Leaves Body as Nothing until a caller assigns it.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body reference without checking it, so passing Nothing gives the same
        ''' state as the parameterless constructor.
        ''' </summary>
        Public Sub New(ByVal Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListCollectionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for GetListCollection. On receipt, WCF reads the GetListCollectionResponse
    ''' element from the SOAP body into Body, so the data is reached as
    ''' Body.GetListCollectionResult.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListCollectionResponse
        
        ''' <summary>
        ''' The element name is the request's name plus a Response suffix. It must match the element
        ''' the service returns for that element to be read into Body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="GetListCollectionResponse")>  _
        Public Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListCollectionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListCollectionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Data contract for the response payload. Its namespace places the child result element in the
    ''' same SharePoint soap namespace as the outer element, so the serializer matches it by
    ''' qualified name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListCollectionResponseBody
        
        ''' <summary>
        ''' Held as an untyped XmlElement, so the list collection markup passes through as-is and
        ''' callers walk the XML themselves. EmitDefaultValue false means a Nothing value is left
        ''' out rather than written as a nil element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetListCollectionResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetListCollectionResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetListCollectionResult = GetListCollectionResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for GetListContentType, unwrapped like the other requests here. Its body
    ''' pairs a list name with a content type id.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListContentTypeRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="GetListContentType")>  _
        Public Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListContentTypeRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListContentTypeRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Arguments for GetListContentType. Order 0 and 1 place listName before contentTypeId in the
    ''' XML whatever the declaration order. Swapping the Order values would reorder the elements the
    ''' service receives.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListContentTypeRequestBody
        
        ''' <summary>
        ''' Sent as plain text. Leaving it Nothing drops the element entirely because of
        ''' EmitDefaultValue false.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        ''' <summary>
        ''' Passed through as given; nothing here checks its format.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public contentTypeId As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The serialized order comes from the Order attributes, not from the order of these
        ''' assignments.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal contentTypeId As String)
            MyBase.New
            Me.listName = listName
            Me.contentTypeId = contentTypeId
        End Sub
    End Class
    
    ''' <summary>
    ''' Payload of the GetListContentType response. The content type definition arrives as one
    ''' XmlElement for the caller to read.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListContentTypeResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetListContentTypeResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetListContentTypeResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetListContentTypeResult = GetListContentTypeResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for GetListContentTypes, with the same unwrapped shape as the others. Only
    ''' the element name on Body and the body type differ.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListContentTypesRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="GetListContentTypes")>  _
        Public Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListContentTypesRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListContentTypesRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for GetListContentTypes. Its Body is filled from the
    ''' GetListContentTypesResponse element when the reply is read.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListContentTypesResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="GetListContentTypesResponse")>  _
        Public Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListContentTypesResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListContentTypesResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for GetListItemChanges. Its body is written as the GetListItemChanges
    ''' element directly under the SOAP body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListItemChangesRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="GetListItemChanges")>  _
        Public Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Arguments for GetListItemChanges. Simple values go as text. The two XmlElement members,
    ''' viewFields and contains, are embedded as nested child markup rather than escaped text.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListItemChangesRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        ''' <summary>
        ''' The caller must build the view field list as an XmlElement beforehand. A plain string
        ''' would have to be parsed into an element first.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public viewFields As System.Xml.XmlElement
        
        ''' <summary>
        ''' Kept as a String, so formatting the value is the caller's job. Nothing here parses or
        ''' validates it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public since As String
        
        ''' <summary>
        ''' Optional filter markup. A Nothing value is left off the wire because of EmitDefaultValue
        ''' false.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public contains As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Example: New GetListItemChangesRequestBody("Tasks", Nothing, s, Nothing) serializes only
        ''' listName and then since. Both XmlElement members are Nothing and are omitted.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal viewFields As System.Xml.XmlElement, ByVal since As String, ByVal contains As System.Xml.XmlElement)
            MyBase.New
            Me.listName = listName
            Me.viewFields = viewFields
            Me.since = since
            Me.contains = contains
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for GetListItemChanges. The GetListItemChangesResponse element is read into
    ''' Body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListItemChangesResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="GetListItemChangesResponse")>  _
        Public Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for GetListItemChangesSinceToken. It uses the same unwrapped layout, with
    ''' the element name GetListItemChangesSinceToken.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListItemChangesSinceTokenRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="GetListItemChangesSinceToken")>  _
        Public Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesSinceTokenRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesSinceTokenRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Arguments for GetListItemChangesSinceToken, with eight members ordered 0 to 7. The first six
    ''' match GetListItemsRequestBody's first six in name and order, followed by changeToken and
    ''' contains.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListItemChangesSinceTokenRequestBody
        
        ''' <summary>
        ''' First element of the request body. Like every member in this class, it is omitted when
        ''' Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public viewName As String
        
        ''' <summary>
        ''' Query markup is written as nested XML under the query element, not as a text value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public query As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public viewFields As System.Xml.XmlElement
        
        ''' <summary>
        ''' rowLimit travels as text, so a value such as "100" is sent verbatim. A non-numeric value
        ''' is not caught here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public rowLimit As String
        
        ''' <summary>
        ''' Options markup is embedded as XML in the same way as query and viewFields.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public queryOptions As System.Xml.XmlElement
        
        ''' <summary>
        ''' Passed through exactly as given. When it is Nothing the element is left out of the
        ''' request.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public changeToken As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public contains As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameters appear in the same sequence as the Order values, so positional arguments line
        ''' up with the wire order. Passing Nothing for an optional argument drops that element.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlElement, ByVal viewFields As System.Xml.XmlElement, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlElement, ByVal changeToken As String, ByVal contains As System.Xml.XmlElement)
            MyBase.New
            Me.listName = listName
            Me.viewName = viewName
            Me.query = query
            Me.viewFields = viewFields
            Me.rowLimit = rowLimit
            Me.queryOptions = queryOptions
            Me.changeToken = changeToken
            Me.contains = contains
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for GetListItemChangesSinceToken. Its Body is taken from the
    ''' GetListItemChangesSinceTokenResponse element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListItemChangesSinceTokenResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="GetListItemChangesSinceTokenResponse")>  _
        Public Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesSinceTokenResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesSinceTokenResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for GetListItems, written unwrapped as the GetListItems element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListItemsRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="GetListItems")>  _
        Public Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListItemsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListItemsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Arguments for GetListItems, ordered 0 to 6, with webID last instead of the change-token
    ''' fields of the since-token variant.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListItemsRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public viewName As String
        
        ''' <summary>
        ''' The query is an XmlElement, so its markup is embedded as child XML of the query element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public query As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public viewFields As System.Xml.XmlElement
        
        ''' <summary>
        ''' Text, not a number. Whatever string the caller supplies is what the service receives.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public rowLimit As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public queryOptions As System.Xml.XmlElement
        
        ''' <summary>
        ''' Sent last per Order 6. It is omitted when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public webID As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Example: New GetListItemsRequestBody("Tasks", Nothing, Nothing, Nothing, "100", Nothing,
        ''' Nothing) writes exactly two child elements, listName then rowLimit. The five Nothing
        ''' arguments are skipped.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlElement, ByVal viewFields As System.Xml.XmlElement, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlElement, ByVal webID As String)
            MyBase.New
            Me.listName = listName
            Me.viewName = viewName
            Me.query = query
            Me.viewFields = viewFields
            Me.rowLimit = rowLimit
            Me.queryOptions = queryOptions
            Me.webID = webID
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for GetListItems. The GetListItemsResponse element is read into Body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListItemsResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="GetListItemsResponse")>  _
        Public Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListItemsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListItemsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for GetList, the smallest request here, whose body holds only a list name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="GetList")>  _
        Public Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Arguments for GetList: a single listName member at Order 0.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetListRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the name unchecked. Nothing produces a GetList element with no children because
        ''' of EmitDefaultValue false.
        ''' </summary>
        Public Sub New(ByVal listName As String)
            MyBase.New
            Me.listName = listName
        End Sub
    End Class
    
    ''' <summary>
    ''' Response message for GetList, filled from the GetListResponse element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetListResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="GetListResponse")>  _
        Public Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetListResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for GetVersionCollection, written as the GetVersionCollection element in the
    ''' SharePoint soap namespace.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetVersionCollectionRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="GetVersionCollection")>  _
        Public Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetVersionCollectionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Global.Renlavex.SharePointConnector.WebServiceLists.GetVersionCollectionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Payload of the GetVersionCollection response, holding the version data as one XmlElement.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetVersionCollectionResponseBody
        
        ''' <summary>
        ''' Raw XML for the caller to inspect. It stays Nothing if the reply carries no result
        ''' element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetVersionCollectionResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the element reference as given, without copying or validating it.
        ''' </summary>
        Public Sub New(ByVal GetVersionCollectionResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetVersionCollectionResult = GetVersionCollectionResult
        End Sub
    End Class
End Namespace
