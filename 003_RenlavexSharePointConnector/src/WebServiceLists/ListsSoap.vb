' Declares the WCF client-side contract of the SharePoint Lists SOAP service. Each method maps to
' one remote operation, takes one request object and returns one response object. A channel or
' client built on this interface serializes the request, sends it with the operation's Action
' string as the SOAP action, and deserializes the reply into the response type. The methods share
' no state, and the contract imposes no call order. Each call is a separate request-reply
' exchange, so a failed call surfaces as an exception on that call alone.
Imports System.ServiceModel

Namespace WebServiceLists
''' <summary>
''' The ServiceContract namespace is the XML namespace of the messages. ConfigurationName is the
''' name that an endpoint's contract setting in a configuration file must use to pick up this
''' contract, so renaming either one breaks the binding to the service or to that configuration.
''' Being Friend, the contract can only be reached from inside this assembly.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 ServiceContract(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", ConfigurationName:="WebServiceLists.ListsSoap")> _
Friend Interface ListsSoap

    ''' <summary>
    ''' Action is sent as the SOAP action and must match the service's operation exactly; it is
    ''' built as the contract namespace followed by the operation name, here GetList. ReplyAction
    ''' "*" lets WCF accept the reply whatever action it carries.
    ''' </summary>
    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetList", ReplyAction:="*")> _
    Function GetList(ByVal request As GetListRequest) As GetListResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetListAndView", ReplyAction:="*")> _
    Function GetListAndView(ByVal request As GetListAndViewRequest) As GetListAndViewResponse

    ''' <summary>
    ''' DeleteList and AddList, like every operation in this contract, are request-reply because
    ''' IsOneWay is not set, so the call blocks until the service answers or the channel times out.
    ''' </summary>
    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/DeleteList", ReplyAction:="*")> _
    Function DeleteList(ByVal request As DeleteListRequest) As DeleteListResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/AddList", ReplyAction:="*")> _
    Function AddList(ByVal request As AddListRequest) As AddListResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/AddListFromFeature", ReplyAction:="*")> _
    Function AddListFromFeature(ByVal request As AddListFromFeatureRequest) As AddListFromFeatureResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/UpdateList", ReplyAction:="*")> _
    Function UpdateList(ByVal request As UpdateListRequest) As UpdateListResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetListCollection", ReplyAction:="*")> _
    Function GetListCollection(ByVal request As GetListCollectionRequest) As GetListCollectionResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetListItems", ReplyAction:="*")> _
    Function GetListItems(ByVal request As GetListItemsRequest) As GetListItemsResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetListItemChanges", ReplyAction:="*")> _
    Function GetListItemChanges(ByVal request As GetListItemChangesRequest) As GetListItemChangesResponse

    ''' <summary>
    ''' GetListItemChangesSinceToken is a separate operation from GetListItemChanges, with its own
    ''' action and message types. The contract carries nothing between calls, so any value that one
    ''' response returns and a later request needs must be copied over by the caller.
    ''' </summary>
    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetListItemChangesSinceToken", ReplyAction:="*")> _
    Function GetListItemChangesSinceToken(ByVal request As GetListItemChangesSinceTokenRequest) As GetListItemChangesSinceTokenResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/UpdateListItems", ReplyAction:="*")> _
    Function UpdateListItems(ByVal request As UpdateListItemsRequest) As UpdateListItemsResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/AddDiscussionBoardItem", ReplyAction:="*")> _
    Function AddDiscussionBoardItem(ByVal request As AddDiscussionBoardItemRequest) As AddDiscussionBoardItemResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetVersionCollection", ReplyAction:="*")> _
    Function GetVersionCollection(ByVal request As GetVersionCollectionRequest) As GetVersionCollectionResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/AddAttachment", ReplyAction:="*")> _
    Function AddAttachment(ByVal request As AddAttachmentRequest) As AddAttachmentResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetAttachmentCollection", ReplyAction:="*")> _
    Function GetAttachmentCollection(ByVal request As GetAttachmentCollectionRequest) As GetAttachmentCollectionResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/DeleteAttachment", ReplyAction:="*")> _
    Function DeleteAttachment(ByVal request As DeleteAttachmentRequest) As DeleteAttachmentResponse

    ''' <summary>
    ''' CheckOutFile, UndoCheckOut and CheckInFile are independent operations here. The contract
    ''' enforces no order between them, so any sequence the service expects must be kept by the
    ''' calling code.
    ''' </summary>
    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/CheckOutFile", ReplyAction:="*")> _
    Function CheckOutFile(ByVal request As CheckOutFileRequest) As CheckOutFileResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/UndoCheckOut", ReplyAction:="*")> _
    Function UndoCheckOut(ByVal request As UndoCheckOutRequest) As UndoCheckOutResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/CheckInFile", ReplyAction:="*")> _
    Function CheckInFile(ByVal request As CheckInFileRequest) As CheckInFileResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetListContentTypes", ReplyAction:="*")> _
    Function GetListContentTypes(ByVal request As GetListContentTypesRequest) As GetListContentTypesResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetListContentType", ReplyAction:="*")> _
    Function GetListContentType(ByVal request As GetListContentTypeRequest) As GetListContentTypeResponse

    ''' <summary>
    ''' CreateContentType, UpdateContentType and DeleteContentType carry the same action strings as
    ''' the matching WebsSoap methods, but their request and response types belong to this
    ''' namespace. Which service handles a call depends on the contract and endpoint the channel was
    ''' created for, not on the action.
    ''' </summary>
    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/CreateContentType", ReplyAction:="*")> _
    Function CreateContentType(ByVal request As CreateContentTypeRequest) As CreateContentTypeResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/UpdateContentType", ReplyAction:="*")> _
    Function UpdateContentType(ByVal request As UpdateContentTypeRequest) As UpdateContentTypeResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/DeleteContentType", ReplyAction:="*")> _
    Function DeleteContentType(ByVal request As DeleteContentTypeRequest) As DeleteContentTypeResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/UpdateContentTypeXmlDocument", ReplyAction:="*")> _
    Function UpdateContentTypeXmlDocument(ByVal request As UpdateContentTypeXmlDocumentRequest) As UpdateContentTypeXmlDocumentResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/UpdateContentTypesXmlDocument", ReplyAction:="*")> _
    Function UpdateContentTypesXmlDocument(ByVal request As UpdateContentTypesXmlDocumentRequest) As UpdateContentTypesXmlDocumentResponse

    ''' <summary>
    ''' This contract names the removal operation DeleteContentTypeXmlDocument, while WebsSoap uses
    ''' RemoveContentTypeXmlDocument. Each action string must stay exactly as the service defines
    ''' it.
    ''' </summary>
    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/DeleteContentTypeXmlDocument", ReplyAction:="*")> _
    Function DeleteContentTypeXmlDocument(ByVal request As DeleteContentTypeXmlDocumentRequest) As DeleteContentTypeXmlDocumentResponse

    ''' <summary>
    ''' WCF exposes only methods that carry OperationContract, so any operation added to this
    ''' interface needs that attribute with its own Action.
    ''' </summary>
    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/ApplyContentTypeToList", ReplyAction:="*")> _
    Function ApplyContentTypeToList(ByVal request As ApplyContentTypeToListRequest) As ApplyContentTypeToListResponse

End Interface
End Namespace
