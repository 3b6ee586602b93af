Namespace NORMENIA
''' <summary>
''' On-screen keypad, shown beside a text box (see Support.OnScreenNumpadHelper). Each key types
''' into the text box given to the constructor, at its caret, as if typed on a keyboard. Closing
''' only hides the pad, since the helper keeps the same form and shows it again.
''' </summary>
Public Class frmOnScreenNumpad
    Dim _target As TextBox

    Sub New(ByVal target As TextBox)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        _target = target
        ' The key shows the decimal separator of the current culture ("," in French).
        btnDecimal.Text = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
    End Sub

    ''' <summary>
    ''' The pad does not take the focus when shown, so the text box keeps its caret.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' False when the text box is closed, disabled or read-only: a key then does nothing.
    ''' </summary>
    Private Function CanType() As Boolean
        Return Not _target.IsDisposed AndAlso _target.Enabled AndAlso Not _target.ReadOnly
    End Function

    Private Sub btnKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn0.Click, btn1.Click, btn2.Click, btn3.Click, btn4.Click, btn5.Click, btn6.Click, btn7.Click, btn8.Click, btn9.Click, btnDecimal.Click
        If Not CanType() Then Exit Sub
        ' The key's text replaces the selection, or goes in at the caret, within MaxLength.
        If _target.TextLength - _target.SelectionLength >= _target.MaxLength Then Exit Sub
        _target.SelectedText = CType(sender, Button).Text
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        If Not CanType() Then Exit Sub
        ' Removes the selection, or else the character before the caret.
        If _target.SelectionLength = 0 Then
            If _target.SelectionStart = 0 Then Exit Sub
            _target.SelectionStart -= 1
            _target.SelectionLength = 1
        End If
        _target.SelectedText = ""
    End Sub

    Private Sub btnFermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFermer.Click
        Me.Hide()
    End Sub

    Private Sub frmOnScreenNumpad_FormClosing(ByVal sender As System.Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' The title bar's close box hides the pad instead of disposing it; a closed form could not
        ' be shown again by the helper.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub
End Class
End Namespace
