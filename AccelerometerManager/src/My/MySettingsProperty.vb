Option Strict On
Option Explicit On


Namespace My

    ' The My.Settings accessor of MySettings.Designer.vb (the part of the settings designer file
    ' that was not kept).
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.AccelerometerManager.My.MySettings
            Get
                Return Global.AccelerometerManager.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
