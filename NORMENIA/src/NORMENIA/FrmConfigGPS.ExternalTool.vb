' Starts an external program whose command line comes from a resource string.
Namespace NORMENIA
Partial Public Class FrmConfigGPS
    Inherits System.Windows.Forms.Form

    Private Sub LaunchExternalTool()
        Dim processId As Long
        ' Wait is False, so Shell returns the process ID immediately.
        processId = Shell(Support.ResourceStrings.GetString(29595), AppWinStyle.MinimizedFocus, False, -1)
    End Sub

End Class
End Namespace
