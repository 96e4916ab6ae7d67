Namespace Core
''' <summary>
''' Messages, connection-string keywords and schema names of SharePointConnection. Keywords are
''' lower case because the parser lower-cases each key before it compares; schema collection names
''' are upper case because GetSchema upper-cases the name it is given.
''' </summary>
Friend Module ConnectionConstants

    ''' <summary>
    ''' Messages with no placeholder are used as they stand. Those holding {0} are composite format
    ''' strings and need one argument. For example, String.Format(errors_E_CONNINITCLOSED, "Closed")
    ''' yields "A transaction needs an open connection; the connection is Closed."
    ''' </summary>
    Public Const errors_E_CONNSTRINGREQ As String = "A connection string is required."
    Public Const errors_E_CONNNOTOPEN As String = "The connection is not open."
    Public Const errors_E_CONNECTIONCLOSED As String = "The connection is closed."
    ''' <summary>
    ''' The argument fills the end of the sentence, so it should read as a state word; the message
    ''' adds no punctuation after {0} besides the final period.
    ''' </summary>
    Public Const errors_E_CONNINITCLOSED As String = "A transaction needs an open connection; the connection is {0}."
    Public Const errors_E_INVALIDOP_CONNSET As String = "The connection string cannot be changed while the connection is {0}."
    ''' <summary>
    ''' The message already wraps {0} in single quotes, so the caller passes the bare keyword;
    ''' quoting it again would show doubled quotes.
    ''' </summary>
    Public Const errors_E_CONNECTIONSTRINGOPTIONISINVALID As String = "The connection string keyword '{0}' is not supported."
    ''' <summary>
    ''' This is the one message here about an empty value rather than a malformed one: it concerns a
    ''' server name that is present but blank.
    ''' </summary>
    Public Const errors_E_CONNINITNOSERVERNAME As String = "The server name must not be blank."
    ''' <summary>
    ''' It names the same six methods that UserAuthenticationMethod_Regex allows, in the same order.
    ''' Adding or removing a method means changing both this text and the pattern, or the message
    ''' will no longer describe what is accepted.
    ''' </summary>
    Public Const errors_E_INVALIDAUTHMETHOD As String = "The authentication type must be AD, Anonymous, NTLM, Basic, FBA or Claims."
    ''' <summary>
    ''' A single message serves every true/false keyword, such as usessl, uselocking or
    ''' cacheresultsets, so it does not say which keyword held the bad value.
    ''' </summary>
    Public Const errors_E_INVALIDBOOLVALUE As String = "A switch in the connection string must be true or false."
    ''' <summary>
    ''' Like the Boolean message, it is shared by all numeric keywords and names none of them. It
    ''' covers text that is not an integer at all; values below a bound get the TOOSMALL messages
    ''' instead.
    ''' </summary>
    Public Const errors_E_INVALIDINTVALUE As String = "A number in the connection string is not a valid integer."
    Public Const errors_E_INVALIDRECMODE As String = "The recursive mode must be FilesOnly, Recursive or RecursiveAll."
    ''' <summary>
    ''' Each TOOSMALL message names its option in mixed case and states an inclusive floor ("at
    ''' least"). The matching keyword below is the same name lower-cased, as with ConnectionTimeOut
    ''' and connectiontimeout. The number written in the text must be kept equal to the bound the
    ''' value is checked against, since nothing ties the two together.
    ''' </summary>
    Public Const errors_E_TIMEOUTTOOSMALL As String = "ConnectionTimeOut must be a number of at least 4096."
    Public Const errors_E_MAXBYTESTOOSMALL As String = "MaxCachedBytes must be a number of at least 65536."
    Public Const errors_E_READSIZETOOSMALL As String = "ReadBlockSize must be a number of at least 16384."
    Public Const errors_E_MAXSIZETOOSMALL As String = "MaxFragmentSize must be a number of at least 32."
    Public Const errors_E_CACHESIZETOOSMALL As String = "MaxCacheSize must be a number of at least 16384."
    Public Const errors_E_FAILRETRYTOOSMALL As String = "FailureRetries must be a number of at least 8192."
    ''' <summary>
    ''' "Positive" excludes zero here, while the MaxCachedDocs message allows zero, so the two
    ''' floors differ by one.
    ''' </summary>
    Public Const errors_E_FAILINTTOOSMALL As String = "FailureRetryInterval must be a positive number of seconds."
    ''' <summary>
    ''' Zero is inside the allowed range, so a value of 0 passes and only negative numbers draw this
    ''' message.
    ''' </summary>
    Public Const errors_E_MAXCACHEDDOCSTOOSMALL As String = "MaxCachedDocs must be zero or more."
    ''' <summary>
    ''' The floor is one lower than MaxCachedDocs: -1 is accepted here, while -2 and below are not.
    ''' </summary>
    Public Const errors_E_MAXCACHEDDOCSINALL As String = "MaxCachedDBDocs must be -1 or more."

    ''' <summary>
    ''' Both server and serverurl are listed, and each is its own key. Since they are compared as
    ''' separate strings, either spelling must be handled wherever keys are matched.
    ''' </summary>
    Public Const ConnectionStringKeyword_Server As String = "server"
    Public Const ConnectionStringKeyword_ServerUrl As String = "serverurl"
    Public Const ConnectionStringKeyword_Database As String = "database"
    Public Const ConnectionStringKeyword_Domain As String = "domain"
    Public Const ConnectionStringKeyword_UserName As String = "username"
    Public Const ConnectionStringKeyword_Password As String = "password"
    Public Const ConnectionStringKeyword_AuthenticationType As String = "authenticationtype"
    Public Const ConnectionStringKeyword_UseIntegrated As String = "useintegrated"
    Public Const ConnectionStringKeyword_UseSSL As String = "usessl"
    Public Const ConnectionStringKeyword_UseProxyAuthentication As String = "useproxyauthentication"
    ''' <summary>
    ''' Only the lowered spelling can ever match a key. A constant with any capital letter, such as
    ''' "ConnectionTimeOut", would never equal a lowered key.
    ''' </summary>
    Public Const ConnectionStringKeyword_ConnectionTimeOut As String = "connectiontimeout"
    Public Const ConnectionStringKeyword_MaxCachedBytes As String = "maxcachedbytes"
    Public Const ConnectionStringKeyword_ReadBlockSize As String = "readblocksize"
    Public Const ConnectionStringKeyword_MaxFragmentSize As String = "maxfragmentsize"
    Public Const ConnectionStringKeyword_MaxCacheSize As String = "maxcachesize"
    Public Const ConnectionStringKeyword_FailureRetries As String = "failureretries"
    Public Const ConnectionStringKeyword_FailureRetryInterval As String = "failureretryinterval"
    ''' <summary>
    ''' The value is given by the recursive-mode message: FilesOnly, Recursive or RecursiveAll.
    ''' </summary>
    Public Const ConnectionStringKeyword_RecursiveMode As String = "recursivemode"
    Public Const ConnectionStringKeyword_IsSecureServer As String = "issecureserver"
    Public Const ConnectionStringKeyword_HostHeaderUsage As String = "hostheaderusage"
    Public Const ConnectionStringKeyword_MaxCachedDocs As String = "maxcacheddocs"
    Public Const ConnectionStringKeyword_MaxCachedDBDocs As String = "maxcacheddbdocs"
    Public Const ConnectionStringKeyword_MigrateFromDB As String = "migratefromdb"
    Public Const ConnectionStringKeyword_ConvertForNativeOperations As String = "convertfornativeoperations"
    Public Const ConnectionStringKeyword_UseNetworkCredentials As String = "usenetworkcredentials"
    Public Const ConnectionStringKeyword_UseLocking As String = "uselocking"
    Public Const ConnectionStringKeyword_CacheResultSets As String = "cacheresultsets"
    Public Const ConnectionStringKeyword_CacheBlankFieldValues As String = "cacheblankfieldvalues"

    ''' <summary>
    ''' The text equals one alternative of UserAuthenticationMethod_Regex, so any value equal to
    ''' this constant also passes the method pattern.
    ''' </summary>
    Public Const UserAuthenticationMethod_Anonymous As String = "anonymous"
    ''' <summary>
    ''' The ^ and $ anchors make the pattern match only the whole value. "ntlm" matches, but " ntlm"
    ''' or "ntlmv2" do not. The alternatives are all lower-case letters, so "NTLM" matches only if
    ''' the value is lowered first or the regex runs case-insensitive.
    ''' </summary>
    Public Const UserAuthenticationMethod_Regex As String = "^(ad|anonymous|ntlm|basic|fba|claims)$"

    Public Const ConnectionSchema_Collections As String = "COLLECTIONS"
    Public Const ConnectionSchema_MetaDataCollections As String = "METADATACOLLECTIONS"
    ''' <summary>
    ''' This is the mixed-case spelling of ConnectionSchema_Collections. Comparisons against the
    ''' upper-cased name GetSchema works with have to use the upper-case constant, not this one.
    ''' </summary>
    Public Const ConnectionSchemaKeywords_Collections As String = "Collections"
    ''' <summary>
    ''' The text is the single word "Read", with a leading capital.
    ''' </summary>
    Public Const ConnectionSchemaPrivilege As String = "Read"

    ' The Collections table holds one row per type a converter describes; each converter's SetDSInfo
    ' writes these columns under the FieldNameMetaData*, DataColumns or DbMetaDataColumnNames names,
    ' which name the same columns in the same order.
    Public Const ConnectionSchemaColumn_Name As String = DbMetaDataColumnNames.TypeName
    ''' <summary>
    ''' These names take their text from DbMetaDataColumnNames, not from their own wording. For
    ''' example, ConnectionSchemaColumn_NumberOfRestrictions resolves to "ProviderDbType". Renaming
    ''' a value in DbMetaDataColumnNames therefore renames the column under every alias below.
    ''' </summary>
    Public Const ConnectionSchemaColumn_NumberOfRestrictions As String = DbMetaDataColumnNames.ProviderDbType
    Public Const ConnectionSchemaColumn_NumberOfIdentifierParts As String = DbMetaDataColumnNames.ColumnSize
    Public Const ConnectionSchemaColumn_MSName As String = DbMetaDataColumnNames.CreateFormat
    Public Const ConnectionSchemaColumn_TypeName As String = DbMetaDataColumnNames.CreateParameters
    Public Const ConnectionSchemaColumn_CanCreateBatch As String = DbMetaDataColumnNames.DataType
    ''' <summary>
    ''' ConnectionSchemaColumn_ClearAllBookmarks resolves to the text "IsAutoIncrementable", the
    ''' seventh of the 23 columns.
    ''' </summary>
    Public Const ConnectionSchemaColumn_ClearAllBookmarks As String = DbMetaDataColumnNames.IsAutoIncrementable
    Public Const ConnectionSchemaColumn_CloneSupportsCommand As String = DbMetaDataColumnNames.IsBestMatch
    Public Const ConnectionSchemaColumn_CloneSupportsDataReader As String = DbMetaDataColumnNames.IsCaseSensitive
    Public Const ConnectionSchemaColumn_CloneSupportsRowSet As String = DbMetaDataColumnNames.IsFixedLength
    Public Const ConnectionSchemaColumn_GroupBookmarks As String = DbMetaDataColumnNames.IsFixedPrecisionScale
    Public Const ConnectionSchemaColumn_HoldRowsAcrossClear As String = DbMetaDataColumnNames.IsLong
    ''' <summary>
    ''' Here ConnectionSchemaColumn_HoldRowsAcrossCommit is the column whose text is "IsNullable",
    ''' the 13th in the order.
    ''' </summary>
    Public Const ConnectionSchemaColumn_HoldRowsAcrossCommit As String = DbMetaDataColumnNames.IsNullable
    Public Const ConnectionSchemaColumn_LitIntBookmarks As String = DbMetaDataColumnNames.IsSearchable
    Public Const ConnectionSchemaColumn_LitStrBookmarks As String = DbMetaDataColumnNames.IsSearchableWithLike
    Public Const ConnectionSchemaColumn_OtherClearRevertsPending As String = DbMetaDataColumnNames.IsUnsigned
    Public Const ConnectionSchemaColumn_MinimumBulkOperationSize As String = DbMetaDataColumnNames.MaximumScale
    Public Const ConnectionSchemaColumn_MaximumBulkOperationSize As String = DbMetaDataColumnNames.MinimumScale
    Public Const ConnectionSchemaColumn_CanUpdateAsynchronously As String = DbMetaDataColumnNames.IsConcurrencyType
    Public Const ConnectionSchemaColumn_CanDeleteAsynchronously As String = DbMetaDataColumnNames.IsLiteralSupported
    Public Const ConnectionSchemaColumn_OptionMask As String = DbMetaDataColumnNames.LiteralPrefix
    Public Const ConnectionSchemaColumn_OptionRange As String = DbMetaDataColumnNames.LiteralSuffix
    ''' <summary>
    ''' NativeDataType is the 23rd and last column. FieldNames and DataColumns each also end on this
    ''' column, so all three lists line up position for position.
    ''' </summary>
    Public Const ConnectionSchemaColumn_DescriptionID As String = DbMetaDataColumnNames.NativeDataType

    ' Columns of the MetaDataCollections table, filled from SCOLConfig.SchemaInfo.
    Public Const ConnectionSchemaColumn_CollectionName As String = "CollectionName"
    ''' <summary>
    ''' The Resources__ part is only in the constant's name; the column text is plain "Name". That
    ''' is the same text as GeneralColumns.Name.
    ''' </summary>
    Public Const ConnectionSchemaColumn_Resources__Name As String = "Name"
    Public Const ConnectionSchemaColumn_Resources__Privilege As String = "Privilege"
    Public Const ConnectionSchemaColumn_Resources__DisplayName As String = "DisplayName"
    Public Const ConnectionSchemaColumn_Resources__Description As String = "Description"
    Public Const ConnectionSchemaColumn_Resources__Direction As String = "Direction"
    Public Const ConnectionSchemaColumn_Resources__SupportMode As String = "SupportMode"
    Public Const ConnectionSchemaColumn_Resources__DefaultValue As String = "DefaultValue"
    Public Const ConnectionSchemaColumn_Resources__LegalValues As String = "LegalValues"
    Public Const ConnectionSchemaColumn_Resources__Normalization As String = "Normalization"
    Public Const ConnectionSchemaColumn_Resources__Restriction As String = "Restriction"
    Public Const ConnectionSchemaColumn_Resources__Metrics As String = "Metrics"
    ''' <summary>
    ''' Although its name lacks Resources__, this is a column of the same MetaDataCollections group,
    ''' and its text is the name itself.
    ''' </summary>
    Public Const ConnectionSchemaColumn_SupportedRequestAssertions As String = "SupportedRequestAssertions"
    Public Const ConnectionSchemaColumn_Resources__ReleaseDate As String = "ReleaseDate"
    Public Const ConnectionSchemaColumn_Resources__RemovalDate As String = "RemovalDate"
    Public Const ConnectionSchemaColumn_Resources__MessageSource As String = "MessageSource"
    Public Const ConnectionSchemaColumn_Resources__SortOrder As String = "SortOrder"
    Public Const ConnectionSchemaColumn_Resources__SortDirection As String = "SortDirection"
    Public Const ConnectionSchemaColumn_Resources__AssociatedCollection As String = "AssociatedCollection"

    ' Type names whose converters describe themselves in the Collections table.
    Public Const ApplicationName As String = "ApplicationName"
    ''' <summary>
    ''' Each value spells its own identifier, so a type name found in the table can be matched back
    ''' to the constant with no mapping.
    ''' </summary>
    Public Const ApplicationVersion As String = "ApplicationVersion"
    Public Const ApplicationVersionName As String = "ApplicationVersionName"
    Public Const ApplicationOrganization As String = "ApplicationOrganization"
    Public Const ApplicationBuild As String = "ApplicationBuild"
    Public Const ApplicationRevision As String = "ApplicationRevision"
    Public Const ApplicationComments As String = "ApplicationComments"
    Public Const MaxChunkSize As String = "MaxChunkSize"
    Public Const MaxStatementLength As String = "MaxStatementLength"
    Public Const MaxRecursionLevel As String = "MaxRecursionLevel"
    Public Const RecursionMode As String = "RecursionMode"
    Public Const AllowExistingReader As String = "AllowExistingReader"
    Public Const NamedParameters As String = "NamedParameters"

End Module
End Namespace

''' <summary>
''' Field names and CAML values of the converters, and the Collections columns under the names their
''' SetDSInfo writes.
''' </summary>
Friend Module FieldNames

    ''' <summary>A lookup value reads "&lt;id&gt;;#&lt;name&gt;".</summary>
    Public Const SharePointKeySeparator As String = ";#"
    ''' <summary>
    ''' This is the function-call spelling, with parentheses and upper case, and it must be matched
    ''' as this exact text.
    ''' </summary>
    Public Const FunctionNameUserId As String = "USERID()"
    ''' <summary>
    ''' This is written as a self-closing XML element, so it can be placed directly into CAML
    ''' markup.
    ''' </summary>
    Public Const CamlFieldUserId As String = "<UserID />"
    ''' <summary>
    ''' Despite the field-name prefix, the text is "Integer", a type word, not a SharePoint internal
    ''' field name.
    ''' </summary>
    Public Const FieldNameMetaDataLookupID As String = "Integer"
    Public Const FieldNameUser As String = "User"
    Public Const FieldNameUserId As String = "UserId"
    ''' <summary>
    ''' It is defined through FieldNameUserId, so both are "UserId" and changing one changes the
    ''' other.
    ''' </summary>
    Public Const FieldNamePrimaryUserId As String = FieldNameUserId
    Public Const FieldNameMetaDataLastEditor As String = "Editor"
    ''' <summary>
    ''' The internal name and the display name of the title field share the text "Title", so one
    ''' comparison matches either.
    ''' </summary>
    Public Const FieldNameTitle As String = "Title"
    Public Const FieldTitleDisplayName As String = "Title"
    ''' <summary>
    ''' FileLeafRef and BaseName are separate constants; code that needs one of them must not assume
    ''' the other has the same text.
    ''' </summary>
    Public Const FieldNameMetaDataName As String = "FileLeafRef"
    Public Const FieldNameMetaDataBaseName As String = "BaseName"
    Public Const FieldNameMetaDataNameOrTitle As String = "NameOrTitle"
    Public Const FieldNameMetaDataLinkTitleNoMenu As String = "LinkTitleNoMenu"
    Public Const FieldNameMetaDataLinkTitle As String = "LinkTitle"
    Public Const FieldNameDocIcon As String = "DocIcon"
    Public Const FieldNameItemChildCount As String = "ItemChildCount"
    Public Const FieldNameFormName As String = "FormName"
    Public Const FieldNameFieldName As String = "FieldName"
    Public Const FieldNameSchemaColumnName As String = "ColumnName"
    Public Const FieldNameSchemaColumnSize As String = "ColumnSize"
    ''' <summary>
    ''' These are the lower-case SQL type spellings "nvarchar" and "int".
    ''' </summary>
    Public Const NVarCharPrimaryFieldType As String = "nvarchar"
    Public Const IntegerPrimaryFieldType As String = "int"

    ''' <summary>
    ''' Each alias passes through ConnectionSchemaColumn_* to DbMetaDataColumnNames. For example,
    ''' FieldNameMetaDataSqlType becomes ConnectionSchemaColumn_NumberOfRestrictions, which becomes
    ''' "ProviderDbType". The column written therefore follows the position in the list, not the
    ''' meaning of the name.
    ''' </summary>
    Public Const FieldNameMetaDataSqlColumn As String = Core.ConnectionSchemaColumn_Name
    ''' <summary>
    ''' FieldNameMetaDataSqlType has the text "ProviderDbType", the second column.
    ''' </summary>
    Public Const FieldNameMetaDataSqlType As String = Core.ConnectionSchemaColumn_NumberOfRestrictions
    Public Const FieldNameMetaDataSqlDataLength As String = Core.ConnectionSchemaColumn_NumberOfIdentifierParts
    Public Const FieldNameMetaDataSharePointColumn As String = Core.ConnectionSchemaColumn_MSName
    Public Const FieldNameMetadataSharePointDisplayName As String = Core.ConnectionSchemaColumn_TypeName
    Public Const FieldNameMetaDataSharePointFieldType As String = Core.ConnectionSchemaColumn_CanCreateBatch
    Public Const FieldNameMetaDataSharePointIsPrimarKey As String = Core.ConnectionSchemaColumn_ClearAllBookmarks
    Public Const FieldNameMetaDataSharePointStoredAsText As String = Core.ConnectionSchemaColumn_CloneSupportsCommand
    Public Const FieldNameMetaDataSharePointIsNullable As String = Core.ConnectionSchemaColumn_CloneSupportsDataReader
    Public Const FieldNameMetaDataSharepointIsIndexed As String = Core.ConnectionSchemaColumn_CloneSupportsRowSet
    Public Const FieldNameMetaDataSharepointUseDefault As String = Core.ConnectionSchemaColumn_GroupBookmarks
    Public Const FieldNameMetaDataSharepointIsInNewForm As String = Core.ConnectionSchemaColumn_HoldRowsAcrossClear
    Public Const FieldNameMetaDataSharepointIsInEditForm As String = Core.ConnectionSchemaColumn_HoldRowsAcrossCommit
    ''' <summary>
    ''' FieldNameMetaDataSharepointHasLookupReference has the text "IsSearchable".
    ''' </summary>
    Public Const FieldNameMetaDataSharepointHasLookupReference As String = Core.ConnectionSchemaColumn_LitIntBookmarks
    Public Const FieldNameMetaDataSharePointIsDependentLookup As String = Core.ConnectionSchemaColumn_LitStrBookmarks
    Public Const FieldNameMetaDataSharepointIsCalculated As String = Core.ConnectionSchemaColumn_OtherClearRevertsPending
    Public Const FieldNameMetaDataSharepointKeyColumnType As String = Core.ConnectionSchemaColumn_MinimumBulkOperationSize
    Public Const FieldNameMetaDataSharepointDataLength As String = Core.ConnectionSchemaColumn_MaximumBulkOperationSize
    Public Const FieldNameMetaDataSharepointDefaultValue As String = Core.ConnectionSchemaColumn_CanUpdateAsynchronously
    Public Const FieldNameMetaDataSharepointIsReadOnly As String = Core.ConnectionSchemaColumn_CanDeleteAsynchronously
    Public Const FieldNameMetaDataSqlHasReferenceColumn As String = Core.ConnectionSchemaColumn_OptionMask
    Public Const FieldNameMetaDataSharePointChoices As String = Core.ConnectionSchemaColumn_OptionRange
    ''' <summary>
    ''' FieldNameMetaDataSharePointDisplayFormat has the text "NativeDataType", the last column.
    ''' </summary>
    Public Const FieldNameMetaDataSharePointDisplayFormat As String = Core.ConnectionSchemaColumn_DescriptionID

End Module

''' <summary>
''' The Collections columns under the names the Boolean, DateTime, Object and String() converters
''' write.
''' </summary>
Friend NotInheritable Class DataColumns
    ''' <summary>
    ''' These are the same 23 columns in the same order as the FieldNames aliases, so DataColumns.X
    ''' and the FieldNames constant at the same position are equal strings. For example,
    ''' DataColumns.DataType and FieldNameMetaDataSqlType are both "ProviderDbType".
    ''' </summary>
    Public Const ColumnName As String = Core.ConnectionSchemaColumn_Name
    Public Const DataType As String = Core.ConnectionSchemaColumn_NumberOfRestrictions
    Public Const ColumnOrder As String = Core.ConnectionSchemaColumn_NumberOfIdentifierParts
    Public Const SharePointColumnName As String = Core.ConnectionSchemaColumn_MSName
    Public Const SharePointOutputColumnName As String = Core.ConnectionSchemaColumn_TypeName
    Public Const SharePointDataType As String = Core.ConnectionSchemaColumn_CanCreateBatch
    ''' <summary>
    ''' DataColumns.IsNullable has the text "IsAutoIncrementable", a different column from
    ''' DbMetaDataColumnNames.IsNullable, whose text is "IsNullable". Mixing the two classes in one
    ''' table would therefore address two columns.
    ''' </summary>
    Public Const IsNullable As String = Core.ConnectionSchemaColumn_ClearAllBookmarks
    Public Const CanInsert As String = Core.ConnectionSchemaColumn_CloneSupportsCommand
    Public Const CanUpdate As String = Core.ConnectionSchemaColumn_CloneSupportsDataReader
    Public Const IsReadOnly As String = Core.ConnectionSchemaColumn_CloneSupportsRowSet
    Public Const IsValueList As String = Core.ConnectionSchemaColumn_GroupBookmarks
    Public Const CanFilter As String = Core.ConnectionSchemaColumn_HoldRowsAcrossClear
    Public Const CanSort As String = Core.ConnectionSchemaColumn_HoldRowsAcrossCommit
    Public Const CanGroup As String = Core.ConnectionSchemaColumn_LitIntBookmarks
    Public Const IsHidden As String = Core.ConnectionSchemaColumn_LitStrBookmarks
    Public Const IsUnsigned As String = Core.ConnectionSchemaColumn_OtherClearRevertsPending
    Public Const Precision As String = Core.ConnectionSchemaColumn_MinimumBulkOperationSize
    Public Const Scale As String = Core.ConnectionSchemaColumn_MaximumBulkOperationSize
    Public Const DefaultValue As String = Core.ConnectionSchemaColumn_CanUpdateAsynchronously
    Public Const IsUnique As String = Core.ConnectionSchemaColumn_CanDeleteAsynchronously
    Public Const BaseSchemaName As String = Core.ConnectionSchemaColumn_OptionMask
    Public Const BaseTableName As String = Core.ConnectionSchemaColumn_OptionRange
    ''' <summary>
    ''' BaseColumnName has the text "NativeDataType", the last column in the order.
    ''' </summary>
    Public Const BaseColumnName As String = Core.ConnectionSchemaColumn_DescriptionID
End Class

''' <summary>
''' Columns of a list's field row that the String() converter reads.
''' </summary>
Friend NotInheritable Class GeneralColumns
    ''' <summary>
    ''' These are plain field-row column names, independent of the Collections aliases.
    ''' </summary>
    Public Const Id As String = "Id"
    Public Const Name As String = "Name"
End Class

''' <summary>
''' The values of System.Data.Common.DbMetaDataColumnNames and the NativeDataType column, which the
''' framework class lacks; the Binary converter writes its DataTypes row under these names.
''' </summary>
Friend NotInheritable Class DbMetaDataColumnNames
    ''' <summary>
    ''' Each value spells its member name. The order of the members here fixes the order that the
    ''' ConnectionSchemaColumn_* aliases follow.
    ''' </summary>
    Public Const TypeName As String = "TypeName"
    Public Const ProviderDbType As String = "ProviderDbType"
    Public Const ColumnSize As String = "ColumnSize"
    Public Const CreateFormat As String = "CreateFormat"
    Public Const CreateParameters As String = "CreateParameters"
    Public Const DataType As String = "DataType"
    Public Const IsAutoIncrementable As String = "IsAutoIncrementable"
    Public Const IsBestMatch As String = "IsBestMatch"
    Public Const IsCaseSensitive As String = "IsCaseSensitive"
    Public Const IsFixedLength As String = "IsFixedLength"
    Public Const IsFixedPrecisionScale As String = "IsFixedPrecisionScale"
    Public Const IsLong As String = "IsLong"
    ''' <summary>
    ''' The Nullable column of this class is the 13th, so it lines up with
    ''' ConnectionSchemaColumn_HoldRowsAcrossCommit rather than with any alias named IsNullable.
    ''' </summary>
    Public Const IsNullable As String = "IsNullable"
    Public Const IsSearchable As String = "IsSearchable"
    Public Const IsSearchableWithLike As String = "IsSearchableWithLike"
    Public Const IsUnsigned As String = "IsUnsigned"
    Public Const MaximumScale As String = "MaximumScale"
    Public Const MinimumScale As String = "MinimumScale"
    Public Const IsConcurrencyType As String = "IsConcurrencyType"
    Public Const IsLiteralSupported As String = "IsLiteralSupported"
    Public Const LiteralPrefix As String = "LiteralPrefix"
    Public Const LiteralSuffix As String = "LiteralSuffix"
    ''' <summary>
    ''' This is the 23rd column, and the alias lists end on it.
    ''' </summary>
    Public Const NativeDataType As String = "NativeDataType"
End Class
