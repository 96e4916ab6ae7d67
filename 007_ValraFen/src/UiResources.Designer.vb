Option Strict On
Option Explicit On

' The designers refer to this module as Global.UiResources, outside the root namespace.
Namespace Global

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
Friend Module UiResources

    Private resourceMan As Global.System.Resources.ResourceManager

    Private resourceCulture As Global.System.Globalization.CultureInfo

    ''' <summary>
    ''' Reads ValraFen.UiResources, the resources compiled from UiResources.resx.
    ''' </summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                resourceMan = New Global.System.Resources.ResourceManager("ValraFen.UiResources", GetType(UiResources).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    Friend ReadOnly Property lock() As Global.System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("lock", resourceCulture), Global.System.Drawing.Bitmap)
        End Get
    End Property

    Friend ReadOnly Property License_Thumb() As Global.System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("License_Thumb", resourceCulture), Global.System.Drawing.Bitmap)
        End Get
    End Property

End Module
End Namespace
