Namespace Support

    <HideModuleName()> _
    <DebuggerNonUserCode()> _
    Friend Module SettingsModule

        ''' <summary>
        ''' Hands back the shared default settings instance, so every caller reads and writes the
        ''' same values.
        ''' </summary>
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As My.MySettings
            Get
                Return My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
