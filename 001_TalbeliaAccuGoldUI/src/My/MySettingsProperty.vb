Option Strict On
Option Explicit On


Namespace My

    <Global.Microsoft.VisualBasic.HideModuleName(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.Talbelia.AccuGold.UI.My.MySettings
            Get
                ' Always the shared default instance, so every caller reads and writes the same
                ' settings.
                Return Global.Talbelia.AccuGold.UI.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
