' Declares the WCF client contract for the SharePoint Versions SOAP service: four request-reply
' operations, each sending one request object and returning one response object. Calls share no
' state, and the Action string on each method is what routes the message to the remote operation.
Imports System.ServiceModel

Namespace WebServiceVersions
<ServiceContract(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", ConfigurationName:="WebServiceVersions.VersionsSoap"), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
Friend Interface VersionsSoap

    ''' <summary>
    ''' Each Action value is the contract namespace followed by the method name. ReplyAction "*"
    ''' skips checking the action on the reply.
    ''' </summary>
    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetVersions", ReplyAction:="*")> _
    Function GetVersions(ByVal request As GetVersionsRequest) As GetVersionsResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/RestoreVersion", ReplyAction:="*")> _
    Function RestoreVersion(ByVal request As RestoreVersionRequest) As RestoreVersionResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/DeleteVersion", ReplyAction:="*")> _
    Function DeleteVersion(ByVal request As DeleteVersionRequest) As DeleteVersionResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/DeleteAllVersions", ReplyAction:="*")> _
    Function DeleteAllVersions(ByVal request As DeleteAllVersionsRequest) As DeleteAllVersionsResponse

End Interface
End Namespace
