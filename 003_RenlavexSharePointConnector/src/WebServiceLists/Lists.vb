Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Xml

Namespace WebServiceLists

    ''' <summary>
    ''' IsWrapped:=False makes Body itself the SOAP body element. Its name, namespace and order must
    ''' match the service's message, or the response will not bind.
    ''' </summary>
    <GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    <MessageContractAttribute(IsWrapped:=False)> _
    <EditorBrowsableAttribute(EditorBrowsableState.Advanced)> _
    <DebuggerStepThroughAttribute()> _
    Friend Class AddAttachmentResponse

        ''' <summary>
        ''' The element name and namespace select which body element fills this member.
        ''' </summary>
        <MessageBodyMemberAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="AddAttachmentResponse")> _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.AddAttachmentResponseBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.AddAttachmentResponseBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    ''' <summary>
    ''' Request side of the AddDiscussionBoardItem exchange. Its body element carries the bare
    ''' operation name, while the matching response below uses the name with a Response suffix.
    ''' </summary>
    <GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    <MessageContractAttribute(IsWrapped:=False)> _
    <EditorBrowsableAttribute(EditorBrowsableState.Advanced)> _
    <DebuggerStepThroughAttribute()> _
    Friend Class AddDiscussionBoardItemRequest

        ''' <summary>
        ''' With Order:=0 and no other body member, this element is the whole content of the SOAP
        ''' body.
        ''' </summary>
        <MessageBodyMemberAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="AddDiscussionBoardItem")> _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.AddDiscussionBoardItemRequestBody

        ''' <summary>
        ''' Leaves Body as Nothing, so a caller using this constructor has to assign Body before the
        ''' request carries any operation element.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Assigns the given body without checks, so passing Nothing gives the same result as the
        ''' parameterless constructor.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.AddDiscussionBoardItemRequestBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    ''' <summary>
    ''' Pairs with AddDiscussionBoardItemRequest. The reply is bound into Body, whose single result
    ''' is raw XML that the caller has to read itself.
    ''' </summary>
    <GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    <MessageContractAttribute(IsWrapped:=False)> _
    <EditorBrowsableAttribute(EditorBrowsableState.Advanced)> _
    <DebuggerStepThroughAttribute()> _
    Friend Class AddDiscussionBoardItemResponse

        ''' <summary>
        ''' The name here has the Response suffix. A reply element named differently would leave
        ''' Body as Nothing rather than raise an error at this level.
        ''' </summary>
        <MessageBodyMemberAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="AddDiscussionBoardItemResponse")> _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.AddDiscussionBoardItemResponseBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.AddDiscussionBoardItemResponseBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    ''' <summary>
    ''' DataContract serialization does not run the constructors. Members are filled directly in
    ''' Order sequence.
    ''' </summary>
    <DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    <GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    <EditorBrowsableAttribute(EditorBrowsableState.Advanced)> _
    <DebuggerStepThroughAttribute()> _
    Friend Class AddDiscussionBoardItemResponseBody

        ''' <summary>
        ''' EmitDefaultValue:=False omits a Nothing result instead of sending an empty element.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public AddDiscussionBoardItemResult As System.Xml.XmlElement

        ''' <summary>
        ''' The result stays Nothing, so serializing this instance writes an empty
        ''' AddDiscussionBoardItemResponse element with no child.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Takes the returned XML as one XmlElement, so its inner structure is not checked here.
        ''' </summary>
        Public Sub New(ByVal AddDiscussionBoardItemResult As System.Xml.XmlElement)
            MyBase.New()
            Me.AddDiscussionBoardItemResult = AddDiscussionBoardItemResult
        End Sub
    End Class

    ''' <summary>
    ''' Request for AddListFromFeature. The whole call is described by the four fields of
    ''' AddListFromFeatureRequestBody, which this class places as the single body element.
    ''' </summary>
    <GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    <MessageContractAttribute(IsWrapped:=False)> _
    <EditorBrowsableAttribute(EditorBrowsableState.Advanced)> _
    <DebuggerStepThroughAttribute()> _
    Friend Class AddListFromFeatureRequest

        <MessageBodyMemberAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="AddListFromFeature")> _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.AddListFromFeatureRequestBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.AddListFromFeatureRequestBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    ''' <summary>
    ''' The data contract namespace matches the message body namespace, so the four child elements
    ''' are written in the same namespace as their AddListFromFeature parent.
    ''' </summary>
    <GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    <DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    <EditorBrowsableAttribute(EditorBrowsableState.Advanced)> _
    <DebuggerStepThroughAttribute()> _
    Friend Class AddListFromFeatureRequestBody

        ''' <summary>
        ''' Nothing values for listName and description are left out of the request.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public listName As String

        ''' <summary>
        ''' Only Nothing is dropped. An empty string is not the default value for String, so it is
        ''' still written as an empty description element.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
        Public description As String

        ''' <summary>
        ''' featureID has no EmitDefaultValue:=False, so it is always sent, even as Guid.Empty.
        ''' </summary>
        <DataMemberAttribute(Order:=2)> _
        Public featureID As System.Guid

        ''' <summary>
        ''' templateID is always sent, even when 0. Order fixes the element sequence as listName,
        ''' description, featureID, templateID.
        ''' </summary>
        <DataMemberAttribute(Order:=3)> _
        Public templateID As Integer

        ''' <summary>
        ''' All four members keep their defaults: the two strings are Nothing and so omitted, while
        ''' featureID (Guid.Empty) and templateID (0) are still sent.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Example: New("Tasks", Nothing, g, 100) produces listName Tasks, no description element,
        ''' featureID g and templateID 100, in that order.
        ''' </summary>
        Public Sub New(ByVal listName As String, ByVal description As String, ByVal featureID As System.Guid, ByVal templateID As Integer)
            MyBase.New()
            Me.listName = listName
            Me.description = description
            Me.featureID = featureID
            Me.templateID = templateID
        End Sub
    End Class

    ''' <summary>
    ''' Response wrapper for AddListFromFeature, shaped like the other response wrappers in this
    ''' namespace: one unwrapped body member holding a data contract body.
    ''' </summary>
    <GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    <MessageContractAttribute(IsWrapped:=False)> _
    <EditorBrowsableAttribute(EditorBrowsableState.Advanced)> _
    <DebuggerStepThroughAttribute()> _
    Friend Class AddListFromFeatureResponse

        ''' <summary>
        ''' The Response-suffixed element name is what selects AddListFromFeatureResponseBody when
        ''' the reply is read.
        ''' </summary>
        <MessageBodyMemberAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", Order:=0, Name:="AddListFromFeatureResponse")> _
        Public Body As Renlavex.SharePointConnector.WebServiceLists.AddListFromFeatureResponseBody

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Used when building a response object directly. The passed body is stored as is,
        ''' including Nothing.
        ''' </summary>
        Public Sub New(ByVal Body As Renlavex.SharePointConnector.WebServiceLists.AddListFromFeatureResponseBody)
            MyBase.New()
            Me.Body = Body
        End Sub
    End Class

    ''' <summary>
    ''' The element name and namespace must match the service's response, or
    ''' AddListFromFeatureResult stays Nothing.
    ''' </summary>
    <DataContractAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    <GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    <DebuggerStepThroughAttribute()> _
    <EditorBrowsableAttribute(EditorBrowsableState.Advanced)> _
    Friend Class AddListFromFeatureResponseBody

        ''' <summary>
        ''' The only member, at Order 0. The service's result arrives as an untyped XmlElement, so
        ''' any fields inside it have to be read by the caller with XML APIs.
        ''' </summary>
        <DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public AddListFromFeatureResult As System.Xml.XmlElement

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Sets the result directly. Passing Nothing gives the same state as the parameterless
        ''' constructor, and the element is then omitted on serialization.
        ''' </summary>
        Public Sub New(ByVal AddListFromFeatureResult As System.Xml.XmlElement)
            MyBase.New()
            Me.AddListFromFeatureResult = AddListFromFeatureResult
        End Sub
    End Class

End Namespace
