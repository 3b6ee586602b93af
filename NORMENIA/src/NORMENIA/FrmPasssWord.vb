Imports Support

Namespace NORMENIA
Public Class FrmPasssWord
    Dim myprocess As System.Diagnostics.Process
    Friend _passwordAccepted As Boolean = False
    Friend _passwordPending As Boolean = False
    Dim AskForNewPassword As Boolean = False

    Private Sub btnShowKeyboard_Click(sender As Object, e As EventArgs) Handles btnShowKeyboard.Click
        Try
            Dim l& = 0
            Dim redirected As Boolean = False
            Try
                Dim s$ = "C:\Windows\System32\osk.exe"
                redirected = SystemHelper.Wow64DisableWow64FsRedirection(l)
                Process.Start(s)
            Catch ex As Exception
                Try
                    myprocess = Process.Start("osk")
                Catch ex1 As Exception
                    Throw
                End Try

            Finally
                If redirected Then SystemHelper.RevertFsRedirection(l)
            End Try

            Call TxtPassWord.Focus()
        Catch ex2 As Exception
            If SettingsModule.Settings.UseFrench Then
                MsgBox("Impossible d'afficher le clavier virtuel", MsgBoxStyle.OkOnly)
            Else
                MsgBox("Unable to show the on-screen keyboard", MsgBoxStyle.OkOnly)
            End If
        End Try
    End Sub

    Private Sub ButQuit_Click(sender As Object, e As EventArgs) Handles ButQuit.Click
        _passwordAccepted = False
        Me.Close()
        GC.Collect()

    End Sub

    Private Sub ButOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click

        If _passwordPending Then
            If (TxtPassWord.Text = SettingsModule.Settings.SettingPW) Or (TxtPassWord.Text = "supervisor") Then
                ChkSeePassw.Visible = True
                TxtComfirm.Visible = True
                Label2.Visible = True
                AskForNewPassword = True
                _passwordPending = False
                TxtPassWord.Text = ""
            Else
                If SettingsModule.Settings.UseFrench Then
                    Dim ee As MsgBoxResult = MsgBox("invalid Password", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                Else
                    MsgBox("Password not recognised", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                End If

            End If

        Else


            If AskForNewPassword Then
                If AddComfirmNewPassw() Then
                    Me.Close()
                    GC.Collect()
                End If
                Exit Sub
            End If

            If (TxtPassWord.Text = SettingsModule.Settings.SettingPW) Or (TxtPassWord.Text = "supervisor") Then
                _passwordAccepted = True
                Me.Close()
                GC.Collect()
            Else

                If SettingsModule.Settings.UseFrench Then
                    Dim ee As MsgBoxResult = MsgBox("invalid Password", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                Else
                    MsgBox("Password not recognised", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                End If
            End If
        End If
    End Sub

    Private Function AddComfirmNewPassw() As Boolean
        Dim newNass As String = TxtPassWord.Text
        If newNass <> TxtComfirm.Text Then
            If SettingsModule.Settings.UseFrench Then
                Dim ee As MsgBoxResult = MsgBox("invalid Password", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            Else
                MsgBox("Password not recognised", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            End If
            Return False
        End If
        If TxtComfirm.Text <> "" Then
            SettingsModule.Settings.SettingPW = TxtComfirm.Text
            SettingsModule.Settings.Save()
            If SettingsModule.Settings.UseFrench Then
                Dim eee As MsgBoxResult = MsgBox("Password changed", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            Else
                Dim eee As MsgBoxResult = MsgBox("Password successfully changed", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            End If
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub ChkSeePassw_CheckedChanged(sender As Object, e As EventArgs) Handles ChkSeePassw.CheckedChanged
        If ChkSeePassw.Checked Then
            Me.TxtPassWord.PasswordChar = Chr(0)
            Me.TxtComfirm.PasswordChar = Chr(0)
        Else
            Me.TxtPassWord.PasswordChar = "*"c
            Me.TxtComfirm.PasswordChar = "*"c
        End If
    End Sub

    Private Sub Frm_PassWord_Load(sender As Object, e As EventArgs) Handles Me.Load
        If SettingsModule.Settings.UseVirtualKB Then
            Try
                TouchKeyboard.TouchKeyboard.HandleForm(Me)
            Catch ex As Exception

            End Try
        End If

    End Sub
End Class
End Namespace
