' Dialog returning a chosen day option to the caller through Selection once it closes. Buttons 1
' to 5 return their own number and button 6 returns 100, while a separate button opens the FTP
' transfer dialog.
Imports System.Windows.Forms
Namespace NORMENIA
Public Class Frm_Day_to_send
    ''' <summary>
    ''' Starts at 1 for a new instance, so closing the form without a button reports the same value
    ''' as Button1.
    ''' </summary>
    Friend Selection As Integer = 1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Selection = 1
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Selection = 2
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Selection = 3
        Me.Close()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Selection = 4
        Me.Close()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Selection = 5
        Me.Close()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Value 100 lies outside the 1 to 5 range used by the other buttons.
        Selection = 100
        Me.Close()
    End Sub

    ''' <summary>
    ''' The FTP button is usable only when FTP transfer is enabled in the shared settings.
    ''' </summary>
    Private Sub Frm_Day_to_send_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ButSendFTP.Enabled = Global.Support.SettingsModule.Settings.UseFTPTansfer
    End Sub


    ''' <summary>
    ''' Selection is not changed here, so after the FTP dialog the caller still sees its earlier
    ''' value.
    ''' </summary>
    Private Sub ButSendFTP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSendFTP.Click
        Dim fhelp As New FrmTransfertFTP
        Me.Close()
        Dim result As DialogResult = fhelp.ShowDialog()
        fhelp.Close()
        fhelp.Dispose()
        GC.Collect()
    End Sub
End Class
End Namespace
