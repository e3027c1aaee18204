''' <summary>
''' Returns the shared default MySettings instance through Settings, so callers reach one settings
''' object without writing out its full namespace.
''' </summary>
<Global.Microsoft.VisualBasic.HideModuleName(), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
Friend Module SettingsAccess

    <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
    Friend ReadOnly Property Settings() As Global.App.Activation.My.MySettings
        Get
            Return Global.App.Activation.My.MySettings.Default
        End Get
    End Property
End Module
