' Exposes the remote lists web service to the rest of the assembly as a typed client.
' ListsSoapClient pairs each service operation with two members. One satisfies the ListsSoap
' contract by handing a finished request message straight to the channel that ClientBase manages.
' The other is a public overload that takes plain arguments, packs them into a new request and
' body, sends that through the contract member, and returns the single result field of the
' response body. UndoCheckOutRequest shows the message shape those overloads fill: an unwrapped
' message whose one body member carries the arguments, and every call made through one instance
' shares the same base channel.
Option Strict On
Option Explicit On


Namespace WebServiceLists
    
    ''' <summary>
    ''' The class keeps no fields of its own; all connection state lives in the ClientBase base,
    ''' whose Channel property is the contract proxy that every forwarding member calls.
    ''' DebuggerStepThrough makes the debugger step over these members. After that channel faults on
    ''' a communication error, later calls on the same instance fail too, so a caller recovering
    ''' from an error has to build a new client rather than retry on the old one.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class ListsSoapClient
        Inherits System.ServiceModel.ClientBase(Of Renlavex.SharePointConnector.WebServiceLists.ListsSoap)
        Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap
        
        ''' <summary>
        ''' This is the only constructor, so the caller must choose the transport, security settings
        ''' and service address and pass them in; nothing is read from a configuration file here.
        ''' The base class builds its channel from exactly these two values.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Implements the contract's GetList under a different name, so it is reached either by
        ''' this long name or through a ListsSoap reference. It only forwards the whole request to
        ''' the channel, and any fault or timeout from the service reaches the caller as an
        ''' exception. EditorBrowsable Advanced hides it from ordinary member listings, though it is
        ''' still public because VB class members default to Public.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceLists_ListsSoap_GetList(ByVal request As Renlavex.SharePointConnector.WebServiceLists.GetListRequest) As Renlavex.SharePointConnector.WebServiceLists.GetListResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.GetList
            Return MyBase.Channel.GetList(request)
        End Function
        
        ''' <summary>
        ''' Traced once for the whole pattern: GetList("Tasks") creates a request, gives it a fresh
        ''' body, sets listName to "Tasks", sends it through the contract and returns the
        ''' GetListResult element from the response body. The argument is not checked, so Nothing or
        ''' an empty name travels to the service unchanged and any rejection comes back as a fault
        ''' exception.
        ''' </summary>
        Public Function GetList(ByVal listName As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.GetListRequest = New Renlavex.SharePointConnector.WebServiceLists.GetListRequest()
            ' Body must hold an object before listName can be assigned; on a request whose Body is
            ' still Nothing, as the parameterless UndoCheckOutRequest constructor at the end of
            ' this file leaves it, the next assignment would throw NullReferenceException.
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.GetListRequestBody()
            inValue.Body.listName = listName
            ' Casting Me to ListsSoap sends the call through interface dispatch, which lands on
            ' WebServiceLists_ListsSoap_GetList above. A plain GetList(inValue) would find only
            ' the String overload by that name and would not compile under Option Strict.
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.GetListResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).GetList(inValue)
            ' The response body is read without a check; if the reply has no body this line throws
            ' NullReferenceException instead of returning Nothing. The XML element is handed back
            ' as is, and parsing it is left to the caller.
            Return retVal.Body.GetListResult
        End Function
        
        ''' <summary>
        ''' Here the contract member keeps the same name as its wrapper, since one takes a request
        ''' object and the other two strings, so VB treats them as overloads; apart from that it
        ''' forwards exactly like GetList.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetListAndView(ByVal request As Renlavex.SharePointConnector.WebServiceLists.GetListAndViewRequest) As Renlavex.SharePointConnector.WebServiceLists.GetListAndViewResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.GetListAndView
            Return MyBase.Channel.GetListAndView(request)
        End Function
        
        ''' <summary>
        ''' listName and viewName are copied into the body unchanged. Any meaning of an empty or
        ''' Nothing viewName is settled by the service, not in this class.
        ''' </summary>
        Public Function GetListAndView(ByVal listName As String, ByVal viewName As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.GetListAndViewRequest = New Renlavex.SharePointConnector.WebServiceLists.GetListAndViewRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.GetListAndViewRequestBody()
            inValue.Body.listName = listName
            inValue.Body.viewName = viewName
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.GetListAndViewResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).GetListAndView(inValue)
            Return retVal.Body.GetListAndViewResult
        End Function
        
        ''' <summary>
        ''' DeleteList is one of three contract members in this class, with GetList and
        ''' UndoCheckOut, that are implemented under a longer name; each of the three is reached
        ''' from its wrapper only through the ListsSoap cast.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceLists_ListsSoap_DeleteList(ByVal request As Renlavex.SharePointConnector.WebServiceLists.DeleteListRequest) As Renlavex.SharePointConnector.WebServiceLists.DeleteListResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.DeleteList
            Return MyBase.Channel.DeleteList(request)
        End Function
        
        ''' <summary>
        ''' As a Sub, this wrapper hands nothing from the response back to the caller, so success
        ''' shows only as the absence of an exception from the channel call.
        ''' </summary>
        Public Sub DeleteList(ByVal listName As String)
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.DeleteListRequest = New Renlavex.SharePointConnector.WebServiceLists.DeleteListRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.DeleteListRequestBody()
            inValue.Body.listName = listName
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.DeleteListResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).DeleteList(inValue)
        End Sub
        
        ''' <summary>
        ''' Forwards the AddList request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function AddList(ByVal request As Renlavex.SharePointConnector.WebServiceLists.AddListRequest) As Renlavex.SharePointConnector.WebServiceLists.AddListResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.AddList
            Return MyBase.Channel.AddList(request)
        End Function
        
        ''' <summary>
        ''' templateID is an Integer passed straight through; which values are accepted is up to the
        ''' service, and a value it refuses comes back as a fault exception, since nothing here
        ''' catches it. The result is the XML element in AddListResult.
        ''' </summary>
        Public Function AddList(ByVal listName As String, ByVal description As String, ByVal templateID As Integer) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.AddListRequest = New Renlavex.SharePointConnector.WebServiceLists.AddListRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.AddListRequestBody()
            inValue.Body.listName = listName
            inValue.Body.description = description
            inValue.Body.templateID = templateID
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.AddListResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).AddList(inValue)
            Return retVal.Body.AddListResult
        End Function
        
        ''' <summary>
        ''' Forwards the AddListFromFeature request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function AddListFromFeature(ByVal request As Renlavex.SharePointConnector.WebServiceLists.AddListFromFeatureRequest) As Renlavex.SharePointConnector.WebServiceLists.AddListFromFeatureResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.AddListFromFeature
            Return MyBase.Channel.AddListFromFeature(request)
        End Function
        
        ''' <summary>
        ''' Builds the same fields as AddList plus featureID. Because a Guid is a structure, that
        ''' argument always carries some value, and the wrapper sends whatever value it receives.
        ''' </summary>
        Public Function AddListFromFeature(ByVal listName As String, ByVal description As String, ByVal featureID As System.Guid, ByVal templateID As Integer) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.AddListFromFeatureRequest = New Renlavex.SharePointConnector.WebServiceLists.AddListFromFeatureRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.AddListFromFeatureRequestBody()
            inValue.Body.listName = listName
            inValue.Body.description = description
            inValue.Body.featureID = featureID
            inValue.Body.templateID = templateID
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.AddListFromFeatureResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).AddListFromFeature(inValue)
            Return retVal.Body.AddListFromFeatureResult
        End Function
        
        ''' <summary>
        ''' Forwards the UpdateList request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function UpdateList(ByVal request As Renlavex.SharePointConnector.WebServiceLists.UpdateListRequest) As Renlavex.SharePointConnector.WebServiceLists.UpdateListResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.UpdateList
            Return MyBase.Channel.UpdateList(request)
        End Function
        
        ''' <summary>
        ''' The four XmlElement arguments are attached to the body as references, not copies, and
        ''' are turned into XML only when the message is written, so the caller should leave them
        ''' unchanged until the call returns. None of them is checked for Nothing here.
        ''' </summary>
        Public Function UpdateList(ByVal listName As String, ByVal listProperties As System.Xml.XmlElement, ByVal newFields As System.Xml.XmlElement, ByVal updateFields As System.Xml.XmlElement, ByVal deleteFields As System.Xml.XmlElement, ByVal listVersion As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.UpdateListRequest = New Renlavex.SharePointConnector.WebServiceLists.UpdateListRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.UpdateListRequestBody()
            inValue.Body.listName = listName
            inValue.Body.listProperties = listProperties
            inValue.Body.newFields = newFields
            inValue.Body.updateFields = updateFields
            inValue.Body.deleteFields = deleteFields
            ' listVersion is a String, so a numeric version the caller holds has to be converted
            ' to text first; this wrapper does no conversion.
            inValue.Body.listVersion = listVersion
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.UpdateListResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).UpdateList(inValue)
            Return retVal.Body.UpdateListResult
        End Function
        
        ''' <summary>
        ''' Forwards the GetListCollection request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetListCollection(ByVal request As Renlavex.SharePointConnector.WebServiceLists.GetListCollectionRequest) As Renlavex.SharePointConnector.WebServiceLists.GetListCollectionResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.GetListCollection
            Return MyBase.Channel.GetListCollection(request)
        End Function
        
        ''' <summary>
        ''' The only wrapper with no arguments. It still creates an empty body, so the request has
        ''' the same shape as all the others, then returns GetListCollectionResult.
        ''' </summary>
        Public Function GetListCollection() As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.GetListCollectionRequest = New Renlavex.SharePointConnector.WebServiceLists.GetListCollectionRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.GetListCollectionRequestBody()
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.GetListCollectionResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).GetListCollection(inValue)
            Return retVal.Body.GetListCollectionResult
        End Function
        
        ''' <summary>
        ''' Forwards the GetListItems request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetListItems(ByVal request As Renlavex.SharePointConnector.WebServiceLists.GetListItemsRequest) As Renlavex.SharePointConnector.WebServiceLists.GetListItemsResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.GetListItems
            Return MyBase.Channel.GetListItems(request)
        End Function
        
        ''' <summary>
        ''' The seven arguments map one to one onto body fields of the same names. rowLimit and
        ''' webID are strings, so a row count such as 100 has to be passed as "100". query,
        ''' viewFields and queryOptions may be Nothing here, and what the service does with a
        ''' missing element is not decided in this class.
        ''' </summary>
        Public Function GetListItems(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlElement, ByVal viewFields As System.Xml.XmlElement, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlElement, ByVal webID As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.GetListItemsRequest = New Renlavex.SharePointConnector.WebServiceLists.GetListItemsRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.GetListItemsRequestBody()
            inValue.Body.listName = listName
            inValue.Body.viewName = viewName
            inValue.Body.query = query
            inValue.Body.viewFields = viewFields
            inValue.Body.rowLimit = rowLimit
            inValue.Body.queryOptions = queryOptions
            inValue.Body.webID = webID
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.GetListItemsResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).GetListItems(inValue)
            Return retVal.Body.GetListItemsResult
        End Function
        
        ''' <summary>
        ''' Forwards the GetListItemChanges request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetListItemChanges(ByVal request As Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesRequest) As Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.GetListItemChanges
            Return MyBase.Channel.GetListItemChanges(request)
        End Function
        
        ''' <summary>
        ''' since is taken as a String, so the caller must format the point in time as text before
        ''' the call; contains is an XmlElement passed on without inspection.
        ''' </summary>
        Public Function GetListItemChanges(ByVal listName As String, ByVal viewFields As System.Xml.XmlElement, ByVal since As String, ByVal contains As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesRequest = New Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesRequestBody()
            inValue.Body.listName = listName
            inValue.Body.viewFields = viewFields
            inValue.Body.since = since
            inValue.Body.contains = contains
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).GetListItemChanges(inValue)
            Return retVal.Body.GetListItemChangesResult
        End Function
        
        ''' <summary>
        ''' Forwards the GetListItemChangesSinceToken request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetListItemChangesSinceToken(ByVal request As Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesSinceTokenRequest) As Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesSinceTokenResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.GetListItemChangesSinceToken
            Return MyBase.Channel.GetListItemChangesSinceToken(request)
        End Function
        
        ''' <summary>
        ''' Carries the GetListItems fields except webID, plus changeToken and contains. The token
        ''' is an opaque String taken as given; this wrapper neither stores a token nor reads one
        ''' from the result, so keeping it between calls is the caller's job.
        ''' </summary>
        Public Function GetListItemChangesSinceToken(ByVal listName As String, ByVal viewName As String, ByVal query As System.Xml.XmlElement, ByVal viewFields As System.Xml.XmlElement, ByVal rowLimit As String, ByVal queryOptions As System.Xml.XmlElement, ByVal changeToken As String, ByVal contains As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesSinceTokenRequest = New Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesSinceTokenRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesSinceTokenRequestBody()
            inValue.Body.listName = listName
            inValue.Body.viewName = viewName
            inValue.Body.query = query
            inValue.Body.viewFields = viewFields
            inValue.Body.rowLimit = rowLimit
            inValue.Body.queryOptions = queryOptions
            inValue.Body.changeToken = changeToken
            inValue.Body.contains = contains
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.GetListItemChangesSinceTokenResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).GetListItemChangesSinceToken(inValue)
            Return retVal.Body.GetListItemChangesSinceTokenResult
        End Function
        
        ''' <summary>
        ''' Forwards the UpdateListItems request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function UpdateListItems(ByVal request As Renlavex.SharePointConnector.WebServiceLists.UpdateListItemsRequest) As Renlavex.SharePointConnector.WebServiceLists.UpdateListItemsResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.UpdateListItems
            Return MyBase.Channel.UpdateListItems(request)
        End Function
        
        ''' <summary>
        ''' All requested changes travel in the single updates element. The result element is
        ''' returned unexamined, so only transport errors and service faults become exceptions here;
        ''' anything the element itself reports must be checked by the caller.
        ''' </summary>
        Public Function UpdateListItems(ByVal listName As String, ByVal updates As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.UpdateListItemsRequest = New Renlavex.SharePointConnector.WebServiceLists.UpdateListItemsRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.UpdateListItemsRequestBody()
            inValue.Body.listName = listName
            inValue.Body.updates = updates
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.UpdateListItemsResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).UpdateListItems(inValue)
            Return retVal.Body.UpdateListItemsResult
        End Function
        
        ''' <summary>
        ''' Forwards the AddDiscussionBoardItem request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function AddDiscussionBoardItem(ByVal request As Renlavex.SharePointConnector.WebServiceLists.AddDiscussionBoardItemRequest) As Renlavex.SharePointConnector.WebServiceLists.AddDiscussionBoardItemResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.AddDiscussionBoardItem
            Return MyBase.Channel.AddDiscussionBoardItem(request)
        End Function
        
        ''' <summary>
        ''' message is a Byte array whose reference is stored in the body without copying; the
        ''' serializer turns the bytes into XML when the request is sent.
        ''' </summary>
        Public Function AddDiscussionBoardItem(ByVal listName As String, ByVal message() As Byte) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.AddDiscussionBoardItemRequest = New Renlavex.SharePointConnector.WebServiceLists.AddDiscussionBoardItemRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.AddDiscussionBoardItemRequestBody()
            inValue.Body.listName = listName
            inValue.Body.message = message
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.AddDiscussionBoardItemResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).AddDiscussionBoardItem(inValue)
            Return retVal.Body.AddDiscussionBoardItemResult
        End Function
        
        ''' <summary>
        ''' Forwards the GetVersionCollection request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetVersionCollection(ByVal request As Renlavex.SharePointConnector.WebServiceLists.GetVersionCollectionRequest) As Renlavex.SharePointConnector.WebServiceLists.GetVersionCollectionResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.GetVersionCollection
            Return MyBase.Channel.GetVersionCollection(request)
        End Function
        
        ''' <summary>
        ''' The three strings go into body fields with the same names. Unlike most wrappers there is
        ''' no listName; the list is identified only by strlistID as passed.
        ''' </summary>
        Public Function GetVersionCollection(ByVal strlistID As String, ByVal strlistItemID As String, ByVal strFieldName As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.GetVersionCollectionRequest = New Renlavex.SharePointConnector.WebServiceLists.GetVersionCollectionRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.GetVersionCollectionRequestBody()
            inValue.Body.strlistID = strlistID
            inValue.Body.strlistItemID = strlistItemID
            inValue.Body.strFieldName = strFieldName
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.GetVersionCollectionResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).GetVersionCollection(inValue)
            Return retVal.Body.GetVersionCollectionResult
        End Function
        
        ''' <summary>
        ''' Forwards the AddAttachment request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function AddAttachment(ByVal request As Renlavex.SharePointConnector.WebServiceLists.AddAttachmentRequest) As Renlavex.SharePointConnector.WebServiceLists.AddAttachmentResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.AddAttachment
            Return MyBase.Channel.AddAttachment(request)
        End Function
        
        ''' <summary>
        ''' Returns a String rather than XML, taken from AddAttachmentResult. As with the XML
        ''' wrappers, a reply without a body throws when Body is read.
        ''' </summary>
        Public Function AddAttachment(ByVal listName As String, ByVal listItemID As String, ByVal fileName As String, ByVal attachment() As Byte) As String
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.AddAttachmentRequest = New Renlavex.SharePointConnector.WebServiceLists.AddAttachmentRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.AddAttachmentRequestBody()
            inValue.Body.listName = listName
            inValue.Body.listItemID = listItemID
            inValue.Body.fileName = fileName
            ' The attachment array is stored by reference, exactly like the message bytes in
            ' AddDiscussionBoardItem.
            inValue.Body.attachment = attachment
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.AddAttachmentResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).AddAttachment(inValue)
            Return retVal.Body.AddAttachmentResult
        End Function
        
        ''' <summary>
        ''' Forwards the GetAttachmentCollection request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetAttachmentCollection(ByVal request As Renlavex.SharePointConnector.WebServiceLists.GetAttachmentCollectionRequest) As Renlavex.SharePointConnector.WebServiceLists.GetAttachmentCollectionResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.GetAttachmentCollection
            Return MyBase.Channel.GetAttachmentCollection(request)
        End Function
        
        ''' <summary>
        ''' listItemID is a String, so a numeric item id must be converted by the caller; item 7 is
        ''' passed as "7".
        ''' </summary>
        Public Function GetAttachmentCollection(ByVal listName As String, ByVal listItemID As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.GetAttachmentCollectionRequest = New Renlavex.SharePointConnector.WebServiceLists.GetAttachmentCollectionRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.GetAttachmentCollectionRequestBody()
            inValue.Body.listName = listName
            inValue.Body.listItemID = listItemID
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.GetAttachmentCollectionResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).GetAttachmentCollection(inValue)
            Return retVal.Body.GetAttachmentCollectionResult
        End Function
        
        ''' <summary>
        ''' Forwards the DeleteAttachment request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DeleteAttachment(ByVal request As Renlavex.SharePointConnector.WebServiceLists.DeleteAttachmentRequest) As Renlavex.SharePointConnector.WebServiceLists.DeleteAttachmentResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.DeleteAttachment
            Return MyBase.Channel.DeleteAttachment(request)
        End Function
        
        ''' <summary>
        ''' The url argument selects which attachment is removed. Like DeleteList, this Sub passes
        ''' nothing from the response back to the caller.
        ''' </summary>
        Public Sub DeleteAttachment(ByVal listName As String, ByVal listItemID As String, ByVal url As String)
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.DeleteAttachmentRequest = New Renlavex.SharePointConnector.WebServiceLists.DeleteAttachmentRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.DeleteAttachmentRequestBody()
            inValue.Body.listName = listName
            inValue.Body.listItemID = listItemID
            inValue.Body.url = url
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.DeleteAttachmentResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).DeleteAttachment(inValue)
        End Sub
        
        ''' <summary>
        ''' Forwards the CheckOutFile request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CheckOutFile(ByVal request As Renlavex.SharePointConnector.WebServiceLists.CheckOutFileRequest) As Renlavex.SharePointConnector.WebServiceLists.CheckOutFileResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.CheckOutFile
            Return MyBase.Channel.CheckOutFile(request)
        End Function
        
        ''' <summary>
        ''' Returns the Boolean in CheckOutFileResult. A False result comes back as a value, not an
        ''' exception, so callers have to test it; only service faults and transport errors throw.
        ''' checkoutToLocal and lastmodified are strings passed through untouched.
        ''' </summary>
        Public Function CheckOutFile(ByVal pageUrl As String, ByVal checkoutToLocal As String, ByVal lastmodified As String) As Boolean
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.CheckOutFileRequest = New Renlavex.SharePointConnector.WebServiceLists.CheckOutFileRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.CheckOutFileRequestBody()
            inValue.Body.pageUrl = pageUrl
            inValue.Body.checkoutToLocal = checkoutToLocal
            inValue.Body.lastmodified = lastmodified
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.CheckOutFileResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).CheckOutFile(inValue)
            Return retVal.Body.CheckOutFileResult
        End Function
        
        ''' <summary>
        ''' UndoCheckOut is the third renamed contract member, reached from its wrapper through the
        ''' ListsSoap cast.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceLists_ListsSoap_UndoCheckOut(ByVal request As Renlavex.SharePointConnector.WebServiceLists.UndoCheckOutRequest) As Renlavex.SharePointConnector.WebServiceLists.UndoCheckOutResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.UndoCheckOut
            Return MyBase.Channel.UndoCheckOut(request)
        End Function
        
        ''' <summary>
        ''' Fills an UndoCheckOutRequest, whose message shape is declared at the end of this file,
        ''' with pageUrl only and returns the Boolean UndoCheckOutResult.
        ''' </summary>
        Public Function UndoCheckOut(ByVal pageUrl As String) As Boolean
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.UndoCheckOutRequest = New Renlavex.SharePointConnector.WebServiceLists.UndoCheckOutRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.UndoCheckOutRequestBody()
            inValue.Body.pageUrl = pageUrl
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.UndoCheckOutResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).UndoCheckOut(inValue)
            Return retVal.Body.UndoCheckOutResult
        End Function
        
        ''' <summary>
        ''' Forwards the CheckInFile request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CheckInFile(ByVal request As Renlavex.SharePointConnector.WebServiceLists.CheckInFileRequest) As Renlavex.SharePointConnector.WebServiceLists.CheckInFileResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.CheckInFile
            Return MyBase.Channel.CheckInFile(request)
        End Function
        
        ''' <summary>
        ''' CheckinType is a String, so the caller supplies the check-in kind as text. Like
        ''' CheckOutFile, the result is a Boolean that the caller must test.
        ''' </summary>
        Public Function CheckInFile(ByVal pageUrl As String, ByVal comment As String, ByVal CheckinType As String) As Boolean
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.CheckInFileRequest = New Renlavex.SharePointConnector.WebServiceLists.CheckInFileRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.CheckInFileRequestBody()
            inValue.Body.pageUrl = pageUrl
            inValue.Body.comment = comment
            inValue.Body.CheckinType = CheckinType
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.CheckInFileResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).CheckInFile(inValue)
            Return retVal.Body.CheckInFileResult
        End Function
        
        ''' <summary>
        ''' Forwards the GetListContentTypes request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetListContentTypes(ByVal request As Renlavex.SharePointConnector.WebServiceLists.GetListContentTypesRequest) As Renlavex.SharePointConnector.WebServiceLists.GetListContentTypesResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.GetListContentTypes
            Return MyBase.Channel.GetListContentTypes(request)
        End Function
        
        ''' <summary>
        ''' The plural operation; its name differs from GetListContentType below by one letter, and
        ''' it returns a separate result field, so the two are easy to mix up when editing.
        ''' </summary>
        Public Function GetListContentTypes(ByVal listName As String, ByVal contentTypeId As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.GetListContentTypesRequest = New Renlavex.SharePointConnector.WebServiceLists.GetListContentTypesRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.GetListContentTypesRequestBody()
            inValue.Body.listName = listName
            inValue.Body.contentTypeId = contentTypeId
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.GetListContentTypesResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).GetListContentTypes(inValue)
            Return retVal.Body.GetListContentTypesResult
        End Function
        
        ''' <summary>
        ''' Forwards the GetListContentType request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetListContentType(ByVal request As Renlavex.SharePointConnector.WebServiceLists.GetListContentTypeRequest) As Renlavex.SharePointConnector.WebServiceLists.GetListContentTypeResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.GetListContentType
            Return MyBase.Channel.GetListContentType(request)
        End Function
        
        ''' <summary>
        ''' The singular operation takes the same two strings as the plural one and returns
        ''' GetListContentTypeResult.
        ''' </summary>
        Public Function GetListContentType(ByVal listName As String, ByVal contentTypeId As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.GetListContentTypeRequest = New Renlavex.SharePointConnector.WebServiceLists.GetListContentTypeRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.GetListContentTypeRequestBody()
            inValue.Body.listName = listName
            inValue.Body.contentTypeId = contentTypeId
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.GetListContentTypeResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).GetListContentType(inValue)
            Return retVal.Body.GetListContentTypeResult
        End Function
        
        ''' <summary>
        ''' Forwards the CreateContentType request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function CreateContentType(ByVal request As Renlavex.SharePointConnector.WebServiceLists.CreateContentTypeRequest) As Renlavex.SharePointConnector.WebServiceLists.CreateContentTypeResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.CreateContentType
            Return MyBase.Channel.CreateContentType(request)
        End Function
        
        ''' <summary>
        ''' Unlike the other content type wrappers it returns a String, from
        ''' CreateContentTypeResult. addToView is a String, not a Boolean, so the caller gives its
        ''' text form.
        ''' </summary>
        Public Function CreateContentType(ByVal listName As String, ByVal displayName As String, ByVal parentType As String, ByVal fields As System.Xml.XmlElement, ByVal contentTypeProperties As System.Xml.XmlElement, ByVal addToView As String) As String
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.CreateContentTypeRequest = New Renlavex.SharePointConnector.WebServiceLists.CreateContentTypeRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.CreateContentTypeRequestBody()
            inValue.Body.listName = listName
            inValue.Body.displayName = displayName
            inValue.Body.parentType = parentType
            inValue.Body.fields = fields
            inValue.Body.contentTypeProperties = contentTypeProperties
            inValue.Body.addToView = addToView
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.CreateContentTypeResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).CreateContentType(inValue)
            Return retVal.Body.CreateContentTypeResult
        End Function
        
        ''' <summary>
        ''' Forwards the UpdateContentType request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function UpdateContentType(ByVal request As Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypeRequest) As Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypeResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.UpdateContentType
            Return MyBase.Channel.UpdateContentType(request)
        End Function
        
        ''' <summary>
        ''' Uses the same new, update and delete field elements as UpdateList, plus contentTypeId,
        ''' contentTypeProperties and addToView; all are attached by reference without checks.
        ''' </summary>
        Public Function UpdateContentType(ByVal listName As String, ByVal contentTypeId As String, ByVal contentTypeProperties As System.Xml.XmlElement, ByVal newFields As System.Xml.XmlElement, ByVal updateFields As System.Xml.XmlElement, ByVal deleteFields As System.Xml.XmlElement, ByVal addToView As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypeRequest = New Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypeRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypeRequestBody()
            inValue.Body.listName = listName
            inValue.Body.contentTypeId = contentTypeId
            inValue.Body.contentTypeProperties = contentTypeProperties
            inValue.Body.newFields = newFields
            inValue.Body.updateFields = updateFields
            inValue.Body.deleteFields = deleteFields
            inValue.Body.addToView = addToView
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypeResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).UpdateContentType(inValue)
            Return retVal.Body.UpdateContentTypeResult
        End Function
        
        ''' <summary>
        ''' Forwards the DeleteContentType request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DeleteContentType(ByVal request As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeRequest) As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.DeleteContentType
            Return MyBase.Channel.DeleteContentType(request)
        End Function
        
        ''' <summary>
        ''' Unlike DeleteList, this delete returns its result element, so the caller can inspect
        ''' what the service answered.
        ''' </summary>
        Public Function DeleteContentType(ByVal listName As String, ByVal contentTypeId As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeRequest = New Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeRequestBody()
            inValue.Body.listName = listName
            inValue.Body.contentTypeId = contentTypeId
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).DeleteContentType(inValue)
            Return retVal.Body.DeleteContentTypeResult
        End Function
        
        ''' <summary>
        ''' Forwards the UpdateContentTypeXmlDocument request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function UpdateContentTypeXmlDocument(ByVal request As Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypeXmlDocumentRequest) As Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypeXmlDocumentResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.UpdateContentTypeXmlDocument
            Return MyBase.Channel.UpdateContentTypeXmlDocument(request)
        End Function
        
        ''' <summary>
        ''' Targets a single content type through contentTypeId and attaches newDocument by
        ''' reference.
        ''' </summary>
        Public Function UpdateContentTypeXmlDocument(ByVal listName As String, ByVal contentTypeId As String, ByVal newDocument As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypeXmlDocumentRequest = New Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypeXmlDocumentRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypeXmlDocumentRequestBody()
            inValue.Body.listName = listName
            inValue.Body.contentTypeId = contentTypeId
            inValue.Body.newDocument = newDocument
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypeXmlDocumentResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).UpdateContentTypeXmlDocument(inValue)
            Return retVal.Body.UpdateContentTypeXmlDocumentResult
        End Function
        
        ''' <summary>
        ''' Forwards the UpdateContentTypesXmlDocument request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function UpdateContentTypesXmlDocument(ByVal request As Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypesXmlDocumentRequest) As Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypesXmlDocumentResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.UpdateContentTypesXmlDocument
            Return MyBase.Channel.UpdateContentTypesXmlDocument(request)
        End Function
        
        ''' <summary>
        ''' The plural form takes no contentTypeId; only listName and newDocument go into the body.
        ''' </summary>
        Public Function UpdateContentTypesXmlDocument(ByVal listName As String, ByVal newDocument As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypesXmlDocumentRequest = New Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypesXmlDocumentRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypesXmlDocumentRequestBody()
            inValue.Body.listName = listName
            inValue.Body.newDocument = newDocument
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.UpdateContentTypesXmlDocumentResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).UpdateContentTypesXmlDocument(inValue)
            Return retVal.Body.UpdateContentTypesXmlDocumentResult
        End Function
        
        ''' <summary>
        ''' Forwards the DeleteContentTypeXmlDocument request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DeleteContentTypeXmlDocument(ByVal request As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeXmlDocumentRequest) As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeXmlDocumentResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.DeleteContentTypeXmlDocument
            Return MyBase.Channel.DeleteContentTypeXmlDocument(request)
        End Function
        
        ''' <summary>
        ''' documentUri is a String that picks the XML document to remove from the content type
        ''' named by contentTypeId.
        ''' </summary>
        Public Function DeleteContentTypeXmlDocument(ByVal listName As String, ByVal contentTypeId As String, ByVal documentUri As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeXmlDocumentRequest = New Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeXmlDocumentRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeXmlDocumentRequestBody()
            inValue.Body.listName = listName
            inValue.Body.contentTypeId = contentTypeId
            inValue.Body.documentUri = documentUri
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.DeleteContentTypeXmlDocumentResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).DeleteContentTypeXmlDocument(inValue)
            Return retVal.Body.DeleteContentTypeXmlDocumentResult
        End Function
        
        ''' <summary>
        ''' Forwards the ApplyContentTypeToList request message unchanged to the channel.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function ApplyContentTypeToList(ByVal request As Renlavex.SharePointConnector.WebServiceLists.ApplyContentTypeToListRequest) As Renlavex.SharePointConnector.WebServiceLists.ApplyContentTypeToListResponse Implements Renlavex.SharePointConnector.WebServiceLists.ListsSoap.ApplyContentTypeToList
            Return MyBase.Channel.ApplyContentTypeToList(request)
        End Function
        
        ''' <summary>
        ''' Unlike most wrappers, listName comes last here, after webUrl and contentTypeId. All
        ''' three are strings, so swapped arguments still compile and silently send the wrong
        ''' values.
        ''' </summary>
        Public Function ApplyContentTypeToList(ByVal webUrl As String, ByVal contentTypeId As String, ByVal listName As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceLists.ApplyContentTypeToListRequest = New Renlavex.SharePointConnector.WebServiceLists.ApplyContentTypeToListRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceLists.ApplyContentTypeToListRequestBody()
            inValue.Body.webUrl = webUrl
            inValue.Body.contentTypeId = contentTypeId
            inValue.Body.listName = listName
            Dim retVal As Renlavex.SharePointConnector.WebServiceLists.ApplyContentTypeToListResponse = CType(Me, Renlavex.SharePointConnector.WebServiceLists.ListsSoap).ApplyContentTypeToList(inValue)
            Return retVal.Body.ApplyContentTypeToListResult
        End Function
    End Class
    
    ''' <summary>
    ''' Message contract for the UndoCheckOut request. IsWrapped false means no extra element is put
    ''' around the body members, so the Body member itself becomes the SOAP body element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UndoCheckOutRequest
        
        ''' <summary>
        ''' Name and Namespace set the XML element written for this member, and they must match what
        ''' the service expects; Order 0 puts it first, and it is the only body member.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UndoCheckOut", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.UndoCheckOutRequestBody
        
        ''' <summary>
        ''' Leaves Body as Nothing, which is why the UndoCheckOut wrapper creates a body right after
        ''' building the request.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Builds a request around a body the caller already has.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.UndoCheckOutRequestBody)
            MyBase.New
            ' The parameter named Body hides the field, so Me is needed; a plain Body = Body would
            ' assign the parameter to itself and leave the field Nothing.
            Me.Body = Body
        End Sub
    End Class
    
End Namespace
