' Declares the SOAP message shapes used through WCF to call a SharePoint list-views web service
' that adds, deletes, reads, renders and updates views. Each operation pairs an outer
' message-contract class with an inner data-contract class. The outer class has a single Body
' field that names the SOAP body element. The inner class has ordered fields that become that
' element's children in the SharePoint SOAP namespace. Outgoing calls fill a request body, wrap it
' in its request class and send it, and replies are read into a response class whose body holds
' one XmlElement result; no state is shared between the classes, and every field is a public value
' set either by the caller or by the serializer.
Option Strict On
Option Explicit On


Namespace WebServiceViews
    
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class AddViewRequest
        
        ''' <summary>
        ''' Because the contract is unwrapped, no element for AddViewRequest itself appears on the
        ''' wire. The SOAP body holds just an AddView element in the SharePoint namespace, built
        ''' from this field. Changing Name or Namespace here changes the operation element the
        ''' server receives, so both must match the service's schema exactly.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="AddView", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.AddViewRequestBody
        
        ''' <summary>
        ''' Leaves Body as Nothing. Since Body is the message's only member, callers using this form
        ''' assign it afterwards.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body by reference without copying it or checking for Nothing. Changes
        ''' made to that body object before sending therefore show up in the message.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.AddViewRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class AddViewRequestBody
        
        ''' <summary>
        ''' Each data member maps to a child element named after the field and is written in Order
        ''' sequence 0 to 6. EmitDefaultValue false drops the element entirely when the field is
        ''' Nothing, instead of sending a nil marker.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public viewName As String
        
        ''' <summary>
        ''' XmlElement members carry a caller-built XML fragment that the serializer embeds as the
        ''' content of the matching element. The fragment's own structure is not checked by this
        ''' class.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public viewFields As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public query As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public rowLimit As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public type As String
        
        ''' <summary>
        ''' Unlike the other members, this Boolean keeps the default EmitDefaultValue, so
        ''' makeViewDefault is written even when False. A value type can never be Nothing, so it
        ''' cannot be left out the way the string and XML members can.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public makeViewDefault As Boolean
        
        ''' <summary>
        ''' Lets a caller set only the members it needs. Everything else stays Nothing and is
        ''' omitted on the wire, while makeViewDefault starts as False and is still sent.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments are positional and follow the data-member Order, so the three XmlElement
        ''' parameters can be swapped without a compile error; swapping viewFields and query would
        ''' put each fragment under the other element's name. Example: New
        ''' AddViewRequestBody("Tasks", "Open", fieldsXml, Nothing, Nothing, Nothing, False) yields
        ''' AddView with children listName, viewName, viewFields and makeViewDefault=false, in that
        ''' order, with query, rowLimit and type absent.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal viewName As String, ByVal viewFields As System.Xml.XmlElement, ByVal query As System.Xml.XmlElement, ByVal rowLimit As System.Xml.XmlElement, ByVal type As String, ByVal makeViewDefault As Boolean)
            MyBase.New
            Me.listName = listName
            Me.viewName = viewName
            Me.viewFields = viewFields
            Me.query = query
            Me.rowLimit = rowLimit
            Me.type = type
            Me.makeViewDefault = makeViewDefault
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class AddViewResponse
        
        ''' <summary>
        ''' Reply counterpart of AddView. With the unwrapped contract, this field is read from an
        ''' AddViewResponse element in the SharePoint namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="AddViewResponse", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.AddViewResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.AddViewResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class AddViewResponseBody
        
        ''' <summary>
        ''' Holds the server's result as raw XML. DataMember IsRequired defaults to False, so a
        ''' reply without an AddViewResult element deserializes with this field left Nothing, and
        ''' callers reading it need to allow for that.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public AddViewResult As System.Xml.XmlElement
        
        ''' <summary>
        ''' Only a one-argument constructor exists, so code cannot write New AddViewResponseBody()
        ''' without a value. Deserialization is unaffected, because DataContractSerializer creates
        ''' instances without running any constructor.
        ''' </summary>
        Public Sub New(ByVal AddViewResult As System.Xml.XmlElement)
            MyBase.New
            Me.AddViewResult = AddViewResult
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class DeleteViewRequest
        
        ''' <summary>
        ''' Sends a DeleteView element as the whole SOAP body. The fields of the delete request come
        ''' from the body type named here.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteView", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.DeleteViewRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.DeleteViewRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class DeleteViewResponse
        
        ''' <summary>
        ''' When a reply is read into this class, its body element is matched against the
        ''' DeleteViewResponse name and the SharePoint namespace given here.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteViewResponse", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.DeleteViewResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.DeleteViewResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class GetViewCollectionResponse
        
        ''' <summary>
        ''' The view collection arrives as one XML element inside GetViewCollectionResponseBody
        ''' rather than as typed objects, so callers walk that XML to reach individual views.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetViewCollectionResponse", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.GetViewCollectionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.GetViewCollectionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class GetViewCollectionResponseBody
        
        ''' <summary>
        ''' EmitDefaultValue false only affects writing. On reading, a missing
        ''' GetViewCollectionResult element leaves this field Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetViewCollectionResult As System.Xml.XmlElement
        
        Public Sub New(ByVal GetViewCollectionResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetViewCollectionResult = GetViewCollectionResult
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class GetViewHtmlRequest
        
        ''' <summary>
        ''' The SOAP body is a single GetViewHtml element whose children come from the two strings
        ''' in GetViewHtmlRequestBody.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetViewHtml", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.GetViewHtmlRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.GetViewHtmlRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class GetViewHtmlRequestBody
        
        ''' <summary>
        ''' Both members are strings that are omitted when Nothing. With both Nothing, the element
        ''' is sent with no children at all.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public viewName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameters follow Order 0 and 1. Both are String, so swapping the list name and the view
        ''' name compiles silently and addresses the wrong objects.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal viewName As String)
            MyBase.New
            Me.listName = listName
            Me.viewName = viewName
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class GetViewHtmlResponse
        
        ''' <summary>
        ''' Body is read from the GetViewHtmlResponse element of the reply.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetViewHtmlResponse", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.GetViewHtmlResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.GetViewHtmlResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class GetViewHtmlResponseBody
        
        ''' <summary>
        ''' The rendered view comes back as an XmlElement rather than a string, so its markup is
        ''' reached through the XML DOM of this element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetViewHtmlResult As System.Xml.XmlElement
        
        Public Sub New(ByVal GetViewHtmlResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetViewHtmlResult = GetViewHtmlResult
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class GetViewRequest
        
        ''' <summary>
        ''' The SOAP body is a single GetView element taken from this field; no wrapper element
        ''' named after the class is added.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetView", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.GetViewRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.GetViewRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class GetViewResponseBody
        
        ''' <summary>
        ''' The GetView result as raw XML. Readers get Nothing when the reply omits the element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetViewResult As System.Xml.XmlElement
        
        Public Sub New(ByVal GetViewResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetViewResult = GetViewResult
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class UpdateViewHtml2Request
        
        ''' <summary>
        ''' The element name here selects UpdateViewHtml2 rather than UpdateViewHtml, even though
        ''' the two request bodies share most of their members.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateViewHtml2", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.UpdateViewHtml2RequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.UpdateViewHtml2RequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class UpdateViewHtml2RequestBody
        
        ''' <summary>
        ''' Members 0 through 13 match UpdateViewHtmlRequestBody name for name and order for order,
        ''' and this class adds only openApplicationExtension at Order 14. Changing a shared member
        ''' in one class but not the other makes the two operations send different shapes.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public viewName As String
        
        ''' <summary>
        ''' Each XmlElement from viewProperties through rowLimit is sent under its own element name
        ''' in exactly this sequence. Any of them left Nothing is omitted from the message.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public viewProperties As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public toolbar As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public viewHeader As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public viewBody As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public viewFooter As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public viewEmpty As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public rowLimitExceeded As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=9)>  _
        Public query As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=10)>  _
        Public viewFields As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=11)>  _
        Public aggregations As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=12)>  _
        Public formats As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=13)>  _
        Public rowLimit As System.Xml.XmlElement
        
        ''' <summary>
        ''' The only String after viewName. It is written last, after rowLimit, and is omitted when
        ''' Nothing, in which case the children sent match those of UpdateViewHtmlRequestBody
        ''' exactly.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=14)>  _
        Public openApplicationExtension As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Takes fifteen positional parameters in Order sequence, twelve of them XmlElement. A call
        ''' that passes fragments out of place still compiles, so named arguments such as
        ''' viewBody:=bodyXml make the mapping explicit.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlElement, ByVal toolbar As System.Xml.XmlElement, ByVal viewHeader As System.Xml.XmlElement, ByVal viewBody As System.Xml.XmlElement, ByVal viewFooter As System.Xml.XmlElement, ByVal viewEmpty As System.Xml.XmlElement, ByVal rowLimitExceeded As System.Xml.XmlElement, ByVal query As System.Xml.XmlElement, ByVal viewFields As System.Xml.XmlElement, ByVal aggregations As System.Xml.XmlElement, ByVal formats As System.Xml.XmlElement, ByVal rowLimit As System.Xml.XmlElement, ByVal openApplicationExtension As String)
            MyBase.New
            Me.listName = listName
            Me.viewName = viewName
            Me.viewProperties = viewProperties
            Me.toolbar = toolbar
            Me.viewHeader = viewHeader
            Me.viewBody = viewBody
            Me.viewFooter = viewFooter
            Me.viewEmpty = viewEmpty
            Me.rowLimitExceeded = rowLimitExceeded
            Me.query = query
            Me.viewFields = viewFields
            Me.aggregations = aggregations
            Me.formats = formats
            Me.rowLimit = rowLimit
            Me.openApplicationExtension = openApplicationExtension
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class UpdateViewHtml2Response
        
        ''' <summary>
        ''' Reply wrapper for UpdateViewHtml2. Its body element name carries the same 2 suffix as
        ''' the request.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateViewHtml2Response", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.UpdateViewHtml2ResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.UpdateViewHtml2ResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class UpdateViewHtml2ResponseBody
        
        ''' <summary>
        ''' The update result as XML. It is Nothing if the server's reply omits the element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public UpdateViewHtml2Result As System.Xml.XmlElement
        
        Public Sub New(ByVal UpdateViewHtml2Result As System.Xml.XmlElement)
            MyBase.New
            Me.UpdateViewHtml2Result = UpdateViewHtml2Result
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Friend Class UpdateViewHtmlRequestBody
        
        ''' <summary>
        ''' Has the same fourteen members, in the same order, as the first fourteen of
        ''' UpdateViewHtml2RequestBody, but without openApplicationExtension. Its data-contract
        ''' namespace places every child element in the SharePoint SOAP namespace.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public listName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public viewName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public viewProperties As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public toolbar As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public viewHeader As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public viewBody As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public viewFooter As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public viewEmpty As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public rowLimitExceeded As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=9)>  _
        Public query As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=10)>  _
        Public viewFields As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=11)>  _
        Public aggregations As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=12)>  _
        Public formats As System.Xml.XmlElement
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=13)>  _
        Public rowLimit As System.Xml.XmlElement
        
        ''' <summary>
        ''' Starts with every member Nothing, so a body sent unchanged has all of its child elements
        ''' omitted.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Takes fourteen positional parameters in Order sequence, twelve of them XmlElement.
        ''' Example: to send only a new query, pass the two names, then Nothing for viewProperties
        ''' through rowLimitExceeded, the query fragment, and Nothing for the last four. Only
        ''' listName, viewName and query are then written.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal viewName As String, ByVal viewProperties As System.Xml.XmlElement, ByVal toolbar As System.Xml.XmlElement, ByVal viewHeader As System.Xml.XmlElement, ByVal viewBody As System.Xml.XmlElement, ByVal viewFooter As System.Xml.XmlElement, ByVal viewEmpty As System.Xml.XmlElement, ByVal rowLimitExceeded As System.Xml.XmlElement, ByVal query As System.Xml.XmlElement, ByVal viewFields As System.Xml.XmlElement, ByVal aggregations As System.Xml.XmlElement, ByVal formats As System.Xml.XmlElement, ByVal rowLimit As System.Xml.XmlElement)
            MyBase.New
            Me.listName = listName
            Me.viewName = viewName
            Me.viewProperties = viewProperties
            Me.toolbar = toolbar
            Me.viewHeader = viewHeader
            Me.viewBody = viewBody
            Me.viewFooter = viewFooter
            Me.viewEmpty = viewEmpty
            Me.rowLimitExceeded = rowLimitExceeded
            Me.query = query
            Me.viewFields = viewFields
            Me.aggregations = aggregations
            Me.formats = formats
            Me.rowLimit = rowLimit
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Partial Friend Class UpdateViewHtmlResponse
        
        ''' <summary>
        ''' Reply wrapper for UpdateViewHtml, the variant without the 2 suffix. Body is read from
        ''' the UpdateViewHtmlResponse element in the SharePoint namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UpdateViewHtmlResponse", Namespace:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As Renlavex.SharePointConnector.WebServiceViews.UpdateViewHtmlResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceViews.UpdateViewHtmlResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
End Namespace
