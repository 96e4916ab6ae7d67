Imports System.Net

Namespace Authentication
''' <summary>
''' Classes implementing this interface allow provide claims based authentication information.
''' </summary>
Public Interface IClaimsBasedAuthenticationProvider
    ''' <summary>
    ''' Gets or sets the SharePoint host URL
    ''' </summary>
    Property Host() As Uri
    ''' <summary>
    ''' Gets or sets the username
    ''' </summary>
    Property Username() As String
    ''' <summary>
    ''' Gets or sets the password
    ''' </summary>
    Property Password() As String
    ''' <summary>
    ''' Authenticates to SharePoint and returns the cookie container.
    ''' </summary>
    ''' <returns>Instance of the CookieContainer class, initialized with authenticated cookies</returns>
    Function Authenticate() As CookieContainer
End Interface
End Namespace
