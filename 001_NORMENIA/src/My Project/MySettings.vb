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
    End Class
End Namespace
