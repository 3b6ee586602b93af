' Imports or exports the configuration database kept as WifiTracking.sqlite in the common
' application data folder. Candidate files come from a drive picked in FrmUSBStick, searched
' recursively for WPConfig.sqlite files that hold a Config_GPS table, or from a file picker;
' accepted paths land in CboFileConf. ButExec_Click reads ImportRadio to pick the direction:
' import copies the selected file over the shared one and sets _importDone, while export copies
' the shared file as WPConfig.sqlite into a chosen folder. During the drive search, ProgressBar
' and FileSearchProgress are passed as callbacks that update ProgressIndicator and Label1.
Imports System.IO
Imports System.Environment
Imports CodeProject

Namespace NORMENIA
Public Class FrmConfig_Panier

    ''' <summary>
    ''' Set to True only after an import copy succeeds and never reset here, so the caller can read
    ''' it once the form closes to learn whether the shared configuration changed.
    ''' </summary>
    Friend _importDone As Boolean

    Private Sub FrmConfig_Panier_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Support.SystemHelper.GetSharedSettingsPath()
    End Sub
    
    Private Sub FileSearchProgress(ByVal strFileName As String)
        If Support.SettingsModule.Settings.UseFrench Then
            Label1.Text = "Recherche en cours : " & Path.GetFileNameWithoutExtension(strFileName)
        Else
            Label1.Text = "Search in progress : " & Path.GetFileNameWithoutExtension(strFileName)
        End If
        ' Refresh repaints the label at once instead of waiting for a later paint message.
        Label1.Refresh()
    End Sub
    
    Private Sub ProgressBar(ByVal nCurrent As Integer, ByVal nTotal As Integer)
        ' Maximum is assigned before Value so Value is checked against the new range; a value
        ' outside it, such as 5 of 3, throws and the bar falls back to 0.
        Try  'l'essayer provoque parfois un bug...
            ProgressIndicator.Maximum = nTotal
            ProgressIndicator.Value = nCurrent
            ' DoEvents lets the form process pending messages while the search is still running.
            Application.DoEvents()
        Catch ex As Exception
            ProgressIndicator.Value = 0
        End Try
    End Sub
   

    Private Sub ButFindUSBStick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButFindUSBStick.Click
        Dim thePath As String
        Dim Ret As DialogResult
        Dim frm As New FrmUSBStick
        Ret = frm.ShowDialog()
        ' The drive is read whatever button closed the dialog; an empty string means no drive and
        ' skips all updates below.
        thePath = frm._selectedDrive
        frm.Dispose()
        GC.Collect()
        If thePath <> "" Then
            ' In import mode the whole drive is searched for configurations; otherwise the drive
            ' path itself becomes the only entry.
            If ImportRadio.Checked Then
                Dim infile As String = GetRepertoriesNoFeedBack(thePath)
            Else
                'We update the CboFileConf ComboBox
                CboFileConf.Items.Clear()
                Dim i As Integer = CboFileConf.Items.Add(thePath)
            End If

            ' Selecting the first entry keeps SelectedItem from being Nothing when ButExec_Click
            ' reads it.
            If CboFileConf.Items.Count > 0 Then
                CboFileConf.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the list with every WPConfig.sqlite under DirPath whose database has a Config_GPS
    ''' table; files without it are skipped without notice.
    ''' </summary>
    Private Function GetRepertoriesNoFeedBack(ByVal DirPath As String) As String
        Dim tata As String = ""

        CboFileConf.Items.Clear()

        Dim files = FastDirectoryEnumerator.GetFiles(DirPath, "WPConfig.sqlite", IO.SearchOption.AllDirectories, AddressOf ProgressBar, AddressOf FileSearchProgress)
        For Each File In files
            If VALVOBEX.SQLiteEditor.TableExists(File.Path, "Config_GPS", "", "") Then
                Dim i As Integer
                i = CboFileConf.Items.Add(File.Path)
            End If
        Next

        Return tata

    End Function

    Private Sub btnSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFile.Click
        Using FilePath As New OpenFileDialog
            FilePath.Filter = "Base Wifi tracking System Configuration|*.sqlite"
            FilePath.Multiselect = False
            If FilePath.ShowDialog = DialogResult.OK Then
                ' Same Config_GPS test as the drive search, so the list only ever holds files that
                ' passed it.
                If VALVOBEX.SQLiteEditor.TableExists(FilePath.FileName, "Config_GPS", "", "") Then
                    CboFileConf.Items.Clear()
                    Dim i As Integer
                    i = CboFileConf.Items.Add(FilePath.FileName)
                    CboFileConf.SelectedIndex = i
                Else
                    If Support.SettingsModule.Settings.UseFrench Then
                        MsgBox("Ce fichier n'est pas une configuration WifiTracking", MsgBoxStyle.Information, "Impossible...")
                    Else
                        MsgBox("This file is not a WifiTracking configuration file", MsgBoxStyle.Information, "No Way...")
                    End If
                End If
            End If
        End Using
    End Sub

    Private Sub ButQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButQuit.Click
        Me.Close()
        GC.Collect()
    End Sub

    Private Sub ButExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButExec.Click
        '                            C:\ProgramData\WifiTracking.sqlite
        Dim infile As String = System.Environment.GetFolderPath(SpecialFolder.CommonApplicationData)
        ' Shared configuration path, used as the copy target on import and the copy source on
        ' export.
        infile = System.IO.Path.Combine(infile, "WifiTracking.sqlite")
        If ImportRadio.Checked Then
            ' With an empty list the button does nothing and gives no message.
            If CboFileConf.Items.Count > 0 Then
                Dim newConf As String
                newConf = CboFileConf.SelectedItem.ToString
                If System.IO.File.Exists(newConf) Then
                    ' The table is checked again at run time because the file may have changed
                    ' since it was listed; if it fails, nothing is shown.
                    If VALVOBEX.SQLiteEditor.TableExists(CboFileConf.SelectedItem.ToString, "Config_GPS", "", "") Then
                        Try
                            ' Overwrite is True, so an existing shared configuration is replaced
                            ' rather than raising an error.
                            System.IO.File.Copy(newConf, infile, True)
                            _importDone = True
                            If Support.SettingsModule.Settings.UseFrench Then
                                MsgBox("Fichier de configuration modifié", MsgBoxStyle.Information, "Félicitations")
                            Else
                                Dim zz As MsgBoxResult = MsgBox("The configuration file has been changed", MsgBoxStyle.Information, "Good Job")
                            End If
                            ' The form closes only after a successful copy; a failed copy jumps to
                            ' the handler and leaves it open for another try.
                            Me.Close()
                            GC.Collect()
                        Catch ex As Exception
                            If Support.SettingsModule.Settings.UseFrench Then
                                Dim zz As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, "Félicitations")
                            Else
                                MsgBox(ex.Message, MsgBoxStyle.Information, "Good Job")
                            End If
                        End Try
                    End If
                Else
                    If Support.SettingsModule.Settings.UseFrench Then
                        Dim zz As MsgBoxResult = MsgBox("Le fichier de configuration demandé n'existe pas !", MsgBoxStyle.Information, "Félicitations")
                    Else
                        Dim zz As MsgBoxResult = MsgBox("Your configuration file doesn't exist !", MsgBoxStyle.Information, "Good Job")
                    End If
                End If
            End If
        Else
            Using FolderPath As New FolderBrowserDialog
                Try
                    ' The exported name is the one the drive search looks for, so an exported file
                    ' can later be found and imported.
                    Dim outfile As String = ("WPConfig.sqlite")

                    If FolderPath.ShowDialog() = DialogResult.OK Then
                        outfile = System.IO.Path.Combine(FolderPath.SelectedPath, outfile)
                        System.IO.File.Copy(infile, outfile, True)
                        If Support.SettingsModule.Settings.UseFrench Then
                            Dim zzz As MsgBoxResult = MsgBox("Fichier de configuration exporté", MsgBoxStyle.Information, "Félicitations")
                        Else
                            MsgBox("Configuration file exported", MsgBoxStyle.Information, "Good Job")
                        End If
                        Me.Close()
                        GC.Collect()
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Information, "Good Job")
                End Try
            End Using
        End If
    End Sub

    Private Sub RadExp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadExp.CheckedChanged
        ' The output folder group is disabled while RadExp is checked and enabled otherwise.
        grpRepertoireSortie.Enabled = Not RadExp.Checked
    End Sub

End Class
End Namespace
