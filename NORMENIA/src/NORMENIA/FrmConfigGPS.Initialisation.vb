' Fills the GPS configuration form from the stored Settings when it opens, and checks that the
' serial ports picked for the GPS, the transfer radio and the Bluetooth sensor do not clash. On
' load, LoadSettingsIntoControls copies each setting into its control. It first has
' RefreshSerialPorts rebuild the three port lists from the ports present on the machine, so the
' saved port values can be shown against filled lists. Loading also corrects and saves some
' settings: the FTP frequency is capped at 12, and the accelerometer is turned off depending on
' the OS version. ValidatePortChoice compares the texts of the three port combo boxes and stops at
' the first clash.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports System.Resources
Imports System.IO
Imports System.IO.Ports

Imports TouchKeyboard
Imports Microsoft.VisualBasic.Compatibility
Imports Support


Namespace NORMENIA
Partial Public Class FrmConfigGPS
    Inherits System.Windows.Forms.Form

#Region "Initialisations"

    ''' <summary>
    ''' Controls are filled before the virtual keyboard hooks the form, and TabPage7 is removed on
    ''' every load even though its controls were filled too.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load

        LoadSettingsIntoControls()

        Lab_Err_Sca.Text = ResourceStrings.GetString(29714) & SystemHelper.RetryCount.ToString

        If Settings.UseVirtualKB Then

            ' Any exception from HandleForm is swallowed, so the form still opens, only without
            ' the virtual keyboard.
            Try
                TouchKeyboard.TouchKeyboard.HandleForm(Me)

            Catch ex As Exception

            End Try

        End If
        TabControl1.TabPages.Remove(TabPage7)
        ' The IP transfer radio is disabled here, but its Checked state is still loaded from
        ' Settings.SendByIP.
        RadUseTransfertIP.Enabled = False

    End Sub

    'Function to intialize this form
    Function LoadSettingsIntoControls() As Boolean
        ' RecoverCorruptConfig runs before any Settings value is read, so every control below
        ' shows whatever state it leaves behind.
        RecoverCorruptConfig()
        ' _isDirty stays True only until the archive day is selected; every assignment after that
        ' runs with it False.
        _isDirty = True

        ' The port lists must exist before the radio and sensor combo boxes get their saved text
        ' and before the GPS port is selected.
        RefreshSerialPorts()

        ChkStartIntGPS.Checked = Settings.StartIntGPS
        ChkUseMSD.Checked = Settings.UseMicroSD
        ChkUsePassword.Checked = Settings.UseSettingPassWord

        RadAbat.Checked = Settings.UseAbat
        RadTrans.Checked = Settings.UseTransp

        TxtIdAbat.Text = Settings.NoAbbateuse
        TxtIdTransp.Text = Settings.NoTransporteur

        LabFreqAba.Text = ResourceStrings.GetString(29775) & Settings.FreqAbat
        LabFreqTrans.Text = ResourceStrings.GetString(29775) & Settings.FreqTrans

        ChkArchive.Checked = Settings.UseArchAuto
        CboJourArchive.Enabled = ChkArchive.Checked
        lblArchiveDir.Text = Settings.ArchDir
        RadFrench.Checked = Settings.UseFrench
        RadEnglish.Checked = Not Settings.UseFrench
        ' The saved value is used directly as an index, so it must be -1 or a valid item index, or
        ' the setter throws ArgumentOutOfRangeException.
        CboJourArchive.SelectedIndex = Settings.JourneArchivage
        _isDirty = False

        chkTrails.Checked = Settings.gpsShowTrail
        lblTrailLength.Text = Settings.gpsTrailMaxLength.ToString
        ChkBrigth.Checked = Settings.SeeBrigthBut
        lblTrailPointsDistance.Text = Settings.gpsTrailPointsDistance.ToString
        CboCaracteres.Text = Settings.CaractereAff.ToString
        cboType.Text = Settings.TransfertColor
        ChkZoom.Checked = Settings.showZoomcbo

        ChkUseMachTransfert.Checked = Settings.UseMachTranfert
        RadUseRadio.Checked = Settings.SendByRadio
        RadUseTransfertIP.Checked = Settings.SendByIP
        CboPortRadio.Text = Settings.ComTransferMach
        radXonXoff.Checked = Settings.XonXoff
        ChkSendData.Checked = Settings.SendData
        ChkReceiveData.Checked = Settings.ReceiveData
        ChkButGoto.Checked = Settings.ShowGoto
        ChkAzimuth.Checked = Settings.ShowAngle
        ChkGPSBut.Checked = Settings.ShowGPSBut
        RadSendManuel.Checked = Settings.RadioManuel
        RadSendAuto.Checked = Not Settings.RadioManuel
        CboWithtrail.Text = Settings.trailWidth.ToString
        CboScaleSize.Text = Settings.ScaleBarSize.ToString

        ChkHideTrackPoint.Checked = Settings.ViewTrackPoint
        ChkAddTrace.Checked = Settings.AddTracetoMap
        ChkviewGPSStop.Checked = Settings.ViewButStop
        cboPortsBluetoothSensor.Text = Settings.BluetoothSensorPort
        chkUseBluetoothSensor.Checked = Settings.UseBluetoothSensor

        ChkUseVKB.Checked = Settings.UseVirtualKB
        ChkSeeConf.Checked = Settings.SeeButConf
        ChkSeeOpe.Checked = Settings.SeeOpeBut
        ChkSendWpts.Checked = Settings.SendWpts
        ' Only sizes 10, 20 and 30 map to an entry; any other size leaves the cursor size
        ' selection as it was.
        If Settings.gpsPointSize = 10 Then
            cboCursorSize.SelectedItem = ResourceStrings.GetString(29790)
        ElseIf Settings.gpsPointSize = 20 Then
            cboCursorSize.SelectedItem = ResourceStrings.GetString(29803)
        ElseIf Settings.gpsPointSize = 30 Then
            cboCursorSize.SelectedItem = ResourceStrings.GetString(29814)
        End If


        ChkSweep.Checked = Settings.UseSweep
        ChkaddLog.Checked = Settings.AddSuiviCarte
        ChkDeleteLine.Checked = Settings.DelLineAuto
        TxtNbLine.Text = Settings.NbLineToDel.ToString
        ChkDoubPass.Checked = Settings.AddDoubPBut

        LabCarteSD.Text = Settings.DirMicroSD
        ' Directory.Exists returns False for an empty or missing path, so either case turns the
        ' label red.
        If Directory.Exists(lblArchiveDir.Text) = False Then
            lblArchiveDir.BackColor = Color.Red

        End If

        If Directory.Exists(LabCarteSD.Text) = False Then
            LabCarteSD.BackColor = Color.Red

        End If

        txtFtpHost.Text = Settings.ftpHost
        txtFtpPort.Text = Settings.ftpPort.ToString
        txtFtpUser.Text = Settings.ftpUser
        txtFtpPassword.Text = Settings.ftpPassword
        txtFtpLocation.Text = Settings.ftpDirectory
        ChkUseFTP.Checked = Settings.UseFTPTansfer
        GrpFTP.Text = ResourceStrings.GetString(29837) & Settings.FTPInfo_Client
        ChkSFTP.Checked = Settings.UseSecureFTP
        ChkUseId.Checked = Settings.UseButID
        ChkWinUpdate.Checked = Settings.WinUpdate
        chkAllPoint.Checked = Settings.SendallPoint
        ChkArchiveWpts.Checked = Settings.ArchiveWPTS

        ButSeeStatScarif.Checked = Settings.SeeRapScarif
        ChkSeePDF.Checked = Settings.SeeButPDF
        VlButtonCheckBox.Checked = Settings.SeeButVL
        chkRadioTransferIP.Checked = Settings.UseRadioIpTransfer
        txtRadioIpTransferAddress.Text = Settings.RadioTransferIp
        txtRadioIpTransferPort.Text = CStr(Settings.RadioTransferPort)
        txtIpTransferSleep.Text = CStr(Settings.IpTransferSleep)
        radTCP.Checked = Settings.IpTransferTcp
        radUDP.Checked = Not Settings.IpTransferTcp

        ' Only one database is shown, checked in the order LogMax, Waratha, Renvalia. When its file
        ' is missing, the label keeps its existing text.
        If Settings.UseLogMax Then
            If IO.File.Exists(Settings.LogMateDbAse) Then
                LabDbLogMate.Text = ResourceStrings.GetString(29866)
            End If
        ElseIf Settings.UseWaratha Then
            If IO.File.Exists(Settings.WaratahDbase) Then
                LabDbLogMate.Text = ResourceStrings.GetString(29947)
            End If
        ElseIf Settings.UseRenvalia Then
            If IO.File.Exists(Settings.RenvaliaDbase) Then
                LabDbLogMate.Text = Settings.RenvaliaWorkDir
            End If
        End If

        ChkstatFromHead.Checked = Settings.StatFromHead
        RadWaratha.Checked = Settings.UseWaratha
        RadLogmate.Checked = Settings.UseLogMax
        RadRenvalia.Checked = Settings.UseRenvalia
        chkAjustTime.Checked = Settings.SetToGPSTime

        ' CDbl needs numeric text. A saved "24" becomes "12" and is saved at once, so the cap
        ' persists even if the form is closed without saving.
        If CDbl(Settings.FreqSendFTP) > 12 Then
            Settings.FreqSendFTP = CStr(12)
            Settings.Save()
        End If
        CboFTP_Hrs.Text = Settings.FreqSendFTP
        RadFTPAuto.Checked = Settings.FtpAuto
        RadFtpManuel.Checked = Not Settings.FtpAuto
        ChkFtpReussi.Checked = Settings.MsfTransReusi
        ChkUsePanier.Checked = Settings.UsePanier

        ' Only an OS version string starting with resource string 30034 keeps the accelerometer
        ' setting; any other version turns it off and saves.
        If Environment.OSVersion.Version.ToString.StartsWith(ResourceStrings.GetString(30034)) Then
        Else
            Settings.UseAccelerometer = False
            Settings.Save()
        End If


        cboBaudRates.SelectedItem = Settings.baudrate
        chkUseMachineList.Checked = Settings.UseListMachine

        Return True
    End Function

    ''' <summary>
    ''' Fills the GPS, radio and sensor port lists from the serial ports present now, and selects
    ''' the saved GPS port. Called on load and again after the port list dialog. Always True.
    ''' </summary>
    Private Function RefreshSerialPorts() As Boolean
        Dim tabNomPort() As String = System.IO.Ports.SerialPort.GetPortNames()

        ' All three lists are cleared, so calling this again after the port dialog does not add
        ' the entries twice.
        cboPorts.Items.Clear()
        CboPortRadio.Items.Clear()
        cboPortsBluetoothSensor.Items.Clear()
        Dim sPort As String
        For Each sPort In tabNomPort
            ' Each name is upper-cased and resource string 29759 is removed, leaving the text that
            ' Val turns into a number.
            sPort = Replace(sPort.ToUpper, ResourceStrings.GetString(29759), "")
            ' A number above 40 is reduced to the leading digits that Val reads, so "47" stays 47.
            ' Nothing here removes duplicates.
            If Val(sPort) > 40 Then
                sPort = Val(sPort).ToString
            End If
            ' cboPorts holds bare numbers at this point, while the sensor list gets the prefixed
            ' names in GetPortNames order.
            Dim I As Integer = cboPorts.Items.Add(Val(sPort).ToString)
            Dim I2 As Integer = cboPortsBluetoothSensor.Items.Add(ResourceStrings.GetString(29759) & Val(sPort).ToString)
        Next
        ' Sorting compares text, so the items "3", "10" and "2" end up ordered "10", "2", "3".
        cboPorts.Sorted = True

        ' Each sorted GPS item gets resource string 29759 back in front and is copied, so the
        ' radio list follows the GPS list's sorted order.
        For i = 0 To cboPorts.Items.Count - 1
            cboPorts.Items(i) = ResourceStrings.GetString(29759) & cboPorts.Items(i).ToString
            Dim radioIndex As Integer = CboPortRadio.Items.Add(cboPorts.Items(i).ToString)
        Next
        ' Remove does nothing when the entry is absent. The entry is then inserted at the top of
        ' the GPS list only, so the radio and sensor lists never offer it.
        CboPortRadio.Items.Remove(ResourceStrings.GetString(29766))
        cboPortsBluetoothSensor.Items.Remove(ResourceStrings.GetString(29766))

        cboPorts.Items.Insert(0, ResourceStrings.GetString(29766))
        ' The saved port is normalized so that a bare number such as "4" matches a prefixed item.
        cboPorts.SelectedItem = NormalizePortName(Settings.port)

        Return True
    End Function

    ''' <summary>
    ''' Adds resource string 29759 in front only when an upper-cased copy of the input does not
    ''' contain it; input that already contains it comes back unchanged.
    ''' </summary>
    Private Function NormalizePortName(ByVal _String As String) As String
        NormalizePortName = _String

        If _String.ToUpper.Contains(ResourceStrings.GetString(29759)) = False Then
            NormalizePortName = ResourceStrings.GetString(29759) & _String
        End If

    End Function

    ''' <summary>
    ''' Runs only when machine transfer is on and the radio or the sensor is in use, comparing
    ''' displayed texts. It returns False after one message on the first clash: radio against GPS,
    ''' then sensor against radio (only when the radio is used), then sensor against GPS.
    ''' </summary>
    Private Function ValidatePortChoice() As Boolean
        If ChkUseMachTransfert.Checked Then
            If (RadUseRadio.Checked Or chkUseBluetoothSensor.Checked) Then
                If RadUseRadio.Checked Then
                    If CboPortRadio.Text = cboPorts.Text Then
                        If Settings.UseFrench Then
                            MsgBox(ResourceStrings.GetString(30037), MsgBoxStyle.Information, Settings.NORMENIA_Version)
                        Else
                            MsgBox(ResourceStrings.GetString(30164), MsgBoxStyle.Information, Settings.NORMENIA_Version)
                        End If
                        Return False
                    End If
                End If

                If chkUseBluetoothSensor.Checked Then
                    If RadUseRadio.Checked Then
                        If CboPortRadio.Text = cboPortsBluetoothSensor.Text Then
                            If Settings.UseFrench Then
                                MsgBox(ResourceStrings.GetString(30249), MsgBoxStyle.Information, Settings.NORMENIA_Version)
                            Else
                                MsgBox(ResourceStrings.GetString(30411), MsgBoxStyle.Information, Settings.NORMENIA_Version)
                            End If
                            Return False
                        End If
                    End If

                    ' The sensor is checked against the GPS whether or not the radio is chosen,
                    ' and this clash shows the same messages as the radio against GPS clash.
                    If cboPortsBluetoothSensor.Text = cboPorts.Text Then
                        If Settings.UseFrench Then
                            MsgBox(ResourceStrings.GetString(30037), MsgBoxStyle.Information, Settings.NORMENIA_Version)
                        Else
                            MsgBox(ResourceStrings.GetString(30164), MsgBoxStyle.Information, Settings.NORMENIA_Version)
                        End If
                        Return False
                    End If
                End If

            End If
        End If

        ' Also reached when machine transfer is off, or when neither the radio nor the sensor is
        ' selected.
        Return True

    End Function

#End Region

End Class
End Namespace
