' Declares the WCF client contract for the SharePoint Webs SOAP service, together with an enum
' marked for data contract serialization. Most operations send one request object and return one
' response object, but RevertAllFileContentStreams sends and returns nothing.
' System.Runtime.Serialization supplies the data contract attributes and System.ServiceModel the
' service contract attributes. Calls share no state, and the contract imposes no order between
' them.
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace WebServiceWebs
''' <summary>
''' DataContract with Name fixes the XML type name and namespace, so renaming the VB enum does not
''' change the wire format. Members are serialized by name, and a value without an EnumMember
''' attribute fails serialization.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
 DataContract(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Name:="CustomizedPageStatus")> _
Friend Enum CustomizedPageStatus

    ''' <summary>
    ''' The implicit values are None 0, Uncustomized 1 and Customized 2. The XML carries the names,
    ''' so reordering the members changes only the numbers seen in code.
    ''' </summary>
    <EnumMember()> None

    <EnumMember()> Uncustomized

    <EnumMember()> Customized

End Enum

''' <summary>
''' ConfigurationName is what an endpoint's contract setting in configuration must match to pick up
''' this contract. Friend keeps the contract inside this assembly.
''' </summary>
<ServiceContract(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", ConfigurationName:="WebServiceWebs.WebsSoap"), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
Friend Interface WebsSoap

    ''' <summary>
    ''' Each Action is the contract namespace followed by the operation name and must match the
    ''' service exactly. ReplyAction "*" makes WCF accept any reply action.
    ''' </summary>
    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetWebCollection", ReplyAction:="*")> _
    Function GetWebCollection(ByVal request As GetWebCollectionRequest) As GetWebCollectionResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetWeb", ReplyAction:="*")> _
    Function GetWeb(ByVal request As GetWebRequest) As GetWebResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetListTemplates", ReplyAction:="*")> _
    Function GetListTemplates(ByVal request As GetListTemplatesRequest) As GetListTemplatesResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetAllSubWebCollection", ReplyAction:="*")> _
    Function GetAllSubWebCollection(ByVal request As GetAllSubWebCollectionRequest) As GetAllSubWebCollectionResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/WebUrlFromPageUrl", ReplyAction:="*")> _
    Function WebUrlFromPageUrl(ByVal request As WebUrlFromPageUrlRequest) As WebUrlFromPageUrlResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetContentTypes", ReplyAction:="*")> _
    Function GetContentTypes(ByVal request As GetContentTypesRequest) As GetContentTypesResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetContentType", ReplyAction:="*")> _
    Function GetContentType(ByVal request As GetContentTypeRequest) As GetContentTypeResponse

    ''' <summary>
    ''' CreateContentType, UpdateContentType, DeleteContentType and UpdateContentTypeXmlDocument
    ''' share their action strings with ListsSoap. The contract and endpoint of the channel decide
    ''' which service receives the call.
    ''' </summary>
    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/CreateContentType", ReplyAction:="*")> _
    Function CreateContentType(ByVal request As CreateContentTypeRequest) As CreateContentTypeResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/UpdateContentType", ReplyAction:="*")> _
    Function UpdateContentType(ByVal request As UpdateContentTypeRequest) As UpdateContentTypeResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/DeleteContentType", ReplyAction:="*")> _
    Function DeleteContentType(ByVal request As DeleteContentTypeRequest) As DeleteContentTypeResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/UpdateContentTypeXmlDocument", ReplyAction:="*")> _
    Function UpdateContentTypeXmlDocument(ByVal request As UpdateContentTypeXmlDocumentRequest) As UpdateContentTypeXmlDocumentResponse

    ''' <summary>
    ''' This contract uses RemoveContentTypeXmlDocument where ListsSoap uses
    ''' DeleteContentTypeXmlDocument, and each name is part of its action string.
    ''' </summary>
    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/RemoveContentTypeXmlDocument", ReplyAction:="*")> _
    Function RemoveContentTypeXmlDocument(ByVal request As RemoveContentTypeXmlDocumentRequest) As RemoveContentTypeXmlDocumentResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetColumns", ReplyAction:="*")> _
    Function GetColumns(ByVal request As GetColumnsRequest) As GetColumnsResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/UpdateColumns", ReplyAction:="*")> _
    Function UpdateColumns(ByVal request As UpdateColumnsRequest) As UpdateColumnsResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetCustomizedPageStatus", ReplyAction:="*")> _
    Function GetCustomizedPageStatus(ByVal request As GetCustomizedPageStatusRequest) As GetCustomizedPageStatusResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/RevertFileContentStream", ReplyAction:="*")> _
    Function RevertFileContentStream(ByVal request As RevertFileContentStreamRequest) As RevertFileContentStreamResponse

    ''' <summary>
    ''' This is the only operation here with no request or response type and no return value. It is
    ''' still request-reply because IsOneWay is not set, so the call waits for the service, and a
    ''' fault still comes back as an exception.
    ''' </summary>
    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/RevertAllFileContentStreams", ReplyAction:="*")> _
    Sub RevertAllFileContentStreams()

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/CustomizeCss", ReplyAction:="*")> _
    Function CustomizeCss(ByVal request As CustomizeCssRequest) As CustomizeCssResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/RevertCss", ReplyAction:="*")> _
    Function RevertCss(ByVal request As RevertCssRequest) As RevertCssResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetActivatedFeatures", ReplyAction:="*")> _
    Function GetActivatedFeatures(ByVal request As GetActivatedFeaturesRequest) As GetActivatedFeaturesResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetObjectIdFromUrl", ReplyAction:="*")> _
    Function GetObjectIdFromUrl(ByVal request As GetObjectIdFromUrlRequest) As GetObjectIdFromUrlResponse

End Interface
End Namespace
