Namespace WebServiceVersions
    
    ''' <summary>
    ''' Reply body for GetVersions. The result arrives as a raw XmlElement, and nothing here parses
    ''' it, so the caller must read the version data itself.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class GetVersionsResponseBody
        
        ''' <summary>
        ''' The field name is the element name on the wire. Because the member is not marked
        ''' required, a reply without this element leaves the field Nothing instead of failing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetVersionsResult As System.Xml.XmlElement
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The argument is stored as given, Nothing included, with no check.
        ''' </summary>
        Public Sub New(ByVal GetVersionsResult As System.Xml.XmlElement)
            MyBase.New
            Me.GetVersionsResult = GetVersionsResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for RestoreVersion. fileName is written first (Order 0), then fileVersion
    ''' (Order 1), so changing either Order value changes the element sequence the server receives.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class RestoreVersionRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public fileName As String
        
        ''' <summary>
        ''' The version is sent as a string, exactly as passed. If it is Nothing, the element is
        ''' left out of the message.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public fileVersion As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal fileName As String, ByVal fileVersion As String)
            MyBase.New
            Me.fileName = fileName
            Me.fileVersion = fileVersion
        End Sub
    End Class
    
    ''' <summary>
    ''' Has the same two members and order as RestoreVersionRequestBody but is a separate type, so
    ''' edits to one do not carry over to the other.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Friend Class DeleteVersionRequestBody
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public fileName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public fileVersion As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Neither argument is validated before it is serialized.
        ''' </summary>
        Public Sub New(ByVal fileName As String, ByVal fileVersion As String)
            MyBase.New
            Me.fileName = fileName
            Me.fileVersion = fileVersion
        End Sub
    End Class
    
End Namespace
