Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports Renlavex.SharePointConnector.Data

Partial Friend NotInheritable Class CamlBuilder
    Implements IDisposable

    ''' <summary>
    ''' A builder for one statement of a command. returnScalar asks the items service for the
    ''' largest row limit (UseRawQuery).
    ''' </summary>
    Friend Shared Function From(ByVal statement As String, ByVal connection As SharePointConnection2, ByVal parameters As SharePointParameterCollection, ByVal returnScalar As Boolean, ByVal queryBehavior As CommandBehavior) As CamlBuilder
        SiteUrlProvider.SetConnection(connection)
        Return New CamlBuilder(statement, connection, parameters, returnScalar, queryBehavior)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If SelectResult IsNot Nothing Then SelectResult.Dispose()
        If _versionTable IsNot Nothing Then _versionTable.Dispose()
        ResultNodes = Nothing
    End Sub

    ''' <summary>
    ''' The lists of the site, one row each, in the SHOW TABLES layout: an attribute of a list fills
    ''' the column of the same name.
    ''' </summary>
    Private Shared Function GetListCollectionAsDataTable(ByVal connection As SharePointConnection2) As DataTable
        Dim table As DataTable = CreateFieldTable()
        Dim lists As XmlNode = connection.GetListsClient().GetListCollection()
        If lists Is Nothing Then Throw SharepointConnectorException.ExecutionError(My.Resources.WEBSERVICE_ERROR_NORESULT)
        For Each list As XmlNode In lists.ChildNodes
            If list.Attributes Is Nothing Then Continue For
            Dim row As DataRow = table.NewRow()
            For Each column As DataColumn In table.Columns
                Dim value As XmlAttribute = list.Attributes(column.ColumnName)
                If value IsNot Nothing Then
                    row(column) = TypeDescriptor.GetConverter(column.DataType).ConvertFromInvariantString(value.Value)
                End If
            Next
            table.Rows.Add(row)
        Next
        Return table
    End Function

    ''' <summary>
    ''' The field definitions of a list, keyed by lowercased internal and display name, and the list's
    ''' id.
    ''' </summary>
    Private Function LoadFieldMap(ByVal listName As String, ByRef listId As Guid) As Dictionary(Of String, XmlNode)
        Dim fields As New Dictionary(Of String, XmlNode)
        Dim list As XmlNode = _context.GetListsClient().GetList(listName)
        If list Is Nothing Then Throw SharepointConnectorException.CreateError(SharePointConstants.ERR_UPDATELISTITEMS)
        If list.Attributes("ID") IsNot Nothing Then listId = New Guid(list.Attributes("ID").Value)
        For Each field As XmlNode In list.SelectNodes("//*[local-name()='Field']")
            For Each attributeName As String In New String() {SharePointConstants.SCHEMA_ATTR_NAME, "DisplayName"}
                Dim name As XmlAttribute = field.Attributes(attributeName)
                If name IsNot Nothing AndAlso Not fields.ContainsKey(name.Value.ToLower()) Then
                    fields.Add(name.Value.ToLower(), field)
                End If
            Next
        Next
        Return fields
    End Function

    ' Folder paths are joined with slashes.
    Private Shared Function JoinPath(ByVal path As String, ByVal segment As String) As String
        Return path & "/" & segment
    End Function

    ' Item ids read from the first column of a fetched table.
    Private Shared Function RowToId(ByVal row As DataRow) As Integer
        Return CInt(row(0))
    End Function

    Private Shared Function SelectEntry(ByVal pair As KeyValuePair(Of String, AttachmentEntry)) As AttachmentEntry
        Return pair.Value
    End Function

    ' The parts of a compound SELECT: the selects, the final ORDER BY and LIMIT.
    Private Shared Function IsUnionSelectCommand(ByVal request As CommandRequest) As Boolean
        Return request.Type = SqlTokenKind.SELECT OrElse request.Type = SqlTokenKind.UNION OrElse request.Type = SqlTokenKind.UNION_DISTINCT
    End Function

    Private Shared Function IsOrderBySelectCommand(ByVal request As CommandRequest) As Boolean
        Return request.Type = SqlTokenKind.ORDER_BY
    End Function

    Private Shared Function IsLimitSelectCommand(ByVal request As CommandRequest) As Boolean
        Return request.Type = SqlTokenKind.LIMIT
    End Function

    ' The fields of a plan, by where the engine computes or drops them.
    Private Shared Function IsProjectedField(ByVal field As ItemIdentity) As Boolean
        Return field.Kind = SqlTokenKind.EXPRESSION_CLIENT_FUNCTION AndAlso Not field.UsesAggregate
    End Function

    Private Shared Function IsGroupedField(ByVal field As ItemIdentity) As Boolean
        Return field.Kind = SqlTokenKind.EXPRESSION_FUNCTION OrElse (field.Kind = SqlTokenKind.EXPRESSION_CLIENT_FUNCTION AndAlso field.UsesAggregate)
    End Function

    Private Shared Function IsRemovedField(ByVal field As ItemIdentity) As Boolean
        Return Not field.IsOutput
    End Function

    Private Shared Function IsOutputField(ByVal field As ItemIdentity) As Boolean
        Return field.IsOutput
    End Function

    Private Shared Function IsRenamedField(ByVal field As ItemIdentity) As Boolean
        Return field.IsOutput AndAlso Not String.IsNullOrEmpty(field.OutputName) AndAlso field.OutputName <> field.ResolveName()
    End Function

    ' Texts of the EXPLAIN rows.
    Private Shared Function SelectKeyName(ByVal field As ItemIdentity) As String
        Return field.ResolveName()
    End Function

    Private Shared Function FormatKeyName(ByVal name As String) As String
        Return name.ToLower()
    End Function

    Private Shared Function SelectProjectedName(ByVal field As ItemIdentity) As String
        Return field.SourceText.ToLower()
    End Function

    Private Shared Function SelectGroupedName(ByVal field As ItemIdentity) As String
        Return field.SourceText.ToLower()
    End Function

    Private Shared Function SelectGroupingName(ByVal field As ItemIdentity) As String
        Return field.SourceText.ToLower()
    End Function

    Private Shared Function SelectColumnName(ByVal column As DataColumn) As String
        Return column.ColumnName
    End Function

    Private Shared Function JoinKeyNames(ByVal names As String, ByVal name As String) As String
        Return names & ", " & name
    End Function

    Private Shared Function JoinProjectedNames(ByVal names As String, ByVal name As String) As String
        Return names & ", " & name
    End Function

    Private Shared Function JoinGroupedNames(ByVal names As String, ByVal name As String) As String
        Return names & ", " & name
    End Function

    Private Shared Function JoinGroupingNames(ByVal names As String, ByVal name As String) As String
        Return names & ", " & name
    End Function

    Private Shared Function JoinColumnNames(ByVal names As String, ByVal name As String) As String
        Return names & ", " & name
    End Function

    ''' <summary>
    ''' The state of one CALL: the procedure name, and what its download delegates need.
    ''' </summary>
    Private NotInheritable Class RequestContext
        Public Owner As CamlBuilder
        Public CommandName As String

        Public NotInheritable Class DownloadState
            Public Context As RequestContext
            Public FileName As String
            Public ListId As String

            Public Function Download() As Byte()
                Return Context.Owner.DownloadContent(SiteUrlProvider.GetSiteUrl(Context.Owner._context) & "/" & ListId & "/" & FileName, False)
            End Function

            ''' <summary>
            ''' A download of one earlier version, addressed by its version id.
            ''' </summary>
            Public NotInheritable Class ChunkedDownloadState
                Public State As DownloadState
                Public Context As RequestContext
                Public VersionId As Integer

                Public Function Download() As Byte()
                    Return Context.Owner.DownloadContent(SiteUrlProvider.GetSiteUrl(Context.Owner._context) & "/_vti_history/" & VersionId.ToString(CultureInfo.InvariantCulture) & "/" & State.ListId & "/" & State.FileName, False)
                End Function
            End Class
        End Class
    End Class

    ''' <summary>
    ''' An attachment of an item, by address; its content is downloaded when read.
    ''' </summary>
    Private NotInheritable Class AttachmentFile
        Public Owner As CamlBuilder
        Public Url As String

        Public Function Download() As Byte()
            Return Owner.DownloadContent(Url, False)
        End Function
    End Class

    ''' <summary>
    ''' A field name, matched against the keys of the selected columns.
    ''' </summary>
    Private NotInheritable Class LookupKey
        Public FieldName As String

        Public Function Matches(ByVal pair As KeyValuePair(Of String, AttachmentEntry)) As Boolean
            Return String.Compare(pair.Key, FieldName, True, CultureInfo.InvariantCulture) = 0
        End Function
    End Class

    ''' <summary>
    ''' The alias a table reference is read under.
    ''' </summary>
    Private NotInheritable Class AliasScope
        Public CurrentAlias As String

        Public NotInheritable Class AliasState
            Public Scope As AliasScope
            Public TableName As String

            ''' <summary>
            ''' The same list under the same alias is read once.
            ''' </summary>
            Public Function IsSameTable(ByVal table As DocumentInfo) As Boolean
                Return table.Title = TableName AndAlso table.AliasName = Scope.CurrentAlias
            End Function
        End Class
    End Class

End Class
