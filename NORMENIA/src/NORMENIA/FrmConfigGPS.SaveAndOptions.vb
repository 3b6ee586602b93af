' Copies the GPS configuration dialog's controls into My.MySettings.Default and persists them when
' the user saves, then closes the dialog with OK. The other handlers keep dependent controls
' consistent while the dialog is open, by enabling, disabling or forcing check boxes. They also
' open sub-dialogs (numeric input, frequency, password, folder browser) whose results are written
' into labels. The save handler later reads some of those labels, such as lblTrailLength and
' lblTrailPointsDistance, so they carry values between handlers. The archive folder choice is the
' exception: it is saved at once, so cancelling the dialog afterwards does not undo it.
Imports System.IO
Imports Microsoft.Win32

Namespace NORMENIA
Partial Public Class FrmConfigGPS
    Inherits System.Windows.Forms.Form

#Region "ET"

    ''' <summary>
    ''' Assigns every setting in memory, in order, then calls Save once at the end. An exception
    ''' thrown partway, for example by a Convert.ToInt32 call below, leaves Save unreached, so
    ''' nothing new is persisted.
    ''' </summary>
    Private Sub OnSaveSettingsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnregistrer.Click

        ' Repeats the rule from OnAddTraceChanged, so that gpsShowTrail is saved as True whenever
        ' AddTracetoMap is True, however the boxes reached their state.
        If ChkAddTrace.Checked = True Then
            chkTrails.Checked = True
        End If

        ' A failed validation returns before any setting is assigned, so nothing changes and the
        ' dialog stays open.
        If ValidatePortChoice() = False Then Exit Sub

        '******** GPS *******'
        If cboPorts.SelectedIndex >= 0 Then
            ' With no port selected, the previously saved port is kept. The baud rate below is
            ' cleared to "" instead.
            My.MySettings.Default.port = cboPorts.SelectedItem
        End If
        If cboBaudRates.SelectedIndex > -1 Then
            If cboBaudRates.SelectedItem.ToString <> "" Then
                My.MySettings.Default.baudrate = cboBaudRates.SelectedItem
            Else
                My.MySettings.Default.baudrate = ""
            End If
        Else
            My.MySettings.Default.baudrate = ""
        End If

        My.MySettings.Default.StartIntGPS = ChkStartIntGPS.Checked
        My.MySettings.Default.UseSettingPassWord = ChkUsePassword.Checked
        ' Stores the index, not the text, so the order of the CboJourArchive items defines what is
        ' saved. With no selection, -1 is stored.
        My.MySettings.Default.JourneArchivage = CboJourArchive.SelectedIndex
        My.MySettings.Default.UseAbat = RadAbat.Checked
        My.MySettings.Default.UseTransp = RadTrans.Checked
        ' Every "V" is removed from the text, not only a leading one: "V123" and "12V3" both
        ' become "123".
        My.MySettings.Default.NoAbbateuse = Replace(TxtIdAbat.Text, "V", "")
        My.MySettings.Default.NoTransporteur = Replace(TxtIdTransp.Text, "V", "")
        My.MySettings.Default.trailWidth = CboWithtrail.Text
        My.MySettings.Default.ScaleBarSize = CboScaleSize.Text


        ' The machine ID follows the role radio. Any state other than RadAbat checked takes the
        ' transporter box. If the chosen box is empty, the previous IdMAchine is kept.
        If RadAbat.Checked = True Then
            If TxtIdAbat.Text <> "" Then My.MySettings.Default.IdMAchine = Replace(TxtIdAbat.Text, "V", "")
        Else
            If TxtIdTransp.Text <> "" Then My.MySettings.Default.IdMAchine = Replace(TxtIdTransp.Text, "V", "")
        End If

        My.MySettings.Default.UseFrench = RadFrench.Checked

        My.MySettings.Default.UseArchAuto = ChkArchive.Checked
        ' The language is also written through SaveSetting to the per-user VB application registry
        ' area, next to the UseFrench setting.
        If RadFrench.Checked = True Then
            SaveSetting("JALBERIX", "Settings", "Language", "Fr")
        Else
            SaveSetting("JALBERIX", "Settings", "Language", "En")
        End If

        My.MySettings.Default.gpsShowTrail = chkTrails.Checked
        ' Both label texts must be integers, or Convert.ToInt32 throws. The trail-length and
        ' point-distance handlers below fill these labels from FrmNumericInput.
        My.MySettings.Default.gpsTrailMaxLength = System.Convert.ToInt32(lblTrailLength.Text)
        My.MySettings.Default.gpsTrailPointsDistance = System.Convert.ToInt32(lblTrailPointsDistance.Text)
        My.MySettings.Default.AddTracetoMap = ChkAddTrace.Checked
        My.MySettings.Default.SeeBrigthBut = ChkBrigth.Checked
        My.MySettings.Default.TransfertColor = cboType.Text
        ' NbJourWifi does not depend on any control; each save writes 1.
        My.MySettings.Default.NbJourWifi = 1
        My.MySettings.Default.showZoomcbo = ChkZoom.Checked
        My.MySettings.Default.UseMachTranfert = ChkUseMachTransfert.Checked
        My.MySettings.Default.SendByRadio = RadUseRadio.Checked
        My.MySettings.Default.SendByIP = RadUseTransfertIP.Checked
        My.MySettings.Default.ComTransferMach = CboPortRadio.Text


        My.MySettings.Default.XonXoff = radXonXoff.Checked

        My.MySettings.Default.ShowGoto = ChkButGoto.Checked
        My.MySettings.Default.ShowAngle = ChkAzimuth.Checked
        My.MySettings.Default.ShowGPSBut = ChkGPSBut.Checked

        My.MySettings.Default.SendData = ChkSendData.Checked
        My.MySettings.Default.ReceiveData = ChkReceiveData.Checked
        My.MySettings.Default.RadioManuel = RadSendManuel.Checked

        My.MySettings.Default.SeeOpeBut = ChkSeeOpe.Checked
        ' Val reads leading digits and stops at the first other character: "12 car" gives 12 and
        ' "abc" gives 0. Empty text keeps the previous value, and a failed assignment is
        ' swallowed.
        Try
            If CboCaracteres.Text <> "" Then
                My.MySettings.Default.CaractereAff = Val(CboCaracteres.Text)
            End If
        Catch ex As Exception

        End Try

        ' The arrow size is always 3.5 times the point size: 10/35, 20/70 and 30/105. Any other
        ' selection, including none, leaves both sizes unchanged.
        If cboCursorSize.SelectedItem = "Small" Then
            My.MySettings.Default.gpsPointSize = 10
            My.MySettings.Default.gpsArrowSize = 35
        ElseIf cboCursorSize.SelectedItem = "Biggest" Then
            My.MySettings.Default.gpsPointSize = 20
            My.MySettings.Default.gpsArrowSize = 70
        ElseIf cboCursorSize.SelectedItem = "Jumbo" Then
            My.MySettings.Default.gpsPointSize = 30
            My.MySettings.Default.gpsArrowSize = 105
        End If

        My.MySettings.Default.ViewButStop = ChkviewGPSStop.Checked
        My.MySettings.Default.ViewTrackPoint = ChkHideTrackPoint.Checked

        ' The sensor port is overwritten only when the list has items and a non-empty item is
        ' selected. Otherwise the previous port is kept.
        If cboPortsBluetoothSensor.Items.Count > 0 Then
            If cboPortsBluetoothSensor.SelectedItem IsNot Nothing Then
                If cboPortsBluetoothSensor.SelectedItem.ToString <> "" Then
                    My.MySettings.Default.BluetoothSensorPort = cboPortsBluetoothSensor.SelectedItem.ToString
                End If
            End If
        End If
        My.MySettings.Default.UseBluetoothSensor = chkUseBluetoothSensor.Checked
        ' baudradio is cleared on each save, whatever the dialog shows.
        My.MySettings.Default.baudradio = ""

        My.MySettings.Default.SeeButConf = ChkSeeConf.Checked
        My.MySettings.Default.UseSweep = ChkSweep.Checked
        My.MySettings.Default.AddSuiviCarte = ChkaddLog.Checked
        My.MySettings.Default.SendWpts = ChkSendWpts.Checked
        ' Val gives 0 for empty text. The KeyPress filter below restricts typed characters in this
        ' box to digits.
        My.MySettings.Default.NbLineToDel = Val(TxtNbLine.Text)
        My.MySettings.Default.DelLineAuto = ChkDeleteLine.Checked

        My.MySettings.Default.AddDoubPBut = ChkDoubPass.Checked

        'FTP
        My.MySettings.Default.ftpHost = txtFtpHost.Text
        '!!! Quand le port ftp n'est pas precisé mettre 22.
        Dim port As UInteger
        ' Examples: "2121" saves 2121, while "", "abc", "-5" and "0" all save 22. Negative text
        ' fails the UInteger parse, so it also falls back to 22.
        If UInteger.TryParse(txtFtpPort.Text, port) AndAlso port <> 0 Then
            My.MySettings.Default.ftpPort = CType(port, Integer)
        Else
            My.MySettings.Default.ftpPort = 22
        End If

        My.MySettings.Default.ftpUser = txtFtpUser.Text
        My.MySettings.Default.ftpPassword = txtFtpPassword.Text
        My.MySettings.Default.ftpDirectory = txtFtpLocation.Text
        My.MySettings.Default.UseButID = ChkUseId.Checked
        My.MySettings.Default.UseFTPTansfer = ChkUseFTP.Checked
        My.MySettings.Default.UseSecureFTP = ChkSFTP.Checked
        My.MySettings.Default.WinUpdate = ChkWinUpdate.Checked
        My.MySettings.Default.SendallPoint = chkAllPoint.Checked
        My.MySettings.Default.ArchiveWPTS = ChkArchiveWpts.Checked
        My.MySettings.Default.SeeRapScarif = ButSeeStatScarif.Checked
        My.MySettings.Default.SeeButPDF = ChkSeePDF.Checked
        My.MySettings.Default.SeeButVL = VlButtonCheckBox.Checked

        My.MySettings.Default.UseRadioIpTransfer = chkRadioTransferIP.Checked
        My.MySettings.Default.RadioTransferIp = txtRadioIpTransferAddress.Text
        ' Non-numeric port text keeps the previous port.
        Dim radioPort As Integer
        If Integer.TryParse(txtRadioIpTransferPort.Text, radioPort) Then My.MySettings.Default.RadioTransferPort = radioPort
        ' A ByRef property argument is copied back after the call, and a failed TryParse sets it
        ' to 0, so non-numeric sleep text saves 0.
        Integer.TryParse(txtIpTransferSleep.Text, My.MySettings.Default.IpTransferSleep)
        My.MySettings.Default.IpTransferTcp = radTCP.Checked
        My.MySettings.Default.StatFromHead = ChkstatFromHead.Checked
        My.MySettings.Default.UseWaratha = RadWaratha.Checked
        My.MySettings.Default.UseLogMax = RadLogmate.Checked
        My.MySettings.Default.UseRenvalia = RadRenvalia.Checked
        My.MySettings.Default.UseVirtualKB = ChkUseVKB.Checked

        My.MySettings.Default.DirMicroSD = LabCarteSD.Text
        My.MySettings.Default.UseMicroSD = ChkUseMSD.Checked
        My.MySettings.Default.SetToGPSTime = chkAjustTime.Checked
        My.MySettings.Default.FreqSendFTP = CboFTP_Hrs.Text
        My.MySettings.Default.FtpAuto = RadFTPAuto.Checked

        My.MySettings.Default.MsfTransReusi = ChkFtpReussi.Checked
        My.MySettings.Default.UsePanier = ChkUsePanier.Checked

        My.MySettings.Default.UseListMachine = chkUseMachineList.Checked

        ' Everything assigned above is persisted only here, then the window closes with OK, so the
        ' main window applies the saved settings.
        My.MySettings.Default.Save()

        ' Setting DialogResult before Close makes the caller's ShowDialog return OK. Cancel only
        ' closes, so the caller gets Cancel and this handler's assignments never happen.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without assigning settings. Values already saved by other handlers, such as ArchDir,
    ''' remain saved.
    ''' </summary>
    Private Sub OnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only characters for which Char.IsNumber is true reach the box. Every other key press,
    ''' control keys included, is discarded by setting Handled.
    ''' </summary>
    Private Sub OnNumericKeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtNbLine.KeyPress
        If Not Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Writes a DWORD named ThreadingModel under the given CLSID key in HKEY_CLASSES_ROOT. Any
    ''' failure, such as missing write rights, is shown to the user as its message text.
    ''' </summary>
    Private Sub OnSetRegistryFlagClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            My.Computer.Registry.SetValue("HKEY_CLASSES_ROOT\CLSID\{ADFDC1CD-1911-5F5A-B9C9-25691A282EB4}\InprocServer32", "ThreadingModel", 4, RegistryValueKind.DWord)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub OnPlaceholderClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Opens the per-user configuration. If that throws, it shows the file name, deletes that file
    ''' so the settings are rebuilt with defaults on the next start, tells the user in the chosen
    ''' language and exits the application. If the deletion or the message fails, only the error
    ''' text is shown and the application keeps running.
    ''' </summary>
    Private Sub RecoverCorruptConfig()
        Dim config As System.Configuration.Configuration
        Try
            config = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.PerUserRoamingAndLocal)
        Catch e As Exception
            Dim ConfException As System.Configuration.ConfigurationErrorsException
            ConfException = TryCast(e, System.Configuration.ConfigurationErrorsException)
            Dim myMessage As MsgBoxResult = MsgBox(ConfException.Filename, MsgBoxStyle.OkOnly)
            Try
                ' Delete your config file so the .Net framework can recreate it with default.
                File.Delete(ConfException.Filename)
                ' Tell MY_PROGRAM to restart to reload up to date config file.
                If My.MySettings.Default.UseFrench = True Then
                    Dim myMessage2 As MsgBoxResult = MsgBox("Le fichier de configuration est endommagé, NORMENIA va redémarrer et revenir à ces réglages par defaut.", MsgBoxStyle.Information, "Erreur de configuration")
                Else
                    Dim myMessage2 As MsgBoxResult = MsgBox("The configuration was corrupt, and has been erased.  Please restart NORMENIA and reconfigure your settings.", MsgBoxStyle.Information, "Configuration Corrupt")
                End If

                Application.Exit()
            Catch ex As Exception
                ' Probably file access rights error.
                Dim myMessage3 As MsgBoxResult = MsgBox(ex.Message)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Starts the system console. The Finally block restores file-system redirection even when
    ''' Process.Start throws, but only if disabling succeeded; OldValue carries the state between
    ''' the two calls.
    ''' </summary>
    Private Sub OnOpenHelpClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowKeyboard.Click
        Try
            Try
                Dim value As String = "C:\Windows\System32\mmc.exe"
                Dim OldValue As Long = 0

                ' Disable Wow64FsRedirection so that the 64-bit system folder is used.
                Dim isDisabled As Boolean = Wow64DisableWow64FsRedirection(OldValue)
                Try
                    Dim prs As Process = Process.Start(value)
                Finally
                    If isDisabled Then RevertFsRedirection(OldValue)
                End Try

            Catch ex As Exception
                Try

                Catch ex2 As Exception

                End Try
                ' Rethrows so the outer Catch shows the localized error. This also skips the Focus
                ' call.
                Throw
            End Try

            ' Focus returns to the feller ID box only when the start succeeded; start errors are
            ' passed on to the message below.
            Dim test As Boolean = TxtIdAbat.Focus()

        Catch ex3 As Exception
            If My.MySettings.Default.UseFrench = True Then
                Dim myMessage As MsgBoxResult = MsgBox("Erreur lors de l'ouverture de l'application.")
            Else
                Dim myMessage As MsgBoxResult = MsgBox("Error while opening the application.")
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Requires the password first. Mode 1 selects the felling frequency. The label is rewritten
    ''' from frequence.Frequence whatever the dialog result, so cancelling still shows the dialog's
    ''' current value.
    ''' </summary>
    Private Sub OnAbatFrequencyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabFreqAba.Click
        If Support.SystemHelper.RequirePasswordDialog() = False Then Exit Sub

        Using frequence As New FrmFrequence
            frequence._mode = 1
            Dim result As DialogResult = frequence.ShowDialog()
            LabFreqAba.Text = Support.LocalizedStrings.freq & frequence.Frequence.ToString()
        End Using

    End Sub

    ''' <summary>
    ''' Same flow as the felling frequency, but with mode 2, and the result goes to LabFreqTrans.
    ''' </summary>
    Private Sub OnTransferFrequencyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabFreqTrans.Click

        If Support.SystemHelper.RequirePasswordDialog() = False Then Exit Sub

        Using frequence As New FrmFrequence

            frequence._mode = 2
            Dim result As DialogResult = frequence.ShowDialog()
            LabFreqTrans.Text = Support.LocalizedStrings.freq & frequence.Frequence.ToString()
        End Using

    End Sub

