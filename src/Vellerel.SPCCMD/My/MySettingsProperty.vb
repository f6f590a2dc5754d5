Namespace My

    ' My.Settings: the settings class of Vellerel.SPCreate.My (src/Vellerel.SPCreate).
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.Vellerel.SPCreate.My.MySettings
            Get
                ' Every template, DROP statement and prefix list that basCreate reads through
                ' My.Settings comes from this Default instance of the other project's settings
                ' class, so those settings decide this program's output.
                Return Global.Vellerel.SPCreate.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
