''' <summary>
''' Names, namespaces and messages the document, version and list-definition commands use.
''' </summary>
Friend NotInheritable Class SharePointConstants

    ' List template names CreateList accepts; it lowercases the name it is given.
    Public Const CAML_ADDLIST_ANNOUNCEMENTS As String = "announcements"
    ''' <summary>
    ''' The values are all lowercase, as they must be to equal a name CreateList has lowercased; a
    ''' value with a capital letter could never match.
    ''' </summary>
    Public Const CAML_ADDLIST_CONTACTS As String = "contacts"
    Public Const CAML_ADDLIST_CUSTOMLIST As String = "customlist"
    Public Const CAML_ADDLIST_CUSTOMGRID As String = "customgrid"
    Public Const CAML_ADDLIST_DATASOURCES As String = "datasources"
    Public Const CAML_ADDLIST_DISCUSSIONBOARD As String = "discussionboard"
    Public Const CAML_ADDLIST_DOCUMENTLIBRARY As String = "documentlibrary"
    Public Const CAML_ADDLIST_CALENDAR As String = "calendar"
    Public Const CAML_ADDLIST_ELECTRONICFORMLIBRARY As String = "electronicformlibrary"
    Public Const CAML_ADDLIST_ISSUETRACKING As String = "issuetracking"
    Public Const CAML_ADDLIST_LINKS As String = "links"
    Public Const CAML_ADDLIST_PICTURELIBRARY As String = "picturelibrary"
    Public Const CAML_ADDLIST_SURVEY As String = "survey"
    Public Const CAML_ADDLIST_TASKS As String = "tasks"

    ' The versions service: one element per version and its attributes.
    Public Const COPY_NODE_HISTORY As String = "result"
    ''' <summary>
    ''' Constant names and attribute values differ: VERSIONID reads url and MODIFIEDLUD reads
    ''' created. XML attribute names match case-sensitively, so createdBy needs its capital B.
    ''' </summary>
    Public Const COPY_ATTR_VERSIONLABEL As String = "version"
    Public Const COPY_ATTR_VERSIONID As String = "url"
    Public Const COPY_ATTR_MODIFIEDLUD As String = "created"
    Public Const COPY_ATTR_VERSIONSIZE As String = "size"
    Public Const COPY_ATTR_MODIFIEDBY As String = "createdBy"
    Public Const COPY_ATTR_COMMENTS As String = "comments"

    ' The table of versions a command returns.
    Public Const TABLE_VERSIONS As String = "Versions"
    Public Const FIELD_VERSIONLABEL As String = "VersionLabel"
    Public Const FIELD_ID As String = "ID"
    Public Const FIELD_LAST_MODIFIED As String = "LastModified"
    Public Const FIELD_SIZE As String = "Size"
    Public Const FIELD_MODIFIED_BY As String = "ModifiedBy"
    Public Const FIELD_COMMENTS As String = "Comments"
    ''' <summary>
    ''' Unlike the column names above, this is a type name.
    ''' </summary>
    Public Const FIELD_TYPE_DATETIME As String = "DateTime"

    ' Batch results.
    Public Const PREFIX_Z As String = "z"
    ''' <summary>
    ''' Each prefix is paired with the namespace on the line after it.
    ''' </summary>
    Public Const NAMESPACE_Z As String = "#RowsetSchema"
    Public Const PREFIX_RS As String = "rs"
    Public Const NAMESPACE_RS As String = "urn:schemas-microsoft-com:rowset"
    ''' <summary>
    ''' The rs prefix in these paths resolves only after it is mapped to NAMESPACE_RS in the
    ''' namespace manager the query uses.
    ''' </summary>
    Public Const XPATH_RESULT_ERRORS_CODE As String = "/rs:Result/rs:Errors/rs:Error/@Code"
    Public Const XPATH_RESULT_ERRORS_TEXT As String = "/rs:Result/rs:Errors/rs:Error/@ErrorText"

    ' Field definition attributes.
    Public Const SCHEMA_ATTR_NAME As String = "Name"
    ''' <summary>
    ''' These are XML attribute names, so their case must match the field definition exactly.
    ''' </summary>
    Public Const SCHEMA_ATTR_READONLY As String = "ReadOnly"
    Public Const SCHEMA_ATTR_HIDDEN As String = "Hidden"
    Public Const SCHEMA_ATTR_SHOWINEDITFORM As String = "ShowInEditForm"

    Public Const ERR_UPDATELISTITEMS As String = "The lists service returned no result."
    ''' <summary>
    ''' It takes a code and then a text, so String.Format with 5 and "Bad value" gives "The lists
    ''' service reported error 5: Bad value".
    ''' </summary>
    Public Const ERR_BATCH_CODE As String = "The lists service reported error {0}: {1}"
    ''' <summary>
    ''' Both HTTP messages use {0} and {1}, so formatting either with only one argument throws a
    ''' FormatException.
    ''' </summary>
    Public Const ERR_HTTP_STATUS_CODE As String = "The request failed ({0}): {1}"
    Public Const ERR_HTTP_CODE As String = "The server answered {0} {1}."
    Public Const ERR_FILE_NOT_FOUND As String = "The file was not found."
    Public Const ERR_CONFLICT As String = "The file could not be written: its folder does not exist or it is locked."
    Public Const ERR_NOTEXISTS As String = "The file no longer exists."
    ''' <summary>
    ''' In these three messages, {0} is filled with the name being reported, and so is the {0} in
    ''' ERR_INVALID_LISTTYPE.
    ''' </summary>
    Public Const ERR_READONLY As String = "The field {0} is read-only."
    Public Const ERR_HIDDEN As String = "The field {0} is hidden."
    Public Const ERR_FIELD_WITH_NO_SHOW As String = "The field {0} has no ShowInEditForm setting."
    Public Const ERR_INVALID_LISTTYPE As String = "{0} is not a list type."

End Class