#End Region

    ''' <summary>
    ''' The browser starts at the current folder only when it exists. On OK, ArchDir is saved
    ''' immediately, independent of the save button.
    ''' </summary>
    Private Sub OnBrowseArchiveDirClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFolder.Click
        Using dlg As New FolderBrowserDialog

            If lblArchiveDir.Text <> "" Then
                If System.IO.Directory.Exists(lblArchiveDir.Text) = True Then
                    dlg.SelectedPath = lblArchiveDir.Text
                End If
            End If

            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                lblArchiveDir.Text = dlg.SelectedPath
                My.MySettings.Default.ArchDir = dlg.SelectedPath
                My.MySettings.Default.Save()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Runs on each change of ChkStartIntGPS, not on a click. While _isDirty is True no message
    ''' appears; otherwise the message explains where GPS applications are started, with the version
    ''' setting as its title.
    ''' </summary>
    Private Sub OnShowVersionClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkStartIntGPS.CheckedChanged

        If _isDirty = True Then
            Exit Sub
        Else
            If My.MySettings.Default.UseFrench = True Then
                Dim myMessage As MsgBoxResult = MsgBox("A partir du Menu Config GPS/Connexion au GPS vous pouvez démarrer une application GPS" & vbCrLf & "Dans ce même menu vous pourrez quitter, fermer et redémarrer l'application GPS", MsgBoxStyle.Information, My.MySettings.Default.NORMENIA_Version)
            Else
                MsgBox("In the menu Config GPS/Connexion GPS you can start a new GPS application" & vbCrLf & "In the same menu you can close and exit and restart the GPS application", MsgBoxStyle.Information, My.MySettings.Default.NORMENIA_Version)
            End If
        End If

    End Sub


    ''' <summary>
    ''' _passwordPending is set before the dialog is shown. The result is not used, and the form is
    ''' disposed right after it closes.
    ''' </summary>
    Private Sub OnPasswordClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButPassWord.Click
        Dim frm As New FrmPasssWord
        frm._passwordPending = True
        Dim button As DialogResult = frm.ShowDialog
        frm.Dispose()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Seeds the input with the current label value, which must be an integer, or Convert.ToInt32
    ''' throws before the form exists. Afterwards the label takes frm.Value whatever the dialog
    ''' result, and the save handler later stores it as gpsTrailMaxLength.
    ''' </summary>
    Private Sub OnTrailLengthClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModifyTrailLength.Click

        Dim frm As New FrmNumericInput(System.Convert.ToInt32(lblTrailLength.Text))

        Try
            Dim result As DialogResult = frm.ShowDialog
            lblTrailLength.Text = frm.Value.ToString
        Finally
            If frm IsNot Nothing Then frm.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the trail length; the save handler stores this label as gpsTrailPointsDistance.
    ''' </summary>
    Private Sub OnTrailPointsDistanceClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModifyTrailPointsDistance.Click

        Dim frm As New FrmNumericInput(System.Convert.ToInt32(lblTrailPointsDistance.Text))

        Try
            Dim result As DialogResult = frm.ShowDialog
            lblTrailPointsDistance.Text = frm.Value.ToString
        Finally
            If frm IsNot Nothing Then frm.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' CboPortRadio is also driven by RadUseRadio in OnTransferModeChanged, so its state follows
    ''' whichever of these events ran last.
    ''' </summary>
    Private Sub OnUseMachTransfertChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkUseMachTransfert.CheckedChanged
        GrpTransfert.Enabled = ChkUseMachTransfert.Checked
        GrpModeTr.Enabled = ChkUseMachTransfert.Checked
        CboPortRadio.Enabled = ChkUseMachTransfert.Checked

    End Sub

#Region "transfert par radio "
    ''' <summary>
    ''' The radio port and protocol group only apply to radio. Send, receive and mode apply when
    ''' either radio or IP transfer is selected. The same three lines also run on the IP radio's
    ''' change, so the state is right whichever radio event fires last.
    ''' </summary>
    Private Sub OnTransferModeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadUseRadio.CheckedChanged
        CboPortRadio.Enabled = RadUseRadio.Checked
        GrpProto.Enabled = RadUseRadio.Checked
        ChkSendData.Enabled = RadUseRadio.Checked Or RadUseTransfertIP.Checked
        ChkReceiveData.Enabled = RadUseRadio.Checked Or RadUseTransfertIP.Checked
        GrpModeTr.Enabled = RadUseRadio.Checked Or RadUseTransfertIP.Checked

    End Sub

    Private Sub UpdateTransferControls(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadUseTransfertIP.CheckedChanged
        ChkSendData.Enabled = RadUseRadio.Checked Or RadUseTransfertIP.Checked
        ChkReceiveData.Enabled = RadUseRadio.Checked Or RadUseTransfertIP.Checked
        GrpModeTr.Enabled = RadUseRadio.Checked Or RadUseTransfertIP.Checked

    End Sub


    ''' <summary>
    ''' Only delegates to LaunchExternalTool; nothing is read or saved here.
    ''' </summary>
    Private Sub OnRefreshStateClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOpenDevice.Click

        LaunchExternalTool()

    End Sub


#End Region

    ''' <summary>
    ''' Unchecking the trace disables ChkHideTrackPoint and forces it checked, so ViewTrackPoint
    ''' saves True. Checking the trace also turns the trail on.
    ''' </summary>
    Private Sub OnAddTraceChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkAddTrace.CheckedChanged
        If ChkAddTrace.Checked = True Then
            ChkHideTrackPoint.Enabled = True
            chkTrails.Checked = True
        Else
            ChkHideTrackPoint.Enabled = False
            ChkHideTrackPoint.Checked = True
        End If
    End Sub


    ''' <summary>
    ''' Trace: checking the box when IsSupported returns False sets it back to False. That raises
    ''' this handler again, which disables the combo, and the outer call then sets Enabled to False
    ''' again.
    ''' </summary>
    Private Sub OnArchiveCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkArchive.CheckedChanged

        If ChkArchive.Checked = True AndAlso Support.SystemHelper.IsSupported() = False Then
            ChkArchive.Checked = False
        End If

        CboJourArchive.Enabled = ChkArchive.Checked

    End Sub

    ''' <summary>
    ''' The sweep option is only editable for the transporter role, but its checked state is saved
    ''' as UseSweep in either role.
    ''' </summary>
    Private Sub OnTransSweepChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadTrans.CheckedChanged
        ChkSweep.Enabled = RadTrans.Checked
    End Sub

End Class
End Namespace
