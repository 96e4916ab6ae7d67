' Attaches two client-side WCF message inspectors through endpoint behaviors. One sets a Cookie
' header on each outgoing HTTP request, using cookies from a claims-based authentication provider.
' The other replaces SOAP fault replies with a simpler "Client" fault whose reason is the text of
' the fault's detail element. Each behavior builds its inspector when the runtime applies client
' behavior, handing over whatever it was constructed with. The dispatch, validation and
' binding-parameter hooks do nothing, so these behaviors only affect the client side.
Imports System.Net
Imports System.ServiceModel.Channels
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.ServiceModel.Dispatcher
Imports Renlavex.SharePointConnector.Authentication
Imports System.Xml


''' <summary>
''' Holds the authentication provider and target URI only so they can be passed to the cookie
''' inspector created for the client runtime.
''' </summary>
Friend NotInheritable Class AuthCookieEndpointBehavior
    Implements IEndpointBehavior

    Private m_authenticationProvider As IClaimsBasedAuthenticationProvider

    Private m_TargetURI As Uri


    Public Sub New(ByVal AuthenticationProvider As IClaimsBasedAuthenticationProvider, ByVal endPointURI As Uri)

        m_authenticationProvider = AuthenticationProvider
        m_TargetURI = endPointURI
    End Sub

    Public Sub AddBindingParameters(ByVal endpointN As System.ServiceModel.Description.ServiceEndpoint, ByVal bindingParameters As System.ServiceModel.Channels.BindingParameterCollection) Implements System.ServiceModel.Description.IEndpointBehavior.AddBindingParameters
    End Sub

    Public Sub ApplyClientBehavior(ByVal endpointN As System.ServiceModel.Description.ServiceEndpoint, ByVal clientRuntime As System.ServiceModel.Dispatcher.ClientRuntime) Implements System.ServiceModel.Description.IEndpointBehavior.ApplyClientBehavior

        ' Each client runtime gets its own inspector, but all of them share the same provider
        ' instance given to this behavior.
        clientRuntime.MessageInspectors.Add(New CookieInjectingInspector(m_authenticationProvider, m_TargetURI))

    End Sub


    Public Sub ApplyDispatchBehavior(ByVal endpointN As System.ServiceModel.Description.ServiceEndpoint, ByVal endpointDispatcher As System.ServiceModel.Dispatcher.EndpointDispatcher) Implements System.ServiceModel.Description.IEndpointBehavior.ApplyDispatchBehavior

    End Sub

    Public Sub Validate(ByVal endpointN As System.ServiceModel.Description.ServiceEndpoint) Implements System.ServiceModel.Description.IEndpointBehavior.Validate


    End Sub

End Class

Friend NotInheritable Class CookieInjectingInspector
    Implements IClientMessageInspector

    Private m_authenticationProvider As IClaimsBasedAuthenticationProvider

    Private m_TargetURI As Uri


    Public Sub New(ByVal argAuthenticationProvider As IClaimsBasedAuthenticationProvider, ByVal argTargetURI As Uri)
        m_authenticationProvider = argAuthenticationProvider
        m_TargetURI = argTargetURI
    End Sub

    Public Sub AfterReceiveReply(ByRef reply As Message, ByVal correlationState As Object) Implements IClientMessageInspector.AfterReceiveReply

    End Sub

    ''' <summary>
    ''' Builds the Cookie header from each cookie's ToString text joined by semicolons, so cookies
    ''' a=1 and b=2 become "a=1;b=2".
    ''' </summary>
    Public Function BeforeSendRequest(ByRef request As Message, ByVal channel As IClientChannel) As Object Implements IClientMessageInspector.BeforeSendRequest
        ' Reuses an existing HTTP request property so headers already on it are kept, and adds one
        ' only when missing so the indexer below finds it.
        If Not request.Properties.ContainsKey(HttpRequestMessageProperty.Name) Then
            Call request.Properties.Add(HttpRequestMessageProperty.Name, New HttpRequestMessageProperty())
        End If

        Dim requestMessageProperty As HttpRequestMessageProperty = CType(request.Properties(HttpRequestMessageProperty.Name), HttpRequestMessageProperty)

        Dim strCookie As String = String.Empty

        ' Authenticate is called on every request, and only cookies that the returned container
        ' matches to the target URI are sent.
        For Each ck As System.Net.Cookie In m_authenticationProvider.Authenticate().GetCookies(m_TargetURI)
            If strCookie.Length > 0 Then
                strCookie += ";"
            End If
            strCookie += ck.ToString
        Next

        ' Replaces any Cookie header already present; if no cookie matches, the header is set to
        ' an empty string.
        requestMessageProperty.Headers(HttpRequestHeader.Cookie) = strCookie

        ' No correlation state is needed, because AfterReceiveReply does nothing with it.
        Return Nothing
    End Function
