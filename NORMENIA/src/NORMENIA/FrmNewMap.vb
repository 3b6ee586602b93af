' Creates a new map project. The user types a name, optionally with an on-screen keyboard, and
' picks a projection listed from the MapFiles subfolders beside the executable. On Create, the
' chosen projection folder is copied into a new folder under My.Settings.PathProjet, an empty
' .proj file is written there, and both the name and the projection are saved to settings. Callers
' read Annuler and ProjectName after the form closes. Annuler is True only after Cancel, and
' ProjectName stays Nothing unless creation finished.
Namespace NORMENIA
Public Class FrmNewMap

    Private _Annuler As Boolean = False
    Private _projectName As String

    Public ReadOnly Property Annuler() As Boolean
        Get
            Return _Annuler
        End Get
    End Property


    Public ReadOnly Property ProjectName() As String
        Get
            Return _projectName
        End Get
    End Property

    ''' <summary>
    ''' Launches the program named by CleWin8, falling back to explorer if that fails, then returns
    ''' focus to the name box.
    ''' </summary>
    Private Sub btnShowKeyboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowKeyboard.Click
        Try
            Try

                Dim fileName As String
                fileName = NORMENIA.CleWin8
                Dim retour As Long = Nothing
                ' The flag records whether redirection was disabled, and only then is it reverted.
                ' The Finally restores it even when Process.Start throws.
                Dim clebonne As Boolean = Support.SystemHelper.Wow64DisableWow64FsRedirection(retour)


                Try
                    Process.Start(fileName)
                Finally
                    If clebonne Then RevertFsRedirection(retour)
                End Try
            Catch ex As Exception
                Try
                    ' Errors from this fallback are ignored, so no message is shown for them.
                    proc = Process.Start("explorer")
                Catch ex2 As Exception

                End Try

            End Try
            txtProjectName.Focus()
        Catch ex As Exception
            If My.Settings.UseFrench = True Then
                MsgBox("Impossible de demarrer le clavier virtuel")
            Else
                MsgBox("Unable to start the keyboard")
            End If

        End Try

    End Sub

    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        _Annuler = True
        Me.Close()
    End Sub

    Private Sub btnCreer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreer.Click

        ' The text becomes both a folder name and a file name, so it must be non-empty and free of
        ' invalid file name characters. For example, "a/b" is refused because of '/'.
        If txtProjectName.Text = "" OrElse txtProjectName.Text.IndexOfAny(IO.Path.GetInvalidFileNameChars()) >= 0 Then
            MsgBox(Support.LocalizedStrings.entrerNomNouveauProjet, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
        ElseIf cboProjection.SelectedItem Is Nothing Then
            If My.Settings.UseFrench = True Then
                MsgBox("Choisissez une projection", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
            Else
                MsgBox("Choose a projection", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
            End If
        Else

            ' Creates the projects root on first use so the copy below has a parent folder.
            If Not System.IO.Directory.Exists(My.Settings.PathProjet) Then
                Dim makeDir As IO.DirectoryInfo
                makeDir = IO.Directory.CreateDirectory(My.Settings.PathProjet)
            End If

            Dim ProjectPath As String = System.IO.Path.Combine(My.Settings.PathProjet, txtProjectName.Text)

            ' An existing folder with this name blocks creation rather than being overwritten or
            ' merged.
            If System.IO.Directory.Exists(ProjectPath) Then
                MsgBox(Support.LocalizedStrings.projetMemeNomEntrerAutreNom, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
            Else
                Dim dirAppliPath As String = IO.Path.GetDirectoryName(Application.ExecutablePath)
                ' The combo item is the projection folder name itself. For example, choosing X
                ' copies MapFiles\X.
                Dim mapsourcePath As String = IO.Path.Combine(dirAppliPath, "MapFiles", cboProjection.SelectedItem.ToString())

                My.Computer.FileSystem.CopyDirectory(mapsourcePath, ProjectPath)

                Dim oStreamWriter As System.IO.StreamWriter
                ' For a project named Demo, this writes Demo\Demo.proj as an empty file.
                oStreamWriter = System.IO.File.CreateText(IO.Path.Combine(ProjectPath, txtProjectName.Text & ".proj"))
                oStreamWriter.Close()      'close file
                oStreamWriter.Dispose()    'clean streamwriter


                ' Set only after the copy and file creation succeed, so callers never see a
                ' half-built project's name.
                _projectName = txtProjectName.Text
                My.Settings.LastOpen = txtProjectName.Text

                My.Settings.defaultProjection = cboProjection.SelectedItem.ToString()
                ' Persists LastOpen and the projection so the next dialog preselects the same
                ' projection.
                My.Settings.Save()
                Me.Close()
            End If
        End If
    End Sub

    Dim proc As Process

    Private Sub FrmNewMap_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A failure to attach the touch keyboard is ignored, and the form loads without it.
        If (My.Settings.UseVirtualKB) Then
            Try
                TouchKeyboard.TouchKeyboard.HandleForm(Me)
            Catch ex As Exception
            End Try
        End If
        'Afficher les differentes projections
        Dim dirAppliPath As String = IO.Path.GetDirectoryName(Application.ExecutablePath)
        Dim mapsourcePath As String = IO.Path.Combine(dirAppliPath, "MapFiles")
        ' MapFiles must exist beside the executable, and each of its subfolders appears as one
        ' projection.
        Dim projectionFolders() As String = System.IO.Directory.GetDirectories(mapsourcePath)
        Me.cboProjection.Items.Clear()
        For Each projectionFolder As String In projectionFolders
            Me.cboProjection.Items.Add(IO.Path.GetFileName(projectionFolder))
        Next
        ' If the saved projection is not among the listed items, nothing is selected, and Create
        ' then asks for a choice.
        cboProjection.SelectedItem = My.Settings.defaultProjection
    End Sub
End Class
End Namespace
