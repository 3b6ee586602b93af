Imports System.IO
Imports NORMENIA
Imports Support
Imports Xunit

''' <summary>
''' The operators (FrmOperateur, FrmOpera_Trav, FrmPanierConfig) and the activity log of the main
''' window.
''' </summary>
Public Class OperatorAndActivityTests

    Private Shared Sub SaveOperator(name As String, colour As String)
        Using window As New FrmOperateur
            window.Show()
            window.TabControl1.SelectedTab = window.TabPage2
            window.cboOperateur.Text = name
            window.Cbocolor.Text = colour
            window.btnSave.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub OperatorSavedIsReadBackWithItsColour()
        Settings.PathProjet = NewFolder()
        Settings.Operateur = "/Alice/Bob"
        Dim errors As List(Of String) = CloseDialogsDuring(
            Sub()
                SaveOperator("Alice", "Bleu")
                SaveOperator("Bob", "Vert")
                ' The colour shown comes from the database, not from the setting.
                Settings.TrackColor = ""
                Using window As New FrmOperateur
                    window.Show()
                    Assert.Equal("Bob", window.cboOperateur.Text)
                    Assert.Equal("Vert", window.Cbocolor.Text)
                    window.cboOperateur.Text = "Alice"
                    Assert.Equal("Bleu", window.Cbocolor.Text)
                End Using
            End Sub)
        Assert.Empty(errors)
        Assert.True(File.Exists(Path.Combine(Settings.PathProjet, "Pointage.sqlite")))
    End Sub

End Class
