Imports Support

Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

#Region "Transfers"

    ''' <summary>
    ''' Carries the count of one OnLocationSent to the UI thread (LocationSent invokes
    ''' UpdateRadioCount there): it is added to the lines sent since the last send started
    ''' (_radioSendCount) and shown on ButSendRadio.
    ''' </summary>
    Private Class RadioCounter
        Public Owner As Frm_NORMENIA
        Public Increment As Integer

        Public Sub UpdateRadioCount()
            Owner._radioSendCount += Increment
            Owner.ButSendRadio.Text = Owner._radioSendCount.ToString
        End Sub
    End Class

    ''' <summary>
    ''' Shows on ButTReceiveWifi the number of positions received since the last import, as
    ''' CheckTCPIN does.
    ''' </summary>
    Private Sub UpdateWifiReceiveText()
        ButTReceiveWifi.Text = _receivedLocationCount.ToString
    End Sub

    Private Sub RefreshWifiReceiveText()
        UpdateWifiReceiveText()
    End Sub

    ''' <summary>
    ''' LblWifiError (set by SetWifiErrorText) is shown only while it holds a message.
    ''' </summary>
    Private Sub RefreshWifiStatus()
        LblWifiError.Visible = (LblWifiError.Text <> "")
        LblWifiError.Refresh()
    End Sub

    ''' <summary>
    ''' Notice after a successful FTP send, in the red label over the map.
    ''' </summary>
    Private Sub ShowTransferCompleted()
        If SettingsModule.Settings.UseFrench Then
            lblTransferCompleted.Text = "Transfert des données terminé " & Now.ToString("HH:mm")
        Else
            lblTransferCompleted.Text = "Transfer done " & Now.ToString("HH:mm")
        End If
        lblTransferCompleted.AutoSize = True
        lblTransferCompleted.Visible = True
        lblTransferCompleted.BringToFront()
    End Sub

    ''' <summary>
    ''' Automatic send (RadioManuel off), run after each archive cycle: the recent points go to the
    ''' other machines as ButSendRadio sends them by hand, by radio first, by IP when radio sending
    ''' is off. Day 0 is read as one day by ExportRecentPoints.
    ''' </summary>
    Private Sub initActivity(ByVal InclusionPts As Boolean, ByVal Day As Integer)
        If SettingsModule.Settings.SendByRadio Then
            Pass_to_radio(InclusionPts, Day)
        Else
            If SettingsModule.Settings.SendByIP Then
                Pass_to_wifi(InclusionPts, Day)
            End If
        End If
    End Sub

#End Region

#Region "Start"

    ''' <summary>
    ''' Sets going what the window tears down on closing (OnFormClosing) or handles elsewhere: the
    ''' error log, the Wi-Fi error text, the automatic save, the serial and IP links between
    ''' machines, the scarifier sensor, the camera list, the basket badge, and the controls that
    ''' follow the settings.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AddHandler Application.ThreadException, AddressOf LogThreadException
        AddHandler WifiTransferFacade.ErrorOccurred, AddressOf SetWifiErrorText
        AddHandler Panier.CurrentPanierCountChanged, AddressOf RefreshAddVoyageButton

        Try
            If System.Environment.OSVersion.Version.ToString.StartsWith(My.Resources.Str_OsVerion) Then
                If SettingsModule.Settings.ModeFullScreen Then ShowWindow(_windowHandle, 0)
            End If
        Catch ex As Exception
        End Try

        ApplySettingsToControls(SettingsModule.Settings.SendByRadio, SettingsModule.Settings.SendByIP)

        If SettingsModule.Settings.UseMachTranfert Then
            InitTargetDevisXP()
            ' A missing or invalid RadioTransferIp is shown, and the rest of the start goes on.
            Try
                InitTargetDevisXPWifi()
            Catch ex As ApplicationException
                MsgBox(ex.Message, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            End Try
        End If

        If SettingsModule.Settings.UseBluetoothSensor Then
            SacrificatorSensor.NoSignalLabel = lblAucunSignal
            SacrificatorSensor.OnDataLabel = lblScarificateurDataReceived
            SacrificatorSensor.Start(SettingsModule.Settings.BluetoothSensorPort)
        End If

        ' The combo box lists the cameras in the order of _videoDevices (StartCamera indexes one
        ' by the other); the saved choice is selected again when it still exists.
        _videoDevices = New AForge.Video.DirectShow.FilterInfoCollection(AForge.Video.DirectShow.FilterCategory.VideoInputDevice)
        For Each device As AForge.Video.DirectShow.FilterInfo In _videoDevices
            CameraSelector.Items.Add(device.Name)
        Next
        If SettingsModule.Settings.CameraUse < CameraSelector.Items.Count Then CameraSelector.SelectedIndex = SettingsModule.Settings.CameraUse

        TimerautoSave.Start()
        RefreshAddVoyageButton()
    End Sub

    ''' <summary>
    ''' Draws the number of baskets (_badgeValue) as a badge in the top right corner of
    ''' ButAddVoyage: red while there is at least one, light gray at zero.
    ''' </summary>
    Private Sub OnAddVoyagePaint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles ButAddVoyage.Paint
        Dim text As String = _badgeValue.ToString
        Dim textSize As SizeF = e.Graphics.MeasureString(text, _badgeFont)
        Dim diameter As Single = Math.Max(textSize.Width, textSize.Height) + 2
        Dim badge As New RectangleF(ButAddVoyage.Width - diameter - 2, 2, diameter, diameter)
        e.Graphics.FillEllipse(If(_badgeValue > 0, _fillBrush, _lightGrayBrush), badge)
        e.Graphics.DrawEllipse(_outlinePen, badge)
        e.Graphics.DrawString(text, _badgeFont, If(_badgeValue > 0, Brushes.White, Brushes.Black), badge.X + (diameter - textSize.Width) / 2, badge.Y + (diameter - textSize.Height) / 2)
    End Sub
#End Region
End Class
End Namespace
