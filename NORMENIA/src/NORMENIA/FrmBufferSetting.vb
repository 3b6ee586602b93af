' A settings form for three preset buffer sizes, each shown as the text of a button with plus and
' minus buttons beside it. Each plus or minus click rewrites the button text and saves that preset
' to application settings straight away. Clicking a preset button makes its current value the
' default buffer size, saves it and closes the form. On load, the buttons take their text from the
' stored presets, and any preset equal to the default is highlighted.
Namespace NORMENIA
Public Class FrmBufferSetting
    ''' <summary>
    ''' Val reads the button text, so text with no leading number counts as 0 and becomes 1. There
    ''' is no upper bound.
    ''' </summary>
    Private Sub Param1Plus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Param1Plus.Click
        '** incrementation de 1 la valeur
        ButBuffer1.Text = (Val(ButBuffer1.Text) + 1).ToString
        '** maj du parametre
        My.Settings.Buffer1 = CInt(Val(ButBuffer1.Text))
        ' Saving on every click keeps the stored preset matched to the button even if the form is
        ' closed without picking a preset.
        My.Settings.Save()
    End Sub
    ''' <summary>
    ''' The guard allows a decrement only from above 3, so 4 becomes 3 and 3 stays 3. These buttons
    ''' never take a preset below 3.
    ''' </summary>
    Private Sub Param1Moins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Param1Moins.Click
        '** Restrictions pour empecher toute valeur zero
        If Val(ButBuffer1.Text) > 3 Then
            '** decrementation de 1 la valeur
            ButBuffer1.Text = (Val(ButBuffer1.Text) - 1).ToString
            '** maj du parametre
            My.Settings.Buffer1 = CInt(Val(ButBuffer1.Text))
            My.Settings.Save()
        End If
    End Sub
    Private Sub Param2Plus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Param2Plus.Click
        '** incrementation de 1 la valeur
        ButBuffer2.Text = (Val(ButBuffer2.Text) + 1).ToString
        '** maj du parametre
        My.Settings.buffer2 = CInt(Val(ButBuffer2.Text))
        My.Settings.Save()
    End Sub
    Private Sub Param2Moins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Param2Moins.Click
        '** Restrictions pour empecher toute valeur zero
        If Val(ButBuffer2.Text) > 3 Then
            '** decrementation de 1 la valeur
            ButBuffer2.Text = (Val(ButBuffer2.Text) - 1).ToString
            '** maj du parametre
            My.Settings.buffer2 = CInt(Val(ButBuffer2.Text))
            My.Settings.Save()
        End If
    End Sub
    Private Sub Param3Plus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Param3Plus.Click
        '** incrementation de 1 la valeur
        ButBuffer3.Text = (Val(ButBuffer3.Text) + 1).ToString
        '** maj du parametre
        My.Settings.Buffer3 = Val(ButBuffer3.Text)
        My.Settings.Save()
    End Sub
    Private Sub Param3Moins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Param3Moins.Click
        '** Restrictions pour empecher toute valeur zero
        If Val(ButBuffer3.Text) > 3 Then
            '** decrementation de 1 la valeur
            ButBuffer3.Text = (Val(ButBuffer3.Text) - 1).ToString
            '** maj du parametre
            My.Settings.Buffer3 = Val(ButBuffer3.Text)
            My.Settings.Save()
        End If
    End Sub
    Private Sub ButBuffer1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButBuffer1.Click
        ' This uses the button's current text, so a preset just changed with plus or minus becomes
        ' the default at its new value.
        My.Settings.defaultBufferSize = CInt(Val(ButBuffer1.Text))
        My.Settings.Save()
        Close()
    End Sub
    Private Sub ButBuffer2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButBuffer2.Click
        My.Settings.defaultBufferSize = CInt(Val(ButBuffer2.Text))
        My.Settings.Save()
        Close()
    End Sub
    Private Sub ButBuffer3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButBuffer3.Click
        My.Settings.defaultBufferSize = CInt(Val(ButBuffer3.Text))
        My.Settings.Save()
        Close()
    End Sub
    Private Sub FrmBufferSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ButBuffer1.Text = My.Settings.Buffer1.ToString
        ' The highlight is set only here, so it does not follow plus or minus changes. If two
        ' presets equal the default, both are highlighted.
        If My.Settings.Buffer1 = My.Settings.defaultBufferSize Then
            ButBuffer1.BackColor = Color.DarkSalmon
        End If
        ButBuffer2.Text = My.Settings.buffer2.ToString
        If My.Settings.buffer2 = My.Settings.defaultBufferSize Then
            ButBuffer2.BackColor = Color.DarkSalmon
        End If
        ButBuffer3.Text = My.Settings.Buffer3.ToString
        If My.Settings.Buffer3 = My.Settings.defaultBufferSize Then
            ButBuffer3.BackColor = Color.DarkSalmon
        End If
    End Sub
End Class
End Namespace
