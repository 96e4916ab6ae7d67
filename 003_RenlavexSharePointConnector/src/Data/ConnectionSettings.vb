Imports Renlavex.SharePointConnector.Core

Namespace Data
''' <summary>
''' The settings of one connection. SharePointConnection's parser writes them under the
''' connection-string names; SharePointConnection2 and CamlBuilder read them under their own
''' names. Where both name one value, the parser's name is a view of the reader's: Server and
''' ServerUrl are SiteUrl, Database is SubSite, Default* are Network*, FailureRetryInterval is
''' ConnectionTimeout (which SharePointConnection.TimeOut reports), UseProxyAuthentication is
''' UseDefaultWebProxy, RecursiveMode is ViewScope, and the six size keys fill the WCF reader quotas
''' in the order SharePointConnection2 reads them, each minimum being that quota's WCF default.
''' Every value has a default, so a new instance can be read before Open.
''' </summary>
Friend NotInheritable Class ConnectionSettings

    Private Shared ReadOnly s_AuthenticationModes As String() = {"AD", "Anonymous", "NTLM", "Basic", "FBA", "Claims"}

#Region " Read by SharePointConnection2 "

    Public Property SiteUrl As String = "localhost"
    Public Property SubSite As String = String.Empty
    Public Property NetworkUsername As String
    Public Property NetworkPassword As String
    Public Property NetworkDomain As String
    ''' <summary>Seconds.</summary>
    Public Property ConnectionTimeout As Integer = 60
    Public Property MaxBytesPerRead As Integer = Integer.MaxValue
    Public Property MaxReceivedMessageSize As Long = Integer.MaxValue
    Public Property MaxArrayLength As Integer = Integer.MaxValue
    Public Property MaxDepth As Integer = Integer.MaxValue
    Public Property MaxNameTableCharCount As Integer = Integer.MaxValue
    Public Property MaxStringContentLength As Integer = Integer.MaxValue
    Public Property UseDefaultWebProxy As Boolean = True
    Public Property DontCheckTrust As Boolean
    Public Property UseSSL As Boolean
    ''' <summary>Lower case as parsed; AuthenticationMode gives the form SharePointConnection2 compares.</summary>
    Public Property AuthenticationMethod As String = UserAuthenticationMethod_Anonymous

    Public ReadOnly Property AuthenticationMode As String
        Get
            Return Array.Find(s_AuthenticationModes, Function(m) String.Equals(m, AuthenticationMethod, StringComparison.OrdinalIgnoreCase))
        End Get
    End Property

#End Region

#Region " Read by CamlBuilder "

    ''' <summary>When set, each executed statement is appended to this file.</summary>
    Public Property LogFile As String
    Public Property ViewScope As RecursiveModeEnum = RecursiveModeEnum.Recursive
    Public Property DateInUtc As Boolean
    Public Property ReturnInfinity As Boolean
    Public Property UseDefaultQuery As Boolean
    ''' <summary>Row limit sent with a list query that has no LIMIT; zero sends none.</summary>
    Public Property LimitNumber As Integer
    ''' <summary>Rows returned by a planned query without LIMIT; zero returns all.</summary>
    Public Property RowLimit As Integer
    ''' <summary>Most ids a join step puts in a lookup filter; zero turns lookups off.</summary>
    Public Property MaxLookupIds As Integer
    ''' <summary>Minutes a list's field table stays cached.</summary>
    Public Property CacheTimeout As Integer = 5
    Public Property AllowWriteStreamBuffering As Boolean = True
    Public Property ValidateMandatoryCriteria As Boolean
    Public Property DecodeNames As Boolean
    Public Property UseWSS As Boolean
    ''' <summary>Handed to the converters as their strict (validating) flag.</summary>
    Public Property ConversionSettings As Boolean = True

    Public Function ServerName() As String
        Return SiteUrl
    End Function

    Public Function SiteName() As String
        Return SubSite
    End Function

#End Region

#Region " Written by the connection-string parser "

    Public Property Server As String
        Get
            Return SiteUrl
        End Get
        Set(value As String)
            SiteUrl = value
        End Set
    End Property

    Public Property ServerUrl As String
        Get
            Return SiteUrl
        End Get
        Set(value As String)
            SiteUrl = value
        End Set
    End Property

    Public Property Database As String
        Get
            Return SubSite
        End Get
        Set(value As String)
            SubSite = value
        End Set
    End Property

    Public Property DefaultDomain As String
        Get
            Return NetworkDomain
        End Get
        Set(value As String)
            NetworkDomain = value
        End Set
    End Property

    Public Property DefaultUser As String
        Get
            Return NetworkUsername
        End Get
        Set(value As String)
            NetworkUsername = value
        End Set
    End Property

    Public Property DefaultPassword As String
        Get
            Return NetworkPassword
        End Get
        Set(value As String)
            NetworkPassword = value
        End Set
    End Property

    Public Property FailureRetryInterval As Integer
        Get
            Return ConnectionTimeout
        End Get
        Set(value As Integer)
            ConnectionTimeout = value
        End Set
    End Property

    Public Property UseProxyAuthentication As Boolean
        Get
            Return UseDefaultWebProxy
        End Get
        Set(value As Boolean)
            UseDefaultWebProxy = value
        End Set
    End Property

    Public Property RecursiveMode As RecursiveModeEnum
        Get
            Return ViewScope
        End Get
        Set(value As RecursiveModeEnum)
            ViewScope = value
        End Set
    End Property

    Public Property Connection_TimeOut As Integer
        Get
            Return MaxBytesPerRead
        End Get
        Set(value As Integer)
            MaxBytesPerRead = value
        End Set
    End Property

    Public Property MaximumCachedBytes As Long
        Get
            Return MaxReceivedMessageSize
        End Get
        Set(value As Long)
            MaxReceivedMessageSize = value
        End Set
    End Property

    Public Property ReadBlockSize As Integer
        Get
            Return MaxArrayLength
        End Get
        Set(value As Integer)
            MaxArrayLength = value
        End Set
    End Property

    Public Property MaxFileSize As Integer
        Get
            Return MaxDepth
        End Get
        Set(value As Integer)
            MaxDepth = value
        End Set
    End Property

    Public Property MaxCacheSize As Integer
        Get
            Return MaxNameTableCharCount
        End Get
        Set(value As Integer)
            MaxNameTableCharCount = value
        End Set
    End Property

    Public Property FailureRetries As Integer
        Get
            Return MaxStringContentLength
        End Get
        Set(value As Integer)
            MaxStringContentLength = value
        End Set
    End Property

    ' Parsed and kept; nothing in the connector reads these.
    Public Property UseIntegratedAuthentication As Boolean
    Public Property IsSecureServer As Boolean
    Public Property HostHeaderUsage As Boolean
    Public Property MaxCachedDocs As Integer
    Public Property MaxCachedDBDocs As Integer
    Public Property MigrateSizeFromDB As Integer
    Public Property EnableNativeWebServiceSupport As Boolean
    Public Property UseNetworkCredentials As Boolean
    Public Property UseLocking As Boolean
    Public Property CacheResultSets As Boolean
    Public Property CacheBlankFieldValues As Boolean

#End Region

End Class
End Namespace
