' Defines the SOAP message shapes for the SharePoint versions operations that list, restore and
' delete file versions. Each message contract is unwrapped with one Body member that supplies the
' top body element: the operation name for requests and the operation name followed by Response
' for replies. The DataContract body classes write their fields in Order, and EmitDefaultValue
' false removes any field left Nothing. A caller builds a request body, wraps it, and after the
' call reads the result from the reply wrapper's Body.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Xml


Namespace WebServiceVersions
    
    ''' <summary>
    ''' Request wrapper for DeleteAllVersions. Name sets the top body element, and Namespace must be
    ''' the SharePoint SOAP namespace for the element to match the operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class DeleteAllVersionsRequest
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="DeleteAllVersions", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As DeleteAllVersionsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As DeleteAllVersionsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Single-field body naming the file the request targets. If fileName is Nothing its element is
    ''' omitted and the request body is empty; an empty string is still sent, because only Nothing
    ''' counts as the default.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteAllVersionsRequestBody
        
        <Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public fileName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal fileName As String)
            MyBase.New
            Me.fileName = fileName
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for DeleteAllVersions; the reply's top body element must be
    ''' DeleteAllVersionsResponse in the same namespace to bind to Body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class DeleteAllVersionsResponse
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="DeleteAllVersionsResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As DeleteAllVersionsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As DeleteAllVersionsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply body holding the service's result as raw XML. Only a parameterized constructor is
    ''' defined; DataContractSerializer builds instances without running constructors, so reading a
    ''' reply does not use it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteAllVersionsResponseBody
        
        <Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public DeleteAllVersionsResult As System.Xml.XmlElement
        
        Public Sub New(ByVal DeleteAllVersionsResult As System.Xml.XmlElement)
            MyBase.New
            Me.DeleteAllVersionsResult = DeleteAllVersionsResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for DeleteVersion; its top body element is DeleteVersion in the SharePoint
    ''' SOAP namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class DeleteVersionRequest
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="DeleteVersion", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As DeleteVersionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As DeleteVersionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for DeleteVersion; after the call the result is read from Body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class DeleteVersionResponse
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="DeleteVersionResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As DeleteVersionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As DeleteVersionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Same shape as DeleteAllVersionsResponseBody: one XML result field at Order 0, filled by the
    ''' serializer without calling the constructor.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteVersionResponseBody
        
        <Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public DeleteVersionResult As System.Xml.XmlElement
        
        Public Sub New(ByVal DeleteVersionResult As System.Xml.XmlElement)
            MyBase.New
            Me.DeleteVersionResult = DeleteVersionResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for GetVersions; the unwrapped contract puts the GetVersions element
    ''' directly in the SOAP body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetVersionsRequest
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="GetVersions", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As GetVersionsRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As GetVersionsRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Body with one fileName field at Order 0, dropped from the message when it is Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetVersionsRequestBody
        
        <Runtime.Serialization.DataMemberAttribute(Order:=0, EmitDefaultValue:=false)>  _
        Public fileName As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal fileName As String)
            MyBase.New
            Me.fileName = fileName
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for GetVersions; the service's answer arrives inside Body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class GetVersionsResponse
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="GetVersionsResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As GetVersionsResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As GetVersionsResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for RestoreVersion; Name and Namespace define the top body element sent to
    ''' the service.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class RestoreVersionRequest
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="RestoreVersion", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As RestoreVersionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As RestoreVersionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for RestoreVersion; Name must stay RestoreVersionResponse in the SharePoint
    ''' namespace so the reply binds to Body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Friend Class RestoreVersionResponse
        
        <ServiceModel.MessageBodyMemberAttribute(Name:="RestoreVersionResponse", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0)>  _
        Public Body As RestoreVersionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As RestoreVersionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
End Namespace
