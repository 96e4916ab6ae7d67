' Lists, restores and deletes the stored versions of a file through the site's SOAP Versions
' service over WCF. Each operation has two layers. A public method takes plain strings, fills a
' request message and its body, and calls the contract method by casting Me to VersionsSoap. It
' then returns the XmlElement from the response body. The contract implementation hands the
' message to the ClientBase channel unchanged. The caller supplies the binding and endpoint
' address, and RestoreVersionResponseBody is the data contract that carries the restore result.
Option Strict On
Option Explicit On


Namespace WebServiceVersions
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class RestoreVersionResponseBody
        
        ''' <summary>
        ''' EmitDefaultValue false keeps a Nothing result out of the serialized body; Order 0 makes
        ''' this the body's first member.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public RestoreVersionResult As System.Xml.XmlElement
        
        Public Sub New(ByVal RestoreVersionResult As System.Xml.XmlElement)
            MyBase.New
            Me.RestoreVersionResult = RestoreVersionResult
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Friend Class VersionsSoapClient
        Inherits System.ServiceModel.ClientBase(Of Renlavex.SharePointConnector.WebServiceVersions.VersionsSoap)
        Implements Renlavex.SharePointConnector.WebServiceVersions.VersionsSoap
        
        ''' <summary>
        ''' Transport, security and target come from these two arguments alone, since this
        ''' ClientBase constructor reads no endpoint from configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceVersions_VersionsSoap_GetVersions(ByVal request As Renlavex.SharePointConnector.WebServiceVersions.GetVersionsRequest) As Renlavex.SharePointConnector.WebServiceVersions.GetVersionsResponse Implements Renlavex.SharePointConnector.WebServiceVersions.VersionsSoap.GetVersions
            ' The channel opens on its first call; a SOAP fault returned by the server is raised
            ' here as a FaultException rather than returned.
            Return MyBase.Channel.GetVersions(request)
        End Function
        
        ''' <summary>
        ''' fileName goes into the request unchanged, so it must be in the form the service expects;
        ''' nothing here checks or rewrites it.
        ''' </summary>
        Public Function GetVersions(ByVal fileName As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceVersions.GetVersionsRequest = New Renlavex.SharePointConnector.WebServiceVersions.GetVersionsRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceVersions.GetVersionsRequestBody()
            inValue.Body.fileName = fileName
            ' The cast routes the call to the contract implementation above, which carries a
            ' different name than this method, so the message reaches the channel.
            Dim retVal As Renlavex.SharePointConnector.WebServiceVersions.GetVersionsResponse = CType(Me,Renlavex.SharePointConnector.WebServiceVersions.VersionsSoap).GetVersions(inValue)
            ' The result element is returned exactly as received; any reading of versions is left
            ' to the caller.
            Return retVal.Body.GetVersionsResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function RestoreVersion(ByVal request As Renlavex.SharePointConnector.WebServiceVersions.RestoreVersionRequest) As Renlavex.SharePointConnector.WebServiceVersions.RestoreVersionResponse Implements Renlavex.SharePointConnector.WebServiceVersions.VersionsSoap.RestoreVersion
            Return MyBase.Channel.RestoreVersion(request)
        End Function
        
        ''' <summary>
        ''' This string overload and the message overload above share a name; Visual Basic picks
        ''' between them by argument type.
        ''' </summary>
        Public Function RestoreVersion(ByVal fileName As String, ByVal fileVersion As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceVersions.RestoreVersionRequest = New Renlavex.SharePointConnector.WebServiceVersions.RestoreVersionRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceVersions.RestoreVersionRequestBody()
            inValue.Body.fileName = fileName
            inValue.Body.fileVersion = fileVersion
            ' Going through the interface lands on the message overload's Implements binding, the
            ' same path a direct contract caller takes.
            Dim retVal As Renlavex.SharePointConnector.WebServiceVersions.RestoreVersionResponse = CType(Me,Renlavex.SharePointConnector.WebServiceVersions.VersionsSoap).RestoreVersion(inValue)
            Return retVal.Body.RestoreVersionResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DeleteVersion(ByVal request As Renlavex.SharePointConnector.WebServiceVersions.DeleteVersionRequest) As Renlavex.SharePointConnector.WebServiceVersions.DeleteVersionResponse Implements Renlavex.SharePointConnector.WebServiceVersions.VersionsSoap.DeleteVersion
            Return MyBase.Channel.DeleteVersion(request)
        End Function
        
        ''' <summary>
        ''' Both strings are copied into the body unchanged, so the version must be given exactly as
        ''' the service reports it.
        ''' </summary>
        Public Function DeleteVersion(ByVal fileName As String, ByVal fileVersion As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceVersions.DeleteVersionRequest = New Renlavex.SharePointConnector.WebServiceVersions.DeleteVersionRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceVersions.DeleteVersionRequestBody()
            inValue.Body.fileName = fileName
            inValue.Body.fileVersion = fileVersion
            ' Cast to the contract so the call goes through DeleteVersion's Implements binding to
            ' the channel.
            Dim retVal As Renlavex.SharePointConnector.WebServiceVersions.DeleteVersionResponse = CType(Me,Renlavex.SharePointConnector.WebServiceVersions.VersionsSoap).DeleteVersion(inValue)
            Return retVal.Body.DeleteVersionResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceVersions_VersionsSoap_DeleteAllVersions(ByVal request As Renlavex.SharePointConnector.WebServiceVersions.DeleteAllVersionsRequest) As Renlavex.SharePointConnector.WebServiceVersions.DeleteAllVersionsResponse Implements Renlavex.SharePointConnector.WebServiceVersions.VersionsSoap.DeleteAllVersions
            ' Like the other contract methods, it adds no handling of its own: faults and timeouts
            ' reach the caller as the channel raises them.
            Return MyBase.Channel.DeleteAllVersions(request)
        End Function
        
        ''' <summary>
        ''' Takes only the file name, so every stored version of that file is the target; the reply
        ''' is unwrapped from the response body below.
        ''' </summary>
        Public Function DeleteAllVersions(ByVal fileName As String) As System.Xml.XmlElement
            Dim inValue As Renlavex.SharePointConnector.WebServiceVersions.DeleteAllVersionsRequest = New Renlavex.SharePointConnector.WebServiceVersions.DeleteAllVersionsRequest()
            inValue.Body = New Renlavex.SharePointConnector.WebServiceVersions.DeleteAllVersionsRequestBody()
            inValue.Body.fileName = fileName
            Dim retVal As Renlavex.SharePointConnector.WebServiceVersions.DeleteAllVersionsResponse = CType(Me,Renlavex.SharePointConnector.WebServiceVersions.VersionsSoap).DeleteAllVersions(inValue)
            Return retVal.Body.DeleteAllVersionsResult
        End Function
    End Class
End Namespace