End Class

Friend NotInheritable Class FaultInspectorEndpointBehavior
    Implements IEndpointBehavior

    Public Sub AddBindingParameters(ByVal endpointN As System.ServiceModel.Description.ServiceEndpoint, ByVal bindingParameters As System.ServiceModel.Channels.BindingParameterCollection) Implements System.ServiceModel.Description.IEndpointBehavior.AddBindingParameters

    End Sub

    Public Sub ApplyClientBehavior(ByVal endpointN As System.ServiceModel.Description.ServiceEndpoint, ByVal clientRuntime As System.ServiceModel.Dispatcher.ClientRuntime) Implements System.ServiceModel.Description.IEndpointBehavior.ApplyClientBehavior

        clientRuntime.MessageInspectors.Add(New SoapFaultInspector())

    End Sub

    Public Sub ApplyDispatchBehavior(ByVal endpointN As System.ServiceModel.Description.ServiceEndpoint, ByVal endpointDispatcher As System.ServiceModel.Dispatcher.EndpointDispatcher) Implements System.ServiceModel.Description.IEndpointBehavior.ApplyDispatchBehavior


    End Sub

    Public Sub Validate(ByVal endpointN As System.ServiceModel.Description.ServiceEndpoint) Implements System.ServiceModel.Description.IEndpointBehavior.Validate

    End Sub

End Class

Friend NotInheritable Class SoapFaultInspector
    Implements IClientMessageInspector

    ''' <summary>
    ''' Non-fault replies pass through untouched; a fault reply is turned into text, parsed and
    ''' replaced by a new message.
    ''' </summary>
    Public Sub AfterReceiveReply(ByRef reply As System.ServiceModel.Channels.Message, ByVal correlationState As Object) Implements System.ServiceModel.Dispatcher.IClientMessageInspector.AfterReceiveReply
        If reply.IsFault Then
            Using sr As New IO.StringReader(reply.ToString)


                Dim outerXML As New XmlDocument
                ' Keeps the parser from resolving external resources while it loads the reply
                ' text.
                outerXML.XmlResolver = Nothing
                outerXML.Load(sr)

                'Setup namespace manager
                Dim xmlnsManager As New XmlNamespaceManager(outerXML.NameTable)

                xmlnsManager.AddNamespace("SOAP-ENV", "http://schemas.xmlsoap.org/soap/envelope/")


                ' The detail step has no prefix, so it only matches a detail element in no
                ' namespace directly under the SOAP 1.1 Fault.
                Dim detailNode As Xml.XmlNode = outerXML.SelectSingleNode("/SOAP-ENV:Envelope/SOAP-ENV:Body/SOAP-ENV:Fault/detail", xmlnsManager)

                If detailNode IsNot Nothing Then
                    ' The right-hand side is evaluated before the assignment, so the new fault
                    ' keeps the version of the original reply.
                    reply = Message.CreateMessage(reply.Version, New System.ServiceModel.FaultCode("Client"), detailNode.InnerText, String.Empty)
                Else
                    reply = Message.CreateMessage(reply.Version, New System.ServiceModel.FaultCode("Client"), "Unknown Sharepoint Error", String.Empty)

                End If
            End Using
        End If


    End Sub

    Public Function BeforeSendRequest(ByRef request As System.ServiceModel.Channels.Message, ByVal channel As System.ServiceModel.IClientChannel) As Object Implements System.ServiceModel.Dispatcher.IClientMessageInspector.BeforeSendRequest

        Return Nothing

    End Function

End Class
