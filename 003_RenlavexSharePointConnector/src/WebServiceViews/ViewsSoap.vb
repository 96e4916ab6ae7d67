' Declares the WCF client contract for the SharePoint Views SOAP service: eight operations, each a
' request-reply exchange that sends one request object and receives one response object. The
' methods share no state, and the contract imposes no call order.
Imports System.ServiceModel

Namespace WebServiceViews
''' <summary>
''' ConfigurationName must equal the contract name that a configuration endpoint uses for this
''' service, and the namespace must match the service's XML namespace.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 ServiceContract(Namespace:="http://schemas.microsoft.com/sharepoint/soap/", ConfigurationName:="WebServiceViews.ViewsSoap")> _
Friend Interface ViewsSoap

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetView", ReplyAction:="*")> _
    Function GetView(ByVal request As GetViewRequest) As GetViewResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetViewHtml", ReplyAction:="*")> _
    Function GetViewHtml(ByVal request As GetViewHtmlRequest) As GetViewHtmlResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/DeleteView", ReplyAction:="*")> _
    Function DeleteView(ByVal request As DeleteViewRequest) As DeleteViewResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/AddView", ReplyAction:="*")> _
    Function AddView(ByVal request As AddViewRequest) As AddViewResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/GetViewCollection", ReplyAction:="*")> _
    Function GetViewCollection(ByVal request As GetViewCollectionRequest) As GetViewCollectionResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/UpdateView", ReplyAction:="*")> _
    Function UpdateView(ByVal request As UpdateViewRequest) As UpdateViewResponse

    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/UpdateViewHtml", ReplyAction:="*")> _
    Function UpdateViewHtml(ByVal request As UpdateViewHtmlRequest) As UpdateViewHtmlResponse

    ''' <summary>
    ''' UpdateViewHtml2 is its own operation with its own action and message types, not an overload
    ''' of UpdateViewHtml. The two action strings differ only by the trailing 2.
    ''' </summary>
    <OperationContract(Action:="http://schemas.microsoft.com/sharepoint/soap/UpdateViewHtml2", ReplyAction:="*")> _
    Function UpdateViewHtml2(ByVal request As UpdateViewHtml2Request) As UpdateViewHtml2Response

End Interface
End Namespace
