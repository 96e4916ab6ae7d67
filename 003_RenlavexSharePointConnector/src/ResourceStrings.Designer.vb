Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
Friend Module ResourceStrings

    Private resourceMan As Global.System.Resources.ResourceManager

    Private resourceCulture As Global.System.Globalization.CultureInfo

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    Friend Function GetResourceManager() As Global.System.Resources.ResourceManager
        If Object.ReferenceEquals(resourceMan, Nothing) Then
            Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Renlavex.SharePointConnector.Resources", GetType(ResourceStrings).Assembly)
            resourceMan = temp
        End If
        Return resourceMan
    End Function

    '''<summary>
    '''  Returns the culture that overrides the current thread's CurrentUICulture
    '''  for all resource lookups using this strongly typed resource class.
    '''</summary>
    Friend Function GetResourceCulture() As Global.System.Globalization.CultureInfo
        Return resourceCulture
    End Function

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    Friend Sub SetResourceCulture(ByVal value As Global.System.Globalization.CultureInfo)
        resourceCulture = value
    End Sub

    Friend ReadOnly Property CommandTextNotValidTable() As String
        Get
            Return GetResourceManager().GetString("CommandTextNotValidTable", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property CouldNotConnect() As String
        Get
            Return GetResourceManager().GetString("CouldNotConnect", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EXECUTOR_ERROR_ACCESSING_APP_DATA_FILE() As String
        Get
            Return GetResourceManager().GetString("EXECUTOR_ERROR_ACCESSING_APP_DATA_FILE", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EXECUTOR_ERROR_FAULT_01() As String
        Get
            Return GetResourceManager().GetString("EXECUTOR_ERROR_FAULT_01", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EXECUTOR_ERROR_FAULT_02() As String
        Get
            Return GetResourceManager().GetString("EXECUTOR_ERROR_FAULT_02", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EXECUTOR_ERROR_FAULT_03() As String
        Get
            Return GetResourceManager().GetString("EXECUTOR_ERROR_FAULT_03", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EXECUTOR_ERROR_FAULT_04() As String
        Get
            Return GetResourceManager().GetString("EXECUTOR_ERROR_FAULT_04", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EXECUTOR_ROWLIMIT_MAX() As String
        Get
            Return GetResourceManager().GetString("EXECUTOR_ROWLIMIT_MAX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EXECUTOR_SCHEMA_VIEW_NAME() As String
        Get
            Return GetResourceManager().GetString("EXECUTOR_SCHEMA_VIEW_NAME", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EXECUTOR_SHOWDATABASES_FIELD01() As String
        Get
            Return GetResourceManager().GetString("EXECUTOR_SHOWDATABASES_FIELD01", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EXECUTOR_SHOWDATABASES_FIELD01_ATTRIBUTE() As String
        Get
            Return GetResourceManager().GetString("EXECUTOR_SHOWDATABASES_FIELD01_ATTRIBUTE", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EXECUTOR_SHOWDATABASES_FIELD02() As String
        Get
            Return GetResourceManager().GetString("EXECUTOR_SHOWDATABASES_FIELD02", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EXECUTOR_SHOWDATABASES_TABLE() As String
        Get
            Return GetResourceManager().GetString("EXECUTOR_SHOWDATABASES_TABLE", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EXECUTOR_SHOWFIELDS_FIELD_TYPE() As String
        Get
            Return GetResourceManager().GetString("EXECUTOR_SHOWFIELDS_FIELD_TYPE", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EXECUTOR_SHOWFIELDS_FIELD_VISIBLE() As String
        Get
            Return GetResourceManager().GetString("EXECUTOR_SHOWFIELDS_FIELD_VISIBLE", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrMsgCannotAuthenticate() As String
        Get
            Return GetResourceManager().GetString("ErrMsgCannotAuthenticate", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrMsgCannotConnect() As String
        Get
            Return GetResourceManager().GetString("ErrMsgCannotConnect", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrMsgTimeout() As String
        Get
            Return GetResourceManager().GetString("ErrMsgTimeout", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExecCloser() As String
        Get
            Return GetResourceManager().GetString("ExecCloser", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExecOpener() As String
        Get
            Return GetResourceManager().GetString("ExecOpener", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExecParamDelim() As String
        Get
            Return GetResourceManager().GetString("ExecParamDelim", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExecParamsCloser() As String
        Get
            Return GetResourceManager().GetString("ExecParamsCloser", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property GENERAL_PATH_SEPARATOR() As String
        Get
            Return GetResourceManager().GetString("GENERAL_PATH_SEPARATOR", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property InvalidStoredProcCommandText() As String
        Get
            Return GetResourceManager().GetString("InvalidStoredProcCommandText", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoConnection() As String
        Get
            Return GetResourceManager().GetString("NoConnection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ReaderOpen() As String
        Get
            Return GetResourceManager().GetString("ReaderOpen", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property STORED_PROC_EXECUTIONTYPE_FUNCTION() As String
        Get
            Return GetResourceManager().GetString("STORED_PROC_EXECUTIONTYPE_FUNCTION", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SecurityExceptionCouldNotNegotiate() As String
        Get
            Return GetResourceManager().GetString("SecurityExceptionCouldNotNegotiate", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SelectAllFromTable() As String
        Get
            Return GetResourceManager().GetString("SelectAllFromTable", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TimeoutExceptionConnectionFailed() As String
        Get
            Return GetResourceManager().GetString("TimeoutExceptionConnectionFailed", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property WEBSERVICE_ERROR_NORESULT() As String
        Get
            Return GetResourceManager().GetString("WEBSERVICE_ERROR_NORESULT", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property WEBSERVICE_FAULT_MESSAGE_01() As String
        Get
            Return GetResourceManager().GetString("WEBSERVICE_FAULT_MESSAGE_01", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property WEBSERVICE_FAULT_MESSAGE_02() As String
        Get
            Return GetResourceManager().GetString("WEBSERVICE_FAULT_MESSAGE_02", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property WEBSERVICE_FAULT_MESSAGE_03() As String
        Get
            Return GetResourceManager().GetString("WEBSERVICE_FAULT_MESSAGE_03", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XELSHAREPOINTNET_LISTITEMS_ROW_NODE() As String
        Get
            Return GetResourceManager().GetString("XELSHAREPOINTNET_LISTITEMS_ROW_NODE", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_AND_NODE_PREFIX() As String
        Get
            Return GetResourceManager().GetString("XML_AND_NODE_PREFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_AND_NODE_SUFIX() As String
        Get
            Return GetResourceManager().GetString("XML_AND_NODE_SUFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_BEGIN_NODE_PREFIX() As String
        Get
            Return GetResourceManager().GetString("XML_BEGIN_NODE_PREFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_BEGIN_NODE_SUFIX() As String
        Get
            Return GetResourceManager().GetString("XML_BEGIN_NODE_SUFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_DEFAULT_QUERY() As String
        Get
            Return GetResourceManager().GetString("XML_DEFAULT_QUERY", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_FALSE() As String
        Get
            Return GetResourceManager().GetString("XML_FALSE", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_LISTITEMS_DATA_NODE_NSPREFIX() As String
        Get
            Return GetResourceManager().GetString("XML_LISTITEMS_DATA_NODE_NSPREFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_LISTITEMS_DATA_ROWSET_NODE_NSPREFIX() As String
        Get
            Return GetResourceManager().GetString("XML_LISTITEMS_DATA_ROWSET_NODE_NSPREFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_ORDERBY_NODE_PREFIX() As String
        Get
            Return GetResourceManager().GetString("XML_ORDERBY_NODE_PREFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_ORDERBY_NODE_SUFIX() As String
        Get
            Return GetResourceManager().GetString("XML_ORDERBY_NODE_SUFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_QUERYOPTIONS_NODE() As String
        Get
            Return GetResourceManager().GetString("XML_QUERYOPTIONS_NODE", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_QUERYOPTIONS_PART01() As String
        Get
            Return GetResourceManager().GetString("XML_QUERYOPTIONS_PART01", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_QUERYOPTIONS_PART02() As String
        Get
            Return GetResourceManager().GetString("XML_QUERYOPTIONS_PART02", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_QUERYOPTIONS_PART03() As String
        Get
            Return GetResourceManager().GetString("XML_QUERYOPTIONS_PART03", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_QUERYOPTIONS_PART04() As String
        Get
            Return GetResourceManager().GetString("XML_QUERYOPTIONS_PART04", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_TRUE() As String
        Get
            Return GetResourceManager().GetString("XML_TRUE", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_VALUE_NODE_PREFIX() As String
        Get
            Return GetResourceManager().GetString("XML_VALUE_NODE_PREFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_VALUE_NODE_SUFIX() As String
        Get
            Return GetResourceManager().GetString("XML_VALUE_NODE_SUFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_VIEWFIELDS_NODE() As String
        Get
            Return GetResourceManager().GetString("XML_VIEWFIELDS_NODE", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_VIEWFIELD_NODE_PREFIX() As String
        Get
            Return GetResourceManager().GetString("XML_VIEWFIELD_NODE_PREFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_VIEWFIELD_NODE_SUFIX() As String
        Get
            Return GetResourceManager().GetString("XML_VIEWFIELD_NODE_SUFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_WEBS_NODE_NAMESPACE() As String
        Get
            Return GetResourceManager().GetString("XML_WEBS_NODE_NAMESPACE", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_WEBS_NODE_NSPREFIX() As String
        Get
            Return GetResourceManager().GetString("XML_WEBS_NODE_NSPREFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_WEBS_NODE_PATH() As String
        Get
            Return GetResourceManager().GetString("XML_WEBS_NODE_PATH", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_WHERE_FILTER_FIELDREF() As String
        Get
            Return GetResourceManager().GetString("XML_WHERE_FILTER_FIELDREF", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_WHERE_FILTER_PREFIX() As String
        Get
            Return GetResourceManager().GetString("XML_WHERE_FILTER_PREFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_WHERE_FILTER_SUFIX() As String
        Get
            Return GetResourceManager().GetString("XML_WHERE_FILTER_SUFIX", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property XML_WHERE_NODE() As String
        Get
            Return GetResourceManager().GetString("XML_WHERE_NODE", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property arg_can_accept_only_sharepoint_parameters() As String
        Get
            Return GetResourceManager().GetString("arg_can_accept_only_sharepoint_parameters", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property arg_can_add_only_sharepoint_parameters() As String
        Get
            Return GetResourceManager().GetString("arg_can_add_only_sharepoint_parameters", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property arg_given_parameter_name_is_not_a() As String
        Get
            Return GetResourceManager().GetString("arg_given_parameter_name_is_not_a", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property arg_in_sharepoint_parameter_collection() As String
        Get
            Return GetResourceManager().GetString("arg_in_sharepoint_parameter_collection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property arg_parameter_has_duplicate_name() As String
        Get
            Return GetResourceManager().GetString("arg_parameter_has_duplicate_name", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property arg_parameter_has_invalid_name() As String
        Get
            Return GetResourceManager().GetString("arg_parameter_has_invalid_name", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property arg_parameter_must_have_a_name() As String
        Get
            Return GetResourceManager().GetString("arg_parameter_must_have_a_name", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property cant_commit_without_open_connection() As String
        Get
            Return GetResourceManager().GetString("cant_commit_without_open_connection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property cant_rollback_transaction() As String
        Get
            Return GetResourceManager().GetString("cant_rollback_transaction", resourceCulture)
        End Get
    End Property
End Module

End Namespace

''' <summary>
''' The query engine's messages, kept in the same resources.
''' </summary>
Friend Module Localisation
    Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            Return My.Resources.ResourceStrings.GetResourceManager()
        End Get
    End Property
End Module
