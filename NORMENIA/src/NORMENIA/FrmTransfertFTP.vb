' Dialog that sends the archive files over FTP when the user clicks the select button. On success
' it stores the send time in the shared settings, shows a confirmation unless FtpAuto is set, and
' closes. On failure it reports the error in French or English and stays open.
Imports System.Windows.Forms.DialogResult
Imports NORMENIA.DisplayPosition

Namespace NORMENIA
Public Class FrmTransfertFTP

    Private Sub ButSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSelect.Click

        If Ftp.SendArchiveFiles(True) = True Then
            ' Any error while recording or saving the timestamp is ignored, so the transfer still
            ' counts as successful and the form closes.
            Try
                Global.Support.SettingsModule.Settings.LastSendFTP = Now
                Global.Support.SettingsModule.Settings.Save()
            Catch ex As Exception

            End Try

            If Global.Support.SettingsModule.Settings.FtpAuto = False Then
                If Global.Support.SettingsModule.Settings.UseFrench = True Then
                    MsgBox("Transfert FTP réalisé avec succès", MsgBoxStyle.Information, Global.Support.SettingsModule.Settings.NORMENIA_Version)
                Else
                    MsgBox("Transfert FTP successfully completed", MsgBoxStyle.Information, Global.Support.SettingsModule.Settings.NORMENIA_Version)
                End If
            End If

            Me.Close()
        Else
            ' On failure the form stays open, so the user can try again or quit.
            If Global.Support.SettingsModule.Settings.UseFrench = True Then
                MsgBox("Echec du transfert", MsgBoxStyle.Information, Global.Support.SettingsModule.Settings.NORMENIA_Version)
            Else
                MsgBox("Ftp failed for the moment", MsgBoxStyle.Information, Global.Support.SettingsModule.Settings.NORMENIA_Version)
            End If

        End If

    End Sub

    Private Sub ButQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButQuit.Click
        Me.Close()
    End Sub
End Class
End Namespace
