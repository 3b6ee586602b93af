Namespace NORMENIA
''' <summary>
''' Modal entry of a whole number, typed in the box or tapped on the keypad. Value keeps the
''' starting value until OK is pressed, so a cancelled dialog gives back the value it was opened
''' with (0 with the constructor without argument).
''' </summary>
Public Class FrmNumericInput
    Dim _value As Integer

    Public ReadOnly Property Value As Integer
        Get
            Return _value
        End Get
    End Property

    Sub New()
        Me.New(0)
    End Sub

    Sub New(ByVal initialValue As Integer)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        _value = initialValue
        txtValue.Text = initialValue.ToString
    End Sub

    Private Sub FrmNumericInput_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' The starting value is selected, so the first digit typed replaces it.
        txtValue.Focus()
        txtValue.SelectAll()
    End Sub

    Private Sub txtValue_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtValue.KeyPress
        ' Only digits and control keys such as Backspace get through.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub btnDigit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn0.Click, btn1.Click, btn2.Click, btn3.Click, btn4.Click, btn5.Click, btn6.Click, btn7.Click, btn8.Click, btn9.Click
        ' The digit replaces the selection, or goes in at the caret. MaxLength is not applied to
        ' text set by code, so it is checked here.
        If txtValue.TextLength - txtValue.SelectionLength >= txtValue.MaxLength Then Exit Sub
        txtValue.SelectedText = CType(sender, Button).Text
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' Removes the selection, or else the digit before the caret.
        If txtValue.SelectionLength = 0 Then
            If txtValue.SelectionStart = 0 Then Exit Sub
            txtValue.SelectionStart -= 1
            txtValue.SelectionLength = 1
        End If
        txtValue.SelectedText = ""
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' An empty box gives 0. MaxLength 9 keeps the number inside an Integer.
        _value = CInt(Val(txtValue.Text))
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace
