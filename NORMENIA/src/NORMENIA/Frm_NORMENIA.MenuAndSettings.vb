' Handles the main map form's menu and toolbar events: zooming to the cached layers, distance
' measuring, new projects, the password-protected settings dialog, camera panels, zoom scale
' entry, GPS activation, deleting or re-flagging selected map features, brightness and frequency.
' Most handlers read and write the shared SettingsModule.Settings object and save it right after a
' change. ApplySettingsToControls turns those settings into control visibility and timer states.
' Map tools compete for Map1.MapAction, so several handlers clear it or uncheck the other tool
' buttons before installing their own. The delete and transfer-status map actions raise
' StatusChanged, which leads to the handlers that edit and save the selected rows.
Imports System.IO
Imports System.ComponentModel
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.WinForms
Imports Support

Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

#Region " Def des Events "

    ''' <summary>
    ''' Sets the map to the full extent of the largest feature source, then centres it on the
    ''' smallest one. Example with areas 50, 200, 10: the first layer seeds the running values at
    ''' 50, the second becomes the biggest at 200, and the third becomes the smallest at 10. The map
    ''' then shows the second layer's extent, centred on the third's. Any exception leaves the map
    ''' unchanged.
    ''' </summary>
    Private Sub ZoomToExtremeFeatureSources(sender As System.Object, e As System.EventArgs) Handles MnuZoomAll.Click

        Dim biggerLayer As FeatureSource = Nothing
        Dim smallerLayer As FeatureSource = Nothing
        Dim currentArea As Double
        Dim biggerArea As Double = 0
        Dim layerArea As Double = 0
        Dim smallerArea As Double = 0

        Try
            If Not (MobileCache1 Is Nothing) Then
                For Each layer As FeatureSource In MobileCache1.FeatureSources
                    ' Both running values start at zero, so the first layer's area seeds them.
                    ' smallerArea is seeded again whenever it is still zero, for example after a
                    ' layer with an empty extent.
                    If layerArea = 0 Then
                        layerArea = layer.FullExtent.Area
                    End If
                    If smallerArea = 0 Then
                        smallerArea = layer.FullExtent.Area
                    End If
                    currentArea = layer.FullExtent.Area
                    layerArea = layer.FullExtent.Area
                    If currentArea > biggerArea Then
                        biggerArea = currentArea
                        biggerLayer = layer
                    End If
                    ' The comparison is strict, so if the first layer is the smallest,
                    ' smallerLayer stays Nothing and only the extent is applied.
                    If layerArea < smallerArea Then
                        smallerArea = layerArea
                        smallerLayer = layer
                    End If

                Next

            End If
            If Not (biggerLayer Is Nothing) Then

                Dim e1 As Envelope = biggerLayer.FullExtent

                Dim e2 As Envelope = e1.Resize(0.1)

                Map1.Extent = e1
                If Not (smallerLayer Is Nothing) Then
                    Map1.CenterAt(smallerLayer.FullExtent.Center)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' sender is used late-bound, so it must be a control that exposes Checked and BackgroundImage.
    ''' The checked state borrows CreateWaypointsCheckBox's image as its visual cue.
    ''' </summary>
    Private Sub OnMesureCheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles But_Mesure.CheckStateChanged
        Try
            If sender.Checked Then
                System.Windows.Forms.Application.DoEvents()
                sender.BackgroundImage = CreateWaypointsCheckBox.BackgroundImage
            Else
                sender.BackgroundImage = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' When checked, the user picks between a GPS walk measure and an on-map measure. Unchecking
    ''' removes whatever map action is active.
    ''' </summary>
    Private Sub OnMeasureToggled(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles But_Mesure.Click
        If But_Mesure.Checked Then
            Dim CanCGPS As Boolean = False
            Dim ChoixMesure As New Frm_Choix_Mesure
            ChoixMesure.ShowDialog()
            CanCGPS = ChoixMesure.GpsSelected
            ChoixMesure.Dispose()
            System.GC.Collect()
            ' Initialize must run before Start, because it hands the map, the result label and the
            ' GPS connection to GpsDistanceMeasure.
            If CanCGPS Then
                ButTerminerMesure.Visible = True
                lblMesureGPS.Visible = True
                GpsDistanceMeasure.Initialize(Map1, lblMesureGPS, GpsConnection1)
                GpsDistanceMeasure.Start()
            Else
                ' Turning AutoPan off keeps the map from moving under the measuring tool. The
                ' other tool buttons are unchecked so only one tool looks active.
                Map1.MapAction = New MeasureMapAction
                Dim gsfMobGps As MobileGPS = _valvobexMobileMap.MobileGPS
                gsfMobGps.AutoPan = False
                ButPan.Checked = False
                But_Area.Checked = False
                btnCaptureWaypoint.Checked = False
                ButAddLineAbat.Checked = False
            End If
        Else
            Map1.MapAction = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Nothing happens without a valid licence. A cancelled dialog or a blank project name also
    ''' ends the method before any path is built.
    ''' </summary>
    Private Sub CreateNewProject(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuNew.Click


        If VALVOBEXLicense.LicenseManager.NewVerifValvobexLicence(True, True) = False Then
            Exit Sub
        End If


        Using frmNP As New FrmNewMap
            Dim resFrm As DialogResult = frmNP.ShowDialog
            If frmNP.Annuler Then Exit Sub
            If frmNP.ProjectName Is Nothing Then Exit Sub
            If frmNP.ProjectName.Trim = "" Then Exit Sub
            ' Each project gets its own folder named after it. For example, PathProjet
            ' "D:\Projets" with the name "Site1" opens "D:\Projets\Site1\Site1.gsfproj".
            Dim ProjFold As String = Path.Combine(SettingsModule.Settings.PathProjet, frmNP.ProjectName)
            Dim PathProj As String = Path.Combine(ProjFold, frmNP.ProjectName & ".gsfproj")
            OpenProject(PathProj)
        End Using
    End Sub

    ''' <summary>
    ''' Guarded by a password prompt. It clears the active map tool and reapplies the culture before
    ''' the settings dialog opens.
    ''' </summary>
    Private Sub ApplyMainFormSettings(sender As System.Object, e As System.EventArgs) Handles btnConfigGPS2.Click


        If SystemHelper.RequirePasswordDialog() = False Then
            Exit Sub
        End If

        Try
            Me.Map1.MapAction = Nothing
        Catch ex As Exception

        End Try

        SystemHelper.ApplyCultureSetting()
        Try

            ' The notice only appears on systems whose OS name lacks "XP" and only when the
            ' firewall check returns True. Failures of the check are ignored.
            If Not My.Computer.Info.OSFullName.ToUpper.Contains("XP") Then
                If IsFirewallEnabled() Then
                    If SettingsModule.Settings.UseFrench Then
                        Dim res As MsgBoxResult = MsgBox("Use XP OS to SBAS encryption type ", vbInformation, SettingsModule.Settings.NORMENIA_Version)
                    Else
                        Dim res As MsgBoxResult = MsgBox("Use XP OS to SBAS encryption type", vbInformation, SettingsModule.Settings.NORMENIA_Version)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try


        UpdatePowerButtonVisibility()

        ' These are the radio and IP settings before the dialog. ApplySettingsToControls compares
        ' them with the new values to announce a protocol that was just switched on.
        Dim protRadio As Boolean = SettingsModule.Settings.SendByRadio
        Dim proofIP As Boolean = SettingsModule.Settings.SendByIP
        Dim FrgcF As New FrmConfigGPS
        If Not MobileCache1 Is Nothing Then
            If Not MobileCache1.FeatureSources Is Nothing Then
                ' The dialog's layer list receives every feature source name in cache order. If no
                ' cache is loaded, the list stays empty.
                For cpt As Integer = 0 To MobileCache1.FeatureSources.Count - 1
                    FrgcF.ListCouche.Items.Add(MobileCache1.FeatureSources(cpt).Name)
                Next
            End If
        End If
        ' Any result other than Cancel redraws the GPS buffer at the saved default size. Controls
        ' are refreshed from the settings whatever the result.
        If Not (FrgcF.ShowDialog = DialogResult.Cancel) Then
            If Not (_valvobexMobileMap Is Nothing) Then
                _valvobexMobileMap.MobileGPS.ShowBuffer(SettingsModule.Settings.defaultBufferSize)
            End If

        End If
        FrgcF.Dispose()
        ApplySettingsToControls(protRadio, proofIP)

        System.GC.Collect()

    End Sub

    ''' <summary>
    ''' Shows, hides and starts what the settings govern, at start and after the settings dialog.
    ''' protRadio and proofIP are the radio and IP settings before the dialog: a message tells
    ''' when one of them has been switched on.
    ''' </summary>
    Private Sub ApplySettingsToControls(ByVal protRadio As Boolean, ByVal proofIP As Boolean)
        ButAddVoyage.Visible = SettingsModule.Settings.UsePanier
        ButCaptGeom.Visible = SettingsModule.Settings.CollectData
        ButHandTrace.Visible = SettingsModule.Settings.CollectData
        If Not ButCaptGeom.Visible Then
            ButCam.Visible = False
        End If

        'Init frequence text
        If SettingsModule.Settings.UseAbat Then
            btnFrequence.Text = SettingsModule.Settings.FreqAbat
            SettingsModule.Settings.Frequence = SettingsModule.Settings.FreqAbat
            SettingsModule.Settings.Save()
        ElseIf SettingsModule.Settings.UseTransp Then
            btnFrequence.Text = SettingsModule.Settings.FreqTrans
            SettingsModule.Settings.Frequence = SettingsModule.Settings.FreqTrans
            SettingsModule.Settings.Save()
        End If
        btnFrequence.Text = "F:" & SettingsModule.Settings.Frequence.ToString
        ButPlay.Visible = Not SettingsModule.Settings.CollectData
        ButStop.Visible = Not SettingsModule.Settings.CollectData
        If Not _valvobexMobileMap Is Nothing Then
            If Not _valvobexMobileMap.MobileGPS Is Nothing Then
                _valvobexMobileMap.MobileGPS.UpdateTrail()
            End If
        End If
        ButBrigthness.Visible = SettingsModule.Settings.SeeBrigthBut
        CboZoom.Visible = SettingsModule.Settings.showZoomcbo
        ButGPSPosi.Visible = SettingsModule.Settings.ShowGPSBut
        ' ViewButStop decides ButStop's final visibility, whatever CollectData set just before.
        ButStop.Visible = SettingsModule.Settings.ViewButStop
        MnuSweep.Visible = SettingsModule.Settings.UseSweep
        SystemHelper.LaunchPending = False
        btnTransferCloud.Visible = SettingsModule.Settings.UseFTPTansfer
        'Init timer rotation
        If SettingsModule.Settings.RotationAuto Then
            TimerRotation.Start()
            _rotationState = 1
        End If
        ChkGoto.Visible = SettingsModule.Settings.ShowGoto
        'Init other config
        If SettingsModule.Settings.UseMachTranfert Then
            If Not protRadio Then
                If SettingsModule.Settings.SendByRadio Then
                    If SettingsModule.Settings.UseFrench Then
                        MsgBox("Prot RS232 ", vbOKOnly, Nothing)
                    Else
                        Dim protRS2 As MsgBoxResult = MsgBox("Prot RS232", vbOKOnly, Nothing)
                    End If
                End If
            End If
            If Not proofIP Then
                If SettingsModule.Settings.SendByIP Then
                    Dim ipProto As MsgBoxResult = MsgBox("Prot IP enabled", vbOKOnly, Nothing)
                End If
            End If
        End If
        If ButPlay.Enabled Then
            LabIInfoRecord.Visible = True
        Else
            LabIInfoRecord.Visible = False
        End If

        butUserCfg.Visible = SettingsModule.Settings.SeeButConf
        ButOper.Visible = SettingsModule.Settings.SeeOpeBut
        ' These buttons share ButCam's position. ButCam, then chkIdentify, then ButStatScarif, are
        ' brought to front so the report button sits on top of the stack when visible.
        ButSuivieVol.Location = ButCam.Location
        ButCam.BringToFront()
        ButDoublepass.Visible = SettingsModule.Settings.AddDoubPBut
        ' Hiding the double-pass button also clears SystemHelper.ReadyFlag.
        If ButDoublepass.Visible = False Then
            SystemHelper.ReadyFlag = False
        End If
        MnuSendFTP.Enabled = SettingsModule.Settings.UseFTPTansfer
        chkIdentify.Location = ButCam.Location
        chkIdentify.BringToFront()
        chkIdentify.Visible = SettingsModule.Settings.UseButID

        ButStatScarif.Visible = SettingsModule.Settings.SeeRapScarif Or SettingsModule.Settings.StatFromHead
        ButStatScarif.Location = ButCam.Location
        ButStatScarif.BringToFront()
        ButPDF.Visible = SettingsModule.Settings.SeeButPDF

        ButVl.Visible = SettingsModule.Settings.SeeButVL
        If SettingsModule.Settings.StatFromHead Then
            LabOpeName.Visible = True
            LabOpeName.Text = SettingsModule.Settings.OperateurEnCours
        End If

        ' The automatic FTP timer follows the FTP setting both ways, so a setting turned off stops
        ' transfers already scheduled.
        If SettingsModule.Settings.UseFTPTansfer Then
            FtpTransferAuto.Start()
        Else
            FtpTransferAuto.Stop()
        End If

    End Sub

    ''' <summary>
    ''' With at least one camera listed, each call toggles the camera panel. A collapsed panel is
    ''' expanded and its camera stopped. An open panel is collapsed in data-collection mode, and the
    ''' camera is restarted. With no camera, Panel1 is forced open.
    ''' </summary>
    Private Sub RefreshCameraPanels()

        Try
            If CameraSelector.Items.Count > 0 Then
                _cameraEnabled = True
                If SpCont.Panel1Collapsed Then
                    SpCont.Panel1Collapsed = False
                    If CameraSelector.Items.Count > 0 Then
                        StopCamera()
                    End If
                Else
                    If SettingsModule.Settings.CollectData Then
                        SpCont.Panel1Collapsed = True
                        ' Windows shows the other panel when one collapses; Mono's SplitContainer doesn't.
                        SpCont.Panel2Collapsed = False
                    Else
                        SpCont.Panel2Collapsed = False
                    End If
                    If CameraSelector.Items.Count > 0 Then
                        StopCamera()
                        StartCamera()
                    End If
                End If
            Else
                SpCont.Panel1Collapsed = False
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only scales above 100 are applied and stored as ZoomFixe. Val reads the leading digits, so
    ''' an empty or non-numeric text gives 0 and is ignored.
    ''' </summary>
    Private Sub ApplyZoomFromComboBox(sender As System.Object, e As System.EventArgs) Handles CboZoom.DropDownClosed
        Try
            If Not CboZoom.Text = "" Then
                If Val(CboZoom.Text) > 100 Then
                    Map1.Scale = Val(CboZoom.Text)
                    SettingsModule.Settings.ZoomFixe = CboZoom.Text
                    SettingsModule.Settings.Save()
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rejects every key except digits and control keys such as Backspace, so the combo text stays
    ''' a whole number.
    ''' </summary>
    Private Sub AllowOnlyDigitsKeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles CboZoom.KeyPress
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ' Handles the CboZoom.Validating event. 
    Private Sub ValidateZoomText(ByVal sender As Object, ByVal e As CancelEventArgs) Handles CboZoom.Validating
        ' Any value under 100, including an empty text, is replaced by 500. Exactly 100 passes
        ' this check, but ApplyZoomFromComboBox still does not apply it.
        If Val(CboZoom.Text) < 100 Then
            CboZoom.Text = "500"
        End If
    End Sub

    ''' <summary>
    ''' The GPS timer starts even when no mobile map exists. Activation is skipped when the GPS is
    ''' already active, so repeated calls do not reconnect it.
    ''' </summary>
    Private Sub ActivateGpsTracking()
        timerGPS.Start()
        If _valvobexMobileMap Is Nothing Then Exit Sub

        Dim mobGps As MobileGPS = _valvobexMobileMap.MobileGPS

        If mobGps.IsActive Then
            Exit Sub
        Else

            Try

                Application.DoEvents()
                mobGps.ActivateGPS()
                ' The activated connection is shared with the satellite view and kept in
                ' GpsConnection1, which the GPS distance measure uses.
                GpsConnection1 = mobGps.Connection
                UscSatView1.Connection = GpsConnection1
                mobGps.AutoPan = True
                ' When the buffer is on by default, trails are hidden so only the buffer is drawn.
                ' Otherwise the buffer is hidden and the trail setting is left as it is.
                If SettingsModule.Settings.bufferOnByDefault Then
                    mobGps.ShowBuffer(SettingsModule.Settings.defaultBufferSize)
                    _valvobexMobileMap.MobileGPS.ShowTrails = False
                Else
                    mobGps.HideBuffer()
                End If
            Catch ex As Exception

            Finally
            End Try
            Try


                Map1.Invalidate()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Installs the delete tool the dialog asks for, waypoints before lines. If neither is chosen,
    ''' the map is left with no action, and the other tool buttons are unchecked in every case.
    ''' </summary>
    Private Sub OpenDeleteLineOrPointDialog(sender As System.Object, e As System.EventArgs) Handles btnDeleteWaypoint.Click
        If MobileCache1 Is Nothing Then Exit Sub
        Map1.MapAction = Nothing

        Dim FrgDelLa As New FrmDelLineorPoint
        FrgDelLa.FeatureCache = MobileCache1

        Dim ResultFrm As DialogResult = FrgDelLa.ShowDialog
        Dim IsWaypoingDelete As Boolean = FrgDelLa.DeleteWaypoints
        Dim IsLineDelete As Boolean = FrgDelLa.DeleteLines
        If IsWaypoingDelete Then
            Map1.MapAction = _deleteWaypointMapAction
        ElseIf IsLineDelete Then
            Map1.MapAction = _deleteLineMapAction
        End If

        But_Mesure.Checked = False
        But_Area.Checked = False
        btnCaptureWaypoint.Checked = False
        ButBrigthness.Checked = False
        FrgDelLa.Dispose()
        System.GC.Collect()
        Try
            Map1.Refresh()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Serves both delete map actions. Only status 1005 with a non-empty selection goes on to
    ''' confirmation and deletion.
    ''' </summary>
    Private Sub DeleteSelectedWaypoints(ByVal sender As Object, ByVal e As ESRI.ArcGIS.Mobile.WinForms.MapActionStatusChangedEventArgs) Handles _deleteWaypointMapAction.StatusChanged, _deleteLineMapAction.StatusChanged
        Try
            If (_deleteWaypointMapAction.SelectedFeatures Is Nothing) And (_deleteLineMapAction.SelectedFeatures Is Nothing) Then
                Exit Sub
            End If
            If Not (e.StatusId = 1005) Then Exit Sub
            Dim msg As String = ""
            Dim SeltDataTable As FeatureDataTable = Nothing
            If Not _deleteWaypointMapAction.SelectedFeatures Is Nothing Then
                If _deleteWaypointMapAction.SelectedFeatures.Count > 0 Then
                    SeltDataTable = _deleteWaypointMapAction.SelectedFeatures.Item(0)
                End If
            End If
            ' When both actions hold a selection, the line table replaces the waypoint table and
            ' is the one processed.
            If Not _deleteLineMapAction.SelectedFeatures Is Nothing Then
                If _deleteLineMapAction.SelectedFeatures.Count > 0 Then
                    SeltDataTable = _deleteLineMapAction.SelectedFeatures.Item(0)
                End If
            End If

            If SeltDataTable Is Nothing Then Exit Sub
            If SeltDataTable.Rows.Count = 1 Then
                msg = LocalizedStrings.unWaypointSupprime
            Else
                msg = SeltDataTable.Rows.Count.ToString & LocalizedStrings.waypointsSupprimes
            End If
            If MsgBox(msg, MsgBoxStyle.YesNo, "NORMENIA") = MsgBoxResult.No Then
                Exit Sub
            End If
            ' Rows are walked backwards so deleting a row does not shift the rows not yet visited.
            ' Rows whose Method is "Uploaded" are kept, while rows with a null Method are deleted.
            ' Each row's change is saved to the feature source as it is made.
            For i As Integer = SeltDataTable.Rows.Count - 1 To 0 Step -1
                Dim dr As FeatureDataRow = CType(SeltDataTable.Rows(i), FeatureDataRow)
                dr.BeginEdit()
                If Not IsDBNull(dr.Item("Method")) Then
                    If dr.Item("Method") <> "Uploaded" Then
                        dr.Delete()
                    End If
                Else
                    dr.Delete()
                End If
                dr.EndEdit()
                SeltDataTable.SaveInFeatureSource()
            Next
        Catch ex As Exception

        End Try
        Try
            Map1.Invalidate()
        Catch ex As Exception

        End Try
        btnDeleteWaypoint.Checked = False
    End Sub

    ''' <summary>
    ''' Each click adds 10 and applies the level. When it reaches 100, that value is applied
    ''' briefly, then reset to 0 and applied again. For example, from 90 the button shows 100, then
    ''' 0.
    ''' </summary>
    Private Sub AdjustBrightness(sender As System.Object, e As System.EventArgs) Handles ButBrigthness.Click
        _brightness += 10
        ButBrigthness.Text = _brightness.ToString
        ChangeBrigthness(CByte(_brightness))
        If Not (_brightness < 100) Then
            _brightness = 0
            ButBrigthness.Text = _brightness.ToString
            ChangeBrigthness(CByte(_brightness))
        End If
    End Sub

    ''' <summary>
    ''' After status 1005 with a selection, asks for a new transfer status. That value is written to
    ''' isTransfert on every row of the first selected table, and all rows are saved in one call.
    ''' </summary>
    Private Sub SetTransferPointStatus(ByVal sender As Object, ByVal e As ESRI.ArcGIS.Mobile.WinForms.MapActionStatusChangedEventArgs) Handles _changeTransfertPointStatusMapAction.StatusChanged
        If _changeTransfertPointStatusMapAction.SelectedFeatures Is Nothing Then Exit Sub

        If Not (e.StatusId = 1005) Then Exit Sub
        If _changeTransfertPointStatusMapAction.SelectedFeatures.Count = 0 Then Exit Sub


        Dim frmCt As New FrmSetTransertStatus
        frmCt.ShowDialog()
        If frmCt.Cancel Then
            Exit Sub
        End If
        Dim NewVal As String = frmCt.Value
        Dim SeltDataTable As FeatureDataTable = _changeTransfertPointStatusMapAction.SelectedFeatures.Item(0)
        For i As Integer = SeltDataTable.Rows.Count - 1 To 0 Step -1
            Dim dr As FeatureDataRow = CType(SeltDataTable.Rows(i), FeatureDataRow)
            dr.BeginEdit()
            dr.Item("isTransfert") = NewVal
            dr.EndEdit()
        Next
        Dim NbreUpdateRecord As Integer = SeltDataTable.SaveInFeatureSource()

        Try
            Map1.Invalidate()
        Catch ex As Exception

        End Try
        ButBrigthness.Checked = False
    End Sub

    ''' <summary>
    ''' Writes the DWORD 4 under TaskbarStateRevision. A failure is reported in a message box.
    ''' </summary>
    Private Sub SetRegistryFlagFour()
        Try

            My.Computer.Registry.SetValue("HKEY_LLORRODOR_ENGINEERINGCOMPUTER", "TaskbarStateRevision", 4, Microsoft.Win32.RegistryValueKind.DWord)
        Catch ex As Exception
            Dim res As MsgBoxResult = MsgBox(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Writes the DWORD 2 under the same value. Unlike SetRegistryFlagFour, failures are silent.
    ''' </summary>
    Private Sub SetRegistryFlagTwo()
        Try

            My.Computer.Registry.SetValue("HKEY_LLORRODOR_ENGINEERINGCOMPUTER", "TaskbarStateRevision", 2, Microsoft.Win32.RegistryValueKind.DWord)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Password-protected. Only an OK result stores the new frequency in the field of the active
    ''' mode. Settings.Frequence itself is updated the next time ApplySettingsToControls runs.
    ''' </summary>
    Private Sub EditFrequency(sender As System.Object, e As System.EventArgs) Handles btnFrequence.Click
        If Not SystemHelper.RequirePasswordDialog() Then

            Exit Sub
        End If
        Using frmC As New FrmFrequence
            ' The dialog opens in mode 0.
            frmC._mode = 0
            Dim RslFrm As DialogResult = frmC.ShowDialog
            If RslFrm <> DialogResult.OK Then Exit Sub
            btnFrequence.Text = LocalizedStrings.freq & frmC.Frequence.ToString
            If SettingsModule.Settings.UseAbat Then
                SettingsModule.Settings.FreqAbat = frmC.Frequence.ToString
            ElseIf SettingsModule.Settings.UseTransp Then
                SettingsModule.Settings.FreqTrans = frmC.Frequence.ToString
            End If
            SettingsModule.Settings.Save()
        End Using

    End Sub

    Private Sub CheckMobileGpsActive(sender As System.Object, e As System.EventArgs) Handles timerDebugCourse.Tick
        If _valvobexMobileMap Is Nothing Then Exit Sub
        Dim mgps As MobileGPS = _valvobexMobileMap.MobileGPS
        If mgps Is Nothing Then Exit Sub
        If mgps.IsActive = False Then Exit Sub
    End Sub
#End Region

End Class
End Namespace
