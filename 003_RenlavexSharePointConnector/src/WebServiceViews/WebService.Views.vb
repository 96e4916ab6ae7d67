' Wraps the view operations of a SOAP service in a typed client. Each operation has a request
' message and a response message, and each message has a single Body member holding a
' data-contract object with the operation's parameters or result. ViewsSoapClient offers two entry
' points per operation. One is an interface implementation that hands a ready request message to
' the ClientBase channel. The other is a public overload that takes plain arguments, fills a new
' request and body, calls the interface method on itself and unwraps the result field. The message
' and body classes only hold public fields; apart from the client's channel, nothing is shared
' between calls.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace WebServiceViews

    ''' <summary>
    ''' Response message for UpdateView. Because IsWrapped is false, no extra wrapper element is
    ''' written, so the Body member itself is the element directly inside the SOAP body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateViewResponse
        
        ''' <summary>
        ''' This is the only body member, hence Order 0. Its element name, UpdateViewResponse in the
        ''' soap namespace, must match what the service sends. The client's UpdateView reads
        ''' UpdateViewResult through this field, so a Body of Nothing there raises
        ''' NullReferenceException.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateViewResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As UpdateViewResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As UpdateViewResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Result holder for UpdateView, serialized as a data contract in the same soap namespace as
    ''' the message element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateViewResponseBody
        
        ''' <summary>
        ''' EmitDefaultValue false means a Nothing result writes no element. In the other direction,
        ''' a reply that omits the element leaves this field Nothing, and the client's UpdateView
        ''' then returns Nothing to its caller.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public UpdateViewResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal UpdateViewResult As System.Xml.XmlElement)
            MyBase.New
            Me.UpdateViewResult = UpdateViewResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request payload for UpdateView. Every member sets EmitDefaultValue false, so any field left
    ''' as Nothing is left out of the XML entirely rather than sent empty. A caller can therefore
    ''' skip any part by passing Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateViewRequestBody
        
        ''' <summary>
        ''' The Order values fix the element sequence on the wire: listName (0), viewName (1), then
        ''' viewProperties through rowLimit (2 to 7). Changing or reusing an Order value changes the
        ''' XML the service receives.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public listName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1, EmitDefaultValue:=false)>  _
        Public viewName As String
        
        ''' <summary>
        ''' The XML parameters are carried as whole XmlElement fragments. The caller builds their
        ''' inner markup; this class only transports them.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2, EmitDefaultValue:=false)>  _
        Public viewProperties As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3, EmitDefaultValue:=false)>  _
        Public query As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4, EmitDefaultValue:=false)>  _
        Public viewFields As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5, EmitDefaultValue:=false)>  _
        Public aggregations As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6, EmitDefaultValue:=false)>  _
        Public formats As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7, EmitDefaultValue:=false)>  _
        Public rowLimit As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns all eight fields in declaration order. The client's UpdateView uses the
        ''' parameterless constructor and sets the same fields one by one instead.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlElement, ByVal query As System.Xml.XmlElement, ByVal viewFields As System.Xml.XmlElement, ByVal aggregations As System.Xml.XmlElement, ByVal formats As System.Xml.XmlElement, ByVal rowLimit As System.Xml.XmlElement)
            MyBase.New
            Me.listName = listName
            Me.viewName = viewName
            Me.viewProperties = viewProperties
            Me.query = query
            Me.viewFields = viewFields
            Me.aggregations = aggregations
            Me.formats = formats
            Me.rowLimit = rowLimit
        End Sub
    End Class
    
    ''' <summary>
    ''' Result holder for UpdateViewHtml. It follows the same omission rule as
    ''' UpdateViewResponseBody, so a reply without the result element surfaces as Nothing from the
    ''' client's UpdateViewHtml.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class UpdateViewHtmlResponseBody
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public UpdateViewHtmlResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal UpdateViewHtmlResult As System.Xml.XmlElement)
            MyBase.New
            Me.UpdateViewHtmlResult = UpdateViewHtmlResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Client for the views service, built on ClientBase(Of ViewsSoap), which supplies the Channel
    ''' property and the open, close and abort lifecycle. The only constructor takes a binding and
    ''' an address, so callers must build both in code; nothing here reads endpoint configuration.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class ViewsSoapClient
        Inherits System.ServiceModel.ClientBase(Of ViewsSoap)
        Implements ViewsSoap
        
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Interface implementation that sends the already built request message through the
        ''' channel unchanged. The public GetView overload below reaches this method through a
        ''' ViewsSoap cast.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetView(ByVal request As GetViewRequest) As GetViewResponse Implements ViewsSoap.GetView
            Return MyBase.Channel.GetView(request)
        End Function
        
        ''' <summary>
        ''' Wraps listName and viewName in a new GetViewRequest and body, sends it through the
        ''' interface method, and returns only the GetViewResult element. The cast makes the call
        ''' bind to the interface member instead of to this string overload.
        ''' </summary>
        Public Function GetView(ByVal listName As String, ByVal viewName As String) As System.Xml.XmlElement
            Dim inValue As GetViewRequest = New GetViewRequest()
            inValue.Body = New GetViewRequestBody()
            inValue.Body.listName = listName
            inValue.Body.viewName = viewName
            Dim retVal As GetViewResponse = CType(Me,ViewsSoap).GetView(inValue)
            ' If the reply arrives without a body, retVal.Body is Nothing and this line throws
            ' NullReferenceException.
            Return retVal.Body.GetViewResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function GetViewHtml(ByVal request As GetViewHtmlRequest) As GetViewHtmlResponse Implements ViewsSoap.GetViewHtml
            Return MyBase.Channel.GetViewHtml(request)
        End Function
        
        ''' <summary>
        ''' Uses the same request-building steps as GetView, aimed at the GetViewHtml operation. The
        ''' returned element comes from GetViewHtmlResult.
        ''' </summary>
        Public Function GetViewHtml(ByVal listName As String, ByVal viewName As String) As System.Xml.XmlElement
            Dim inValue As GetViewHtmlRequest = New GetViewHtmlRequest()
            inValue.Body = New GetViewHtmlRequestBody()
            inValue.Body.listName = listName
            inValue.Body.viewName = viewName
            Dim retVal As GetViewHtmlResponse = CType(Me,ViewsSoap).GetViewHtml(inValue)
            Return retVal.Body.GetViewHtmlResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DeleteView(ByVal request As DeleteViewRequest) As DeleteViewResponse Implements ViewsSoap.DeleteView
            Return MyBase.Channel.DeleteView(request)
        End Function
        
        ''' <summary>
        ''' Nothing is returned to the caller. A SOAP fault from the service surfaces as an
        ''' exception from the channel call; otherwise the method simply returns once the reply is
        ''' received.
        ''' </summary>
        Public Sub DeleteView(ByVal listName As String, ByVal viewName As String)
            Dim inValue As DeleteViewRequest = New DeleteViewRequest()
            inValue.Body = New DeleteViewRequestBody()
            inValue.Body.listName = listName
            inValue.Body.viewName = viewName
            Dim retVal As DeleteViewResponse = CType(Me,ViewsSoap).DeleteView(inValue)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function AddView(ByVal request As AddViewRequest) As AddViewResponse Implements ViewsSoap.AddView
            Return MyBase.Channel.AddView(request)
        End Function
        
        ''' <summary>
        ''' Copies all seven arguments into the body, with type as a string and makeViewDefault as a
        ''' Boolean. It returns AddViewResult from the reply body.
        ''' </summary>
        Public Function AddView(ByVal listName As String, ByVal viewName As String, ByVal viewFields As System.Xml.XmlElement, ByVal query As System.Xml.XmlElement, ByVal rowLimit As System.Xml.XmlElement, ByVal type As String, ByVal makeViewDefault As Boolean) As System.Xml.XmlElement
            Dim inValue As AddViewRequest = New AddViewRequest()
            inValue.Body = New AddViewRequestBody()
            inValue.Body.listName = listName
            inValue.Body.viewName = viewName
            inValue.Body.viewFields = viewFields
            inValue.Body.query = query
            inValue.Body.rowLimit = rowLimit
            inValue.Body.type = type
            inValue.Body.makeViewDefault = makeViewDefault
            Dim retVal As AddViewResponse = CType(Me,ViewsSoap).AddView(inValue)
            Return retVal.Body.AddViewResult
        End Function
        
        ''' <summary>
        ''' The interface's GetViewCollection is implemented under this different method name.
        ''' Calling GetViewCollection on the class itself binds to the string overload below, which
        ''' reaches this method through a ViewsSoap reference.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function WebServiceViews_ViewsSoap_GetViewCollection(ByVal request As GetViewCollectionRequest) As GetViewCollectionResponse Implements ViewsSoap.GetViewCollection
            Return MyBase.Channel.GetViewCollection(request)
        End Function
        
        ''' <summary>
        ''' Takes only the list name, so the request body carries no view name.
        ''' </summary>
        Public Function GetViewCollection(ByVal listName As String) As System.Xml.XmlElement
            Dim inValue As GetViewCollectionRequest = New GetViewCollectionRequest()
            inValue.Body = New GetViewCollectionRequestBody()
            inValue.Body.listName = listName
            Dim retVal As GetViewCollectionResponse = CType(Me,ViewsSoap).GetViewCollection(inValue)
            Return retVal.Body.GetViewCollectionResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function UpdateView(ByVal request As UpdateViewRequest) As UpdateViewResponse Implements ViewsSoap.UpdateView
            Return MyBase.Channel.UpdateView(request)
        End Function
        
        ''' <summary>
        ''' The argument order (viewProperties, query, viewFields, aggregations, formats, rowLimit)
        ''' matches the DataMember Order 2 to 7 of UpdateViewRequestBody, so positional arguments
        ''' line up with the wire order. Any argument passed as Nothing is left out of the request.
        ''' </summary>
        Public Function UpdateView(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlElement, ByVal query As System.Xml.XmlElement, ByVal viewFields As System.Xml.XmlElement, ByVal aggregations As System.Xml.XmlElement, ByVal formats As System.Xml.XmlElement, ByVal rowLimit As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim inValue As UpdateViewRequest = New UpdateViewRequest()
            inValue.Body = New UpdateViewRequestBody()
            inValue.Body.listName = listName
            inValue.Body.viewName = viewName
            inValue.Body.viewProperties = viewProperties
            inValue.Body.query = query
            inValue.Body.viewFields = viewFields
            inValue.Body.aggregations = aggregations
            inValue.Body.formats = formats
            inValue.Body.rowLimit = rowLimit
            Dim retVal As UpdateViewResponse = CType(Me,ViewsSoap).UpdateView(inValue)
            ' Returns Nothing when the reply omits UpdateViewResult, because that member is
            ' optional with EmitDefaultValue false.
            Return retVal.Body.UpdateViewResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function UpdateViewHtml(ByVal request As UpdateViewHtmlRequest) As UpdateViewHtmlResponse Implements ViewsSoap.UpdateViewHtml
            Return MyBase.Channel.UpdateViewHtml(request)
        End Function
        
        ''' <summary>
        ''' Extends UpdateView's arguments with toolbar, viewHeader, viewBody, viewFooter, viewEmpty
        ''' and rowLimitExceeded, placed right after viewProperties. All fourteen arguments are
        ''' copied one-to-one into the body before the interface call.
        ''' </summary>
        Public Function UpdateViewHtml(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlElement, ByVal toolbar As System.Xml.XmlElement, ByVal viewHeader As System.Xml.XmlElement, ByVal viewBody As System.Xml.XmlElement, ByVal viewFooter As System.Xml.XmlElement, ByVal viewEmpty As System.Xml.XmlElement, ByVal rowLimitExceeded As System.Xml.XmlElement, ByVal query As System.Xml.XmlElement, ByVal viewFields As System.Xml.XmlElement, ByVal aggregations As System.Xml.XmlElement, ByVal formats As System.Xml.XmlElement, ByVal rowLimit As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim inValue As UpdateViewHtmlRequest = New UpdateViewHtmlRequest()
            inValue.Body = New UpdateViewHtmlRequestBody()
            inValue.Body.listName = listName
            inValue.Body.viewName = viewName
            inValue.Body.viewProperties = viewProperties
            inValue.Body.toolbar = toolbar
            inValue.Body.viewHeader = viewHeader
            inValue.Body.viewBody = viewBody
            inValue.Body.viewFooter = viewFooter
            inValue.Body.viewEmpty = viewEmpty
            inValue.Body.rowLimitExceeded = rowLimitExceeded
            inValue.Body.query = query
            inValue.Body.viewFields = viewFields
            inValue.Body.aggregations = aggregations
            inValue.Body.formats = formats
            inValue.Body.rowLimit = rowLimit
            Dim retVal As UpdateViewHtmlResponse = CType(Me,ViewsSoap).UpdateViewHtml(inValue)
            Return retVal.Body.UpdateViewHtmlResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function UpdateViewHtml2(ByVal request As UpdateViewHtml2Request) As UpdateViewHtml2Response Implements ViewsSoap.UpdateViewHtml2
            Return MyBase.Channel.UpdateViewHtml2(request)
        End Function
        
        ''' <summary>
        ''' Identical to UpdateViewHtml except for a fifteenth argument, openApplicationExtension.
        ''' It is a plain string, set last on the body, and the result is read from
        ''' UpdateViewHtml2Result.
        ''' </summary>
        Public Function UpdateViewHtml2(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlElement, ByVal toolbar As System.Xml.XmlElement, ByVal viewHeader As System.Xml.XmlElement, ByVal viewBody As System.Xml.XmlElement, ByVal viewFooter As System.Xml.XmlElement, ByVal viewEmpty As System.Xml.XmlElement, ByVal rowLimitExceeded As System.Xml.XmlElement, ByVal query As System.Xml.XmlElement, ByVal viewFields As System.Xml.XmlElement, ByVal aggregations As System.Xml.XmlElement, ByVal formats As System.Xml.XmlElement, ByVal rowLimit As System.Xml.XmlElement, ByVal openApplicationExtension As String) As System.Xml.XmlElement
            Dim inValue As UpdateViewHtml2Request = New UpdateViewHtml2Request()
            inValue.Body = New UpdateViewHtml2RequestBody()
            inValue.Body.listName = listName
            inValue.Body.viewName = viewName
            inValue.Body.viewProperties = viewProperties
            inValue.Body.toolbar = toolbar
            inValue.Body.viewHeader = viewHeader
            inValue.Body.viewBody = viewBody
            inValue.Body.viewFooter = viewFooter
            inValue.Body.viewEmpty = viewEmpty
            inValue.Body.rowLimitExceeded = rowLimitExceeded
            inValue.Body.query = query
            inValue.Body.viewFields = viewFields
            inValue.Body.aggregations = aggregations
            inValue.Body.formats = formats
            inValue.Body.rowLimit = rowLimit
            inValue.Body.openApplicationExtension = openApplicationExtension
            Dim retVal As UpdateViewHtml2Response = CType(Me,ViewsSoap).UpdateViewHtml2(inValue)
            Return retVal.Body.UpdateViewHtml2Result
        End Function
    End Class
    
End Namespace
