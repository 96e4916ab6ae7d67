Namespace Licensing
''' <summary>
''' Defines which path is valid for the application. Scope resolution goes hand-in-hand with application rights and restrictions.
''' </summary>
Public Enum FileScope
    ''' <summary>
    ''' The file can be in any path.
    ''' </summary>
    Any
    ''' <summary>
    ''' The file must be located within the application working directory or any of its subdirectories.
    ''' </summary>
    WorkingDirectory
    ''' <summary>
    ''' The file must be located within installation of the framework.
    ''' </summary>
    GlobalFolder
End Enum
End Namespace
