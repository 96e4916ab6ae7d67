Namespace WebServiceViews
    
    ''' <summary>
    ''' Defines the typed SOAP messages for several view operations on the service. Each
    ''' message-contract class is an unwrapped wrapper holding one Body; the element name on Body
    ''' names the operation in the SOAP body. Each data-contract class is the content of that
    ''' element. Its members are written in Order sequence, and any member left Nothing is omitted.
    ''' A request is sent by building a body, placing it in its wrapper and passing the wrapper to
    ''' the channel. The reply is read back through the matching response wrapper and body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetViewRequestBody
        
        ''' <summary>
        ''' Order 0 puts listName ahead of viewName in the GetView element, and a Nothing value
        ''' drops the element entirely.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public viewName As String
        
        ''' <summary>
        ''' Nothing is assigned here, so both fields stay Nothing until set, and a body sent in that
        ''' state carries no parameters.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Both parameters are String, so swapping them compiles and sends the list name as the
        ''' view name.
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
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetViewResponse
        
        ''' <summary>
        ''' Binds the reply body element named GetViewResponse in the service namespace; its content
        ''' is read into a GetViewResponseBody.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetViewResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.GetViewResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.GetViewResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Has the same members, order and namespace as GetViewRequestBody, so only the DeleteView
    ''' element name on its wrapper tells the service which operation is meant.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteViewRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public viewName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' As with GetViewRequestBody, the two String arguments can be swapped without a compile
        ''' error.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal viewName As String)
            MyBase.New
            Me.listName = listName
            Me.viewName = viewName
        End Sub
    End Class
    
    ''' <summary>
    ''' Declares no data members, so nothing inside the DeleteViewResponse element is read. The call
    ''' yields no result value to inspect.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteViewResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetViewCollectionRequest
        
        ''' <summary>
        ''' Sent as the GetViewCollection element; the reply is read through
        ''' GetViewCollectionResponse and its GetViewCollectionResult member.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetViewCollection", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.GetViewCollectionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.GetViewCollectionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetViewCollectionRequestBody
        
        ''' <summary>
        ''' This is the body's only parameter. If it is Nothing, the GetViewCollection element goes
        ''' out with no children.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal listName As String)
            MyBase.New
            Me.listName = listName
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateViewRequest
        
        ''' <summary>
        ''' The UpdateView element name keeps this request apart from UpdateViewHtml and
        ''' UpdateViewHtml2, which use other element names in the same namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateView", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.UpdateViewRequestBody
        
        ''' <summary>
        ''' Body stays Nothing after this constructor, because nothing else here assigns it.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.UpdateViewRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class UpdateViewHtmlRequest
        
        ''' <summary>
        ''' Sent as UpdateViewHtml with the fourteen-member UpdateViewHtmlRequestBody; the reply
        ''' binds through UpdateViewHtmlResponse.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateViewHtml", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.UpdateViewHtmlRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Only the reference is kept, so the body's field values at send time are what get
        ''' serialized.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.UpdateViewHtmlRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
End Namespace
