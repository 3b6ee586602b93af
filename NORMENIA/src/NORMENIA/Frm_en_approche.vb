' Warning form: loading starts a timer whose ticks beep and swap red and white on three labels,
' flashing them until OK stops the timer and closes the form.
Namespace NORMENIA
Public Class Frm_en_approche

    Private Sub TimerBlink_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerBlink.Tick
        Beep()
        ' Label4's background sets the phase for all three labels; if it starts as anything but
        ' white, the first tick gives white backgrounds with red text.
        If (Label4.BackColor = Color.White) Then
            Label4.BackColor = Color.Red
            Label4.ForeColor = Color.White
            Label3.BackColor = Color.Red
            Label3.ForeColor = Color.White
            Label5.BackColor = Color.Red
            Label5.ForeColor = Color.White
        Else
            Label4.BackColor = Color.White
            Label4.ForeColor = Color.Red
            Label3.BackColor = Color.White
            Label3.ForeColor = Color.Red
            Label5.BackColor = Color.White
            Label5.ForeColor = Color.Red
        End If
    End Sub

    Private Sub ButOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOk.Click

        ' Stopped before closing so no further tick beeps once the form is gone.
        TimerBlink.Stop()
        Me.Close()
        System.GC.Collect()


    End Sub

    Private Sub Frm_en_approche_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TimerBlink.Start()
    End Sub
End Class
End Namespace
