' Runs a WifiTransferAutoSend transfer from a form. Sending starts when the form loads, the send
' button toggles between starting and stopping, and closing the form stops a running transfer. The
' transfer's error, progress and finish events update the labels and reset the button caption.
Namespace NORMENIA
Public Class FrmTransfertWindows
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to this one instance, which is reused for
    ''' every start and stop.
    ''' </summary>
    Private WithEvents _wifiTransferSendWindows As New WifiTransferAutoSend


    Private Sub _WifiTransferSendWindows_OnError(ByVal message As String) Handles _wifiTransferSendWindows.OnError
        lblErreur.Text = message
    End Sub

    Private Sub _WifiTransferSendWindows_OnTransferProgress(ByVal percent As Integer, ByVal status As String) Handles _wifiTransferSendWindows.OnTransferProgress
        lblStatus.Text = status
    End Sub
    Private Sub _WifiTransferSendWindows_OnFinish() Handles _wifiTransferSendWindows.OnFinish
        lblStatus.Text = "Finish.."
        btnEnvoyer.Text = "Envoyer"
    End Sub

    Private Sub btnEnvoyer_Click(sender As Object, e As EventArgs) Handles btnEnvoyer.Click
        ' IsRunning picks the action, so one button both starts and stops, and its caption is set
        ' to match.
        If Not (_wifiTransferSendWindows.IsRunning) Then
            _wifiTransferSendWindows.Start()
            btnEnvoyer.Text = "Arreter"
            lblStatus.Text = "Start..."
            ' Clearing the error label on start removes a message left from an earlier run.
            lblErreur.Text = ""

        Else
            _wifiTransferSendWindows.Stop()
            btnEnvoyer.Text = "Envoyer"
            lblStatus.Text = "Stop"
        End If
    End Sub

    Private Sub btnQuitter_Click(sender As Object, e As EventArgs) Handles btnQuitter.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Repeats the button's toggle, so loading the form starts the transfer when none is running.
    ''' </summary>
    Private Sub FrmTransfertWindows_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not (_wifiTransferSendWindows.IsRunning) Then
            _wifiTransferSendWindows.Start()
            btnEnvoyer.Text = "Arreter"
            lblStatus.Text = "Start..."
            lblErreur.Text = ""

        Else
            _wifiTransferSendWindows.Stop()
            btnEnvoyer.Text = "Envoyer"
            lblStatus.Text = "Stop"
        End If
    End Sub

    Private Sub FrmTransfertWindows_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stop is called only while the transfer is running.
        If _wifiTransferSendWindows.IsRunning Then
            _wifiTransferSendWindows.Stop()
        End If
    End Sub
End Class
End Namespace
