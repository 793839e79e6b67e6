' Exposes MySettings.Default through a read-only Settings property in the My namespace, and
' HideModuleName lets callers write My.Settings without naming the module.
Namespace My

    <Global.Microsoft.VisualBasic.HideModuleName(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.Entelechy.My.MySettings
            Get
                Return Global.Entelechy.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
