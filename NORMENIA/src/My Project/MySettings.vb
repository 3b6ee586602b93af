Imports System.IO

Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Folder settings that are still empty point at folders under the user's local application
        ''' data (NORMENIA\<setting name>), created when missing.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Dim root As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "NORMENIA")
            For Each name As String In {"PathProjet", "ArchDir", "DirMicroSD", "cachePath", "downloadedProjectsFolder", "dataExportFolder", "RenvaliaWorkDir"}
                If String.IsNullOrEmpty(CStr(Me(name))) Then
                    Me(name) = Path.Combine(root, name)
                    Directory.CreateDirectory(CStr(Me(name)))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Every setting is read before saving: Mono's settings provider writes a setting that was
        ''' never read in this run as an empty value.
        ''' </summary>
        Public Overrides Sub Save()
            For Each setting As Global.System.Configuration.SettingsProperty In Me.Properties
                Me(setting.Name) = Me(setting.Name)
            Next
            MyBase.Save()
        End Sub
    End Class
End Namespace
