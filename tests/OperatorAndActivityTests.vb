Imports System.IO
Imports NORMENIA
Imports Support
Imports Xunit

''' <summary>
''' The operators (FrmOperateur, FrmOpera_Trav, FrmPanierConfig) and the activity log of the main
''' window.
''' </summary>
Public Class OperatorAndActivityTests

    ''' <summary>
    ''' Runs the action while a timer hands each window that it opens, once, to handle.
    ''' </summary>
    Private Shared Sub HandleWindowsDuring(handle As Action(Of Form), action As Action)
        Dim seen As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If seen.Contains(form) Then Continue For
                                           seen.Add(form)
                                           handle(form)
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
    End Sub

    Private Shared Function Descendants(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Descendants(c)))
    End Function

    ''' <summary>
    ''' Clicks the add button while the input box that it opens is answered with name; any other
    ''' window, such as a message box, is closed.
    ''' </summary>
    Private Shared Sub AddName(addButton As Button, name As String)
        HandleWindowsDuring(Sub(form)
                                Dim box As TextBox = Descendants(form).OfType(Of TextBox)().FirstOrDefault()
                                If box Is Nothing Then
                                    form.Close()
                                    Return
                                End If
                                box.Text = name
                                Dim ok As Button = Descendants(form).OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.OK)
                                If ok IsNot Nothing Then ok.PerformClick() Else form.DialogResult = DialogResult.OK
                            End Sub, Sub() addButton.PerformClick())
    End Sub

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

    <Fact>
    Public Sub NameAddedInOneOperatorWindowIsListedByTheOtherTwo()
        Settings.PathProjet = NewFolder()
        Settings.Operateur = ""
        Using window As New FrmOperateur
            window.Show()
            window.TabControl1.SelectedTab = window.TabPage2
            AddName(window.ButAddOpe, "Alice")
        End Using
        Using window As New FrmOpera_Trav
            window.Show()
            AddName(window.ButAddOpe, "Bob")
        End Using
        Using window As New FrmPanierConfig
            window.Show()
            AddName(window.BtnAddOperator, "Carol")
        End Using

        Dim names As String() = {"Alice", "Bob", "Carol"}
        Dim listed As Func(Of ComboBox, String()) = Function(combo) combo.Items.Cast(Of String)().Where(Function(n) n <> "").ToArray()
        CloseDialogsDuring(
            Sub()
                Using window As New FrmOperateur
                    window.Show()
                    Assert.Equal(names, listed(window.cboOperateur))
                End Using
                Using window As New FrmOpera_Trav
                    window.Show()
                    Assert.Equal(names, listed(window.cboOperateur))
                End Using
                Using window As New FrmPanierConfig
                    Assert.Equal(names, listed(window.cboOperator))
                End Using
            End Sub)
    End Sub

End Class
