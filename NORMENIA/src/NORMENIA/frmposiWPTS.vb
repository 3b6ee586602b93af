' Lets the user choose how a waypoint position is obtained and reports the choice through
' ExitMode, which the caller reads after the form closes. Load restores the big-waypoint checkbox
' from settings and resets ExitMode. Each button saves the checkbox, sets its mode and closes the
' form.
Namespace NORMENIA
Public Class FrmposiWPTS
    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().


    End Sub

    ''' <summary>
    ''' Holds 0 for Cancel or any other close, 1 for the GPS position button and 2 for the determine
    ''' button.
    ''' </summary>
    Friend ExitMode As Integer

    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        ExitMode = 0
        My.Settings.BigWaypoint = ChkBigWpt.Checked
        My.Settings.Save()
        Me.Close()
        System.GC.Collect()

    End Sub

    Private Sub FrmposiWPTS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ExitMode = 0
        ChkBigWpt.Checked = My.Settings.BigWaypoint
    End Sub

    Private Sub ButPosiGPS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButPosiGPS.Click
        ExitMode = 1
        My.Settings.BigWaypoint = ChkBigWpt.Checked
        My.Settings.Save()
        Me.Close()
        System.GC.Collect()

    End Sub

    Private Sub ButDeterm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButDeterm.Click
        My.Settings.BigWaypoint = ChkBigWpt.Checked
        My.Settings.Save()
        ExitMode = 2
        Me.Close()
        System.GC.Collect()

    End Sub
End Class
End Namespace
