' Carries the SharePoint type name for an event raised while a type converter is being resolved.
Namespace Data.TypeConversion
Public Class ConverterResolveEventArgs
    Inherits EventArgs 
    Private _sharePointTypeName As String

    Public Sub New(sharePointTypeName As String)
        _sharePointTypeName = sharePointTypeName
    End Sub

    Public ReadOnly Property SharePointTypeName() As String
        Get
            Return _sharePointTypeName
        End Get
    End Property
End Class
End Namespace
