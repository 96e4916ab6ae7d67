''' <summary>
''' Returns the shared default settings object; HideModuleName lets callers omit the module name.
''' </summary>
<HideModuleName(), DebuggerNonUserCode()> _
Friend Module SettingsAccessor

    Friend Function GetSettings() As My.MySettings
        Return My.MySettings.Default
    End Function
End Module
