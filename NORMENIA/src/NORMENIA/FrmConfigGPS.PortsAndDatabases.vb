' Lets the user set up the device's ports, identifiers and database locations from the GPS
' configuration form. Each handler reads the form's controls and writes any chosen path straight
' into SettingsModule.Settings, calling Save at once. The database search walks the whole C: drive
' through FastDirectoryEnumerator. It reports back through UpdateProgress and ShowCurrentFile,
' which drive MainProgressBar and Label1, and the search's Finally block hides the bar again.
' Every message has a French and an English text, and Settings.UseFrench picks between them.
Imports System.IO
Imports CodeProject
Imports Support

Namespace NORMENIA
Partial Public Class FrmConfigGPS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Queries a COM component through its ProgID with late binding, which needs Option Strict Off.
    ''' Returns False when the component can't be created or answers False for all three installer
    ''' instances. Any other exception returns True, so callers then go ahead as if the service
    ''' were installed.
    ''' </summary>
    Private Function CheckComponentsInstalled() As Boolean
        Try
            ' obj starts as Nothing, and a failure to resolve the ProgID or create the instance is
            ' swallowed here, so obj stays Nothing and all three flags below come out False.
            Dim obj As Object = Nothing
            Try
                Dim catype As Type = Type.GetTypeFromProgID("VTKNETWorksvc.PointsListSvc")
                obj = Activator.CreateInstance(catype)
            Catch ex As Exception
            End Try
            ' The call is late-bound on Object. AndAlso skips it when obj is Nothing, so a missing
            ' component gives False instead of a NullReferenceException.
            Dim svcinstancer1 As Boolean = obj IsNot Nothing AndAlso obj.IsInstallerService(1)
            Dim svcinstancer2 As Boolean = obj IsNot Nothing AndAlso obj.IsInstallerService(2)
            Dim svcinstancer4 As Boolean = obj IsNot Nothing AndAlso obj.IsInstallerService(4)


            ' All three flags are already plain Booleans, so the non-short-circuit And is
            ' harmless. The message and the False result come only when none of the three instance
            ' numbers answers True.
            If svcinstancer1 = False And svcinstancer2 = False And svcinstancer4 = False Then
                If SettingsModule.Settings.UseFrench Then
                    MsgBox("Le mode acquisition sans GPS n'est PAS disponible" & vbCrLf & _
                           "Requiert le Service Acquisition Points Things qui n'est PAS installé sur cette Tablette!" & vbCrLf & _
                           "Sauvegarder svp les settings de l'application avant Setup Installer du Service ensuite recharger l'Application", MsgBoxStyle.Information, "Setup Installer du Service Acquisition Points")
                Else
                    Dim resut As MsgBoxResult = MsgBox("Mode data acquisition  without GPS is NOT available" & vbCrLf & _
                           "Requires instance Acquisition Points Things Service that is NOT installed on this Tablet!" & vbCrLf & _
                            "Save Settings Application before installer service and update Application", MsgBoxStyle.Information, "Service Acquisition Points Installer")

                End If
                Return False
            End If
            Return True
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Despite the handler's name, this launches a fixed executable after a Yes/No confirmation, or
    ''' explains that the setup tool is missing.
    ''' </summary>
    Private Sub OpenHelpDocument(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSetTablet.Click
        Dim fichset As String = "C:\Program Files\Zyl\Tablette\Xpshortkeys.exe"
        If IO.File.Exists(fichset) Then
            Dim b As String = "Voulez vous exécuter ce programme : C:\Program Files\Zyl\Tablette\Xpshortkeys.exe"
            If Not SettingsModule.Settings.UseFrench Then b = "Do you want to execute this program : C:\Program Files\Zyl\Tablette\Xpshortkeys.exe"
            Dim resutmsg As MsgBoxResult = MsgBox(b, MsgBoxStyle.YesNo, "SetTablet")
            ' Answering No leaves before any Process object is built.
            If resutmsg = MsgBoxResult.No Then Exit Sub
            Dim proc As New Process()
            ' A Verb such as runas takes effect only through the shell, so UseShellExecute must be
            ' True. With runas the shell asks for elevation before starting the program.
            proc.StartInfo.UseShellExecute = True
            proc.StartInfo.CreateNoWindow = True
            proc.StartInfo.Verb = "runas"
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Maximized
            proc.StartInfo.FileName = fichset
            ' Declining the elevation prompt surfaces as a Win32Exception. It is swallowed, so a
            ' refusal ends silently with no message.
            Try
                Dim stat As Boolean = proc.Start
            Catch ex As System.ComponentModel.Win32Exception
            End Try
        Else
            ' Reached when the executable is not at its fixed path. Nothing is launched and only
            ' an informational message is shown.
            If SettingsModule.Settings.UseFrench Then
                Dim resutmsg As MsgBoxResult = MsgBox("Le Configurateur Setup est  ABSENT!" & vbCrLf & _
                      "Il faut ajuster ce setup avant en réinstallant la dernière version de Services Installer" & vbCrLf & _
                      "NORMENIA Services Installer.", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            Else
                MsgBox("Setup Configurator is  ABSENT!" & vbCrLf & _
                      "Need to reinstall the lastest Version of Services Installer to fixed this Issue." & vbCrLf & _
                      "NORMENIA Services Installer.", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)

            End If

        End If

    End Sub


    ''' <summary>
    ''' Runs on Validated, after focus leaves the box and validation has passed, so the user can
    ''' type freely and the value is cleaned once. For example, "A 12" becomes "A_12" after accent
    ''' removal.
    ''' </summary>
    Private Sub NormalizeAbatId(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtIdAbat.Validated
        TxtIdAbat.Text = RemoveAccents(TxtIdAbat.Text)
        TxtIdAbat.Text = Replace(TxtIdAbat.Text, " ", "_")

    End Sub

    ''' <summary>
    ''' Unlike the Abat field, this runs on every keystroke. Assigning Text inside its own
    ''' TextChanged handler raises the event again whenever the value differs. It settles only once
    ''' remapping and the space replacement leave the text unchanged. An empty text stays "" (VB's
    ''' Replace answers Nothing, which Mono's TextBox takes as a change, raising this without end).
    ''' </summary>
    Private Sub NormalizeTranspId(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtIdTransp.TextChanged
        TxtIdTransp.Text = RemoveAccents(TxtIdTransp.Text)
        ' Example: typing "ab c" leaves the first assignment unchanged, and this one sets "ab_c".
        ' That raises TextChanged again, the re-entered handler finds nothing to change, and the
        ' recursion stops.
        TxtIdTransp.Text = TxtIdTransp.Text.Replace(" ", "_")

    End Sub


    ''' <summary>
    ''' Both IP transfer fields are editable only while the checkbox is ticked, and they are greyed
    ''' out again as soon as it is cleared.
    ''' </summary>
    Private Sub ToggleRadioIpFields(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRadioTransferIP.CheckedChanged
        txtRadioIpTransferAddress.Enabled = chkRadioTransferIP.Checked
        txtRadioIpTransferPort.Enabled = chkRadioTransferIP.Checked
    End Sub

    ''' <summary>
    ''' The current radio port is captured only when CboPortRadio has a selection. Otherwise porrad
    ''' stays empty and the radio combo text is emptied after the refresh.
    ''' </summary>
    Private Sub ChooseRadioPort(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SeePortRadButton.Click
        Dim porrad As String = ""
        If CboPortRadio.SelectedIndex > -1 Then
            If CboPortRadio.SelectedItem IsNot Nothing Then porrad = CboPortRadio.SelectedItem.ToString()
        End If
        ' The port list form is shown modally, so the code below waits until it closes, and it is
        ' disposed right after. GC.Collect then forces a full collection before the ports are
        ' refreshed.
        Dim f1 As New FrmListePort
        f1.ShowDialog()
        f1.Dispose()
        GC.Collect()

        Dim resut As Boolean = RefreshSerialPorts()
        ' The captured text is written back after the refresh, so the combo ends up showing the
        ' earlier choice whatever the refresh left in it. For example, a selected "COM3" comes
        ' back as "COM3", and no selection gives "".
        CboPortRadio.Text = porrad
    End Sub

    ''' <summary>
    ''' Same sequence as ChooseRadioPort, applied to the Bluetooth sensor combo. The capture again
    ''' depends on cboPortsBluetoothSensor having a selection.
    ''' </summary>
    Private Sub ChooseBluetoothSensorPort(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButPortSca.Click
        Dim portscan As String = ""
        If cboPortsBluetoothSensor.SelectedIndex > -1 Then
            If cboPortsBluetoothSensor.SelectedItem IsNot Nothing Then portscan = cboPortsBluetoothSensor.SelectedItem.ToString()
        End If
        Dim f1 As New FrmListePort
        f1.ShowDialog()
        f1.Dispose()
        GC.Collect()

        ' The Boolean result of RefreshSerialPorts is not used here either, as in ChooseRadioPort.
        RefreshSerialPorts()
        cboPortsBluetoothSensor.Text = portscan
    End Sub

    ''' <summary>
    ''' The checked radio button picks the target: LogMate or Waratah database files, or the Renvalia
    ''' exchange folder. Each branch saves its setting as soon as a path is chosen.
    ''' </summary>
    Private Sub SelectDatabasePath(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSeachDataBase.Click
        Dim workdir As String
        Dim allfiles As IEnumerable(Of FileData)

        If RadLogmate.Checked Then
            workdir = "C:\ZylGpsData\NORMENIA\LogMate"
            ' File.Exists is False for a folder, so this branch runs only if a file exists at
            ' exactly this path without an extension. Otherwise control drops to the logmate.mdb
            ' check below.
            If IO.File.Exists(workdir) Then
                If SettingsModule.Settings.UseFrench Then
                    Dim tempMsg As MsgBoxResult = MsgBox("La Base de Données LogMate est déjà pointée", vbOKOnly)
                Else
                    Dim tempMsg As MsgBoxResult = MsgBox("LogMate Database is already pointed", vbOKOnly)
                End If
                SettingsModule.Settings.LogMateDbAse = workdir
                SettingsModule.Settings.Save()
                If SettingsModule.Settings.UseFrench Then
                    LabDbLogMate.Text = "Cliquer ici"
                Else
                    LabDbLogMate.Text = "Double clik here"
                End If
            Else
                ' The usual location is the logmate.mdb file inside the LogMate folder. When it
                ' exists it is saved and no search is offered.
                workdir = "C:\ZylGpsData\NORMENIA\LogMate\logmate.mdb"
                If IO.File.Exists(workdir) Then
                    If SettingsModule.Settings.UseFrench Then
                        MsgBox("La Base de Données LogMate est déjà pointée", vbOKOnly)
                    Else
                        Dim tempMsg As MsgBoxResult = MsgBox("LogMate Database is already pointed", vbOKOnly)
                    End If
                    SettingsModule.Settings.LogMateDbAse = workdir
                    SettingsModule.Settings.Save()
                    If SettingsModule.Settings.UseFrench Then
                        LabDbLogMate.Text = "Cliquer ici"
                    Else
                        LabDbLogMate.Text = "Double clik here"
                    End If
                Else
                    Dim text1 As String = "La Base de Données LogMate est Absente dans le répertoire Public Documents" & _
                    vbCrLf & "Voulez vous faire une recherche de cette base de données ? "
                    If SettingsModule.Settings.UseFrench = False Then
                        text1 = "The LogMate Database is Absent in the Public Documents Folder" & _
                        vbCrLf & "Do you want to try to seach LogMate Database ?   "
                    End If

                    Dim tempMsg2 As MsgBoxResult = MsgBox(text1, MsgBoxStyle.YesNo, SettingsModule.Settings.NORMENIA_Version)
                    ' The search runs only on Yes and scans every directory of C:. It can take
                    ' long, which is why the progress bar and the file-name label are shown while
                    ' it runs.
                    If tempMsg2 = MsgBoxResult.Yes Then
                        Try
                            MainProgressBar.Visible = True
                            allfiles = FastDirectoryEnumerator.GetFiles("C:\", "logmate.mdb", System.IO.SearchOption.AllDirectories, AddressOf UpdateProgress, AddressOf ShowCurrentFile)
                            ' The result is handled by count: one match is saved directly, none
                            ' gives a message, and several are narrowed down by path below.
                            If allfiles.Count = 1 Then
                                If SettingsModule.Settings.UseFrench Then
                                    MsgBox("La Base de Données LogMate est déjà pointée", vbOKOnly)
                                Else
                                    Dim tempMsg3 As MsgBoxResult = MsgBox("LogMate Database is already pointed", vbOKOnly)
                                End If

                                ' With exactly one element, the loop just takes that element's
                                ' Path.
                                For Each fich As FileData In allfiles
                                    workdir = fich.Path
                                Next
                                SettingsModule.Settings.LogMateDbAse = workdir
                                SettingsModule.Settings.Save()
                                If SettingsModule.Settings.UseFrench Then
                                    LabDbLogMate.Text = "Cliquer ici"
                                Else
                                    LabDbLogMate.Text = "Double clik here"
                                End If

                            ElseIf allfiles.Count = 0 Then
                                Dim tempMsg3 As MsgBoxResult = MsgBox("LogMate Database has not been found" & vbCrLf & _
                                                                      "You can browse to search by your self", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)

                            ElseIf allfiles.Count > 1 Then
                                ' The first match whose path contains "SHARED", compared
                                ' case-insensitively, wins. For "C:\Temp\logmate.mdb" and
                                ' "C:\Shared\logmate.mdb", the second is saved. If no path
                                ' contains it, nothing is saved and no message is shown.
                                For Each fich As FileData In allfiles
                                    If fich.Path.ToUpper.Contains("Shared".ToUpper) Then
                                        workdir = fich.Path
                                        SettingsModule.Settings.LogMateDbAse = workdir
                                        SettingsModule.Settings.Save()
                                        LabDbLogMate.Text = "Cliquer ici"
                                        Exit For
                                    End If
                                Next
                            End If


                        Catch ex As Exception
                            ' Any exception from the search or the save is only shown to the user.
                            ' Finally hides the progress bar on both success and failure.
                            MsgBox(ex.Message, MsgBoxStyle.Exclamation, SettingsModule.Settings.NORMENIA_Version)
                        Finally
                            MainProgressBar.Visible = False
                        End Try
                    End If
                End If
            End If



        ElseIf RadWaratha.Checked Then
            ' The Waratah branch follows the LogMate one but has no extension-less first check,
            ' and it saves to WaratahDbase. It still writes its prompt text to LabDbLogMate, the
            ' label the two databases share.
            workdir = "C:\ZylGpsData\NORMENIA\WaratahMate\waratahmate.mdb"
            If IO.File.Exists(workdir) Then
                If SettingsModule.Settings.UseFrench Then
                    MsgBox("La Base de Données Waratah est déjà pointée", vbOKOnly)
                Else
                    MsgBox("Waratah Database is already pointed", vbOKOnly)
                End If

                SettingsModule.Settings.WaratahDbase = workdir
                SettingsModule.Settings.Save()
                If SettingsModule.Settings.UseFrench Then
                    LabDbLogMate.Text = "Cliquer ici"
                Else
                    LabDbLogMate.Text = "Double clik here"
                End If
            Else
                Dim txt As String = "La Base de Données Waratah est Absente dans le répertoire Public Documents" & _
                vbCrLf & "Voulez vous faire une recherche de cette base de données ? "
                If SettingsModule.Settings.UseFrench = False Then
                    txt = "The Waratah Database is Absent in the Public Documents Folder" & _
                    vbCrLf & "Do you want to try to seach Waratah Database ?   "
                End If
                Dim tempMsg2 As MsgBoxResult = MsgBox(txt, MsgBoxStyle.YesNo, SettingsModule.Settings.NORMENIA_Version)


                If tempMsg2 = MsgBoxResult.Yes Then
                    Try
                        MainProgressBar.Visible = True
                        ' The search walks all of C: for waratahmate.mdb, with the same progress
                        ' callbacks as the LogMate search.
                        allfiles = FastDirectoryEnumerator.GetFiles("C:\", "waratahmate.mdb", System.IO.SearchOption.AllDirectories, AddressOf UpdateProgress, AddressOf ShowCurrentFile)
                        If allfiles.Count = 1 Then
                            If SettingsModule.Settings.UseFrench Then
                                Dim tempMsg3 As MsgBoxResult = MsgBox("La Base de Données Waratah est déjà pointée", vbOKOnly)
                            Else
                                Dim tempMsg3 As MsgBoxResult = MsgBox("Waratah Database is already pointed", vbOKOnly)
                            End If

                            For Each fich As FileData In allfiles
                                workdir = fich.Path
                            Next
                            SettingsModule.Settings.WaratahDbase = workdir
                            SettingsModule.Settings.Save()
                            If SettingsModule.Settings.UseFrench Then
                                LabDbLogMate.Text = "Cliquer ici"
                            Else
                                LabDbLogMate.Text = "Double clik here"
                            End If

                        ElseIf allfiles.Count = 0 Then
                            Dim tempMsg3 As MsgBoxResult = MsgBox("Waratahmate" & vbCrLf & _
                                                                  " Database has not been found" & vbCrLf & _
                                                                  "You can browse to search by your self", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)

                        ElseIf allfiles.Count > 1 Then
                            ' When there are several matches, as with LogMate, only a path
                            ' containing "SHARED" is taken. Otherwise the setting stays as it was.
                            For Each fich As FileData In allfiles
                                If fich.Path.ToUpper.Contains("Shared".ToUpper) Then
                                    workdir = fich.Path
                                    SettingsModule.Settings.WaratahDbase = workdir
                                    SettingsModule.Settings.Save()
                                    LabDbLogMate.Text = "Cliquer ici"
                                    Exit For
                                End If
                            Next
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, SettingsModule.Settings.NORMENIA_Version)
                    Finally
                        MainProgressBar.Visible = False
                    End Try
                End If
            End If


        ElseIf RadRenvalia.Checked Then
            ' Renvalia uses a folder rather than a database file, so Directory.Exists is the test.
            workdir = "C:\ZylGpsData\NORMENIA\Renvalia"
            ' An existing default folder is saved at once, without a dialog.
            If IO.Directory.Exists(workdir) Then
                SettingsModule.Settings.RenvaliaWorkDir = workdir
                SettingsModule.Settings.Save()
            Else
                workdir = "C:\ZylGpsData\NORMENIA\Renvalia"
                If IO.Directory.Exists(workdir) Then
                    SettingsModule.Settings.RenvaliaWorkDir = workdir
                    SettingsModule.Settings.Save()
                Else
                    ' The folder browser is the last resort. Cancelling exits the Sub before the
                    ' confirmation below, so no setting changes and the label keeps its text.
                    Using fbd As New FolderBrowserDialog
                        If IO.Directory.Exists(workdir) Then
                            fbd.SelectedPath = workdir
                        End If
                        Dim f As DialogResult = fbd.ShowDialog
                        If f = Windows.Forms.DialogResult.OK Then
                            workdir = fbd.SelectedPath
                            SettingsModule.Settings.RenvaliaWorkDir = workdir
                            SettingsModule.Settings.Save()
                        Else
                            Exit Sub
                        End If

                    End Using
                End If
            End If

            ' Reached with either the default folder or the one the user picked. The label then
            ' shows that folder path rather than a prompt.
            If IO.Directory.Exists(workdir) Then
                If SettingsModule.Settings.UseFrench Then
                    MsgBox("Répertoire d'échange des fichiers Renvalia ", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                Else
                    MsgBox("Renvalia File Exchange Repertory", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                End If
                LabDbLogMate.Text = workdir
            End If
        End If

    End Sub


    ''' <summary>
    ''' Each report sets Maximum to the latest total before changing Value, so the bar's range
    ''' follows the enumerator's count. DoEvents lets the form repaint and handle input while the
    ''' search is in progress.
    ''' </summary>
    Private Sub UpdateProgress(nbrfich As Integer, total As Integer)
        MainProgressBar.Maximum = total
        MainProgressBar.Value += nbrfich / total
        Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Only the file name without directory or extension is shown. For example,
    ''' "C:\a\b\logmate.mdb" shows as "logmate".
    ''' </summary>
    Private Sub ShowCurrentFile(nom As String)
        If SettingsModule.Settings.UseFrench Then
            Label1.Text = "Recherche de: " & Path.GetFileNameWithoutExtension(nom)
        Else
            Label1.Text = "Searching from: " & Path.GetFileNameWithoutExtension(nom)
        End If
        ' Refresh repaints the label right away instead of waiting for the next normal paint.
        Label1.Refresh()
    End Sub

    ''' <summary>
    ''' Double-clicking the label opens a file picker as a manual alternative to the search.
    ''' </summary>
    Private Sub BrowseLogMateDb(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabDbLogMate.DoubleClick
        Using f As New OpenFileDialog
            f.Filter = "Tout(*.*)|*.*"
            If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Select Case True runs the first case whose condition is True. Here that is only
                ' when the chosen file's name equals logmate.mdb ignoring case, so
                ' "D:\x\LOGMATE.MDB" is accepted and any other file is ignored without a message.
                Select Case True
                    Case Path.GetFileName(f.FileName).ToUpper = "logmate.mdb".ToUpper
                        SettingsModule.Settings.LogMateDbAse = f.FileName
                        SettingsModule.Settings.Save()
                        LabDbLogMate.Text = "Cliquer ici"
                End Select
            End If
        End Using
    End Sub

End Class
End Namespace
