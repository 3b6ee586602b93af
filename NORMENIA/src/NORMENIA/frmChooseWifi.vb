' A form that enables its confirm button only while ListBox1 has a selection; confirming just
' closes the form.
Namespace NORMENIA
Public Class FrmChooseWifi
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected, so clearing the selection disables the
        ' button again.
        btnConfirmer.Enabled = If(ListBox1.SelectedIndex = -1, False, True)
    End Sub

    Private Sub btnConfirmer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnConfirmer.Click
        Me.Close()
    End Sub
End Class
End Namespace
