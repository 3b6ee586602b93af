Imports Support

Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

#Region "Transfers"

    ''' <summary>
    ''' Carries the count of one OnLocationSent to the UI thread (LocationSent invokes
    ''' UpdateRadioCount there): it is added to the lines sent since the last send started
    ''' (_lineCount2) and shown on ButSendRadio.
    ''' </summary>
    Private Class RadioCounter
        Public Owner As Frm_NORMENIA
        Public Increment As Integer

        Public Sub UpdateRadioCount()
            Owner._lineCount2 += Increment
            Owner.ButSendRadio.Text = Owner._lineCount2.ToString
        End Sub
    End Class

    ''' <summary>
    ''' Shows on ButTReceiveWifi the number of positions received since the last import, as
    ''' CheckTCPIN does.
    ''' </summary>
    Private Sub UpdateWifiReceiveText()
        ButTReceiveWifi.Text = _importResult.ToString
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

End Class
End Namespace
