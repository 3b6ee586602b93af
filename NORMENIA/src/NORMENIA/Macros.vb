Imports Support

Namespace NORMENIA
Public NotInheritable Class Macros

    ''' <summary>
    ''' Name of the map project open now (Settings.LastOpen, written by FrmOpenMap). Archive files
    ''' whose path holds this name belong to the current work and are never taken as the newest
    ''' archive (GetArchiveLastIdPrefix).
    ''' </summary>
    Public Shared Function getCurrentLoc() As String
        Return SettingsModule.Settings.LastOpen
    End Function

    Private Sub New()
    End Sub

End Class
End Namespace
