Imports System.Data.SQLite
Imports System.IO
Imports NORMENIA
Imports NPOI.HSSF.UserModel
Imports Support
Imports Xunit

''' <summary>
''' The operators (FrmOperateur, FrmOpera_Trav, FrmPanierConfig) and the activity log of the main
''' window.
''' </summary>
Public Class OperatorAndActivityTests

    Private Shared Function Descendants(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Descendants(c)))
    End Function

    ''' <summary>
    ''' Clicks the add button while the input box that it opens is answered with name; any other
    ''' window, such as a message box, is closed.
    ''' </summary>
    Private Shared Sub AddName(addButton As Button, name As String)
        AnswerDialogsDuring(Sub() addButton.PerformClick(),
                            Sub(form)
                                Dim box As TextBox = Descendants(form).OfType(Of TextBox)().FirstOrDefault()
                                If box Is Nothing Then
                                    form.Close()
                                    Return
                                End If
                                box.Text = name
                                Dim ok As Button = Descendants(form).OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.OK)
                                If ok IsNot Nothing Then ok.PerformClick() Else form.DialogResult = DialogResult.OK
                            End Sub)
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
                SaveOperator("Alice", "Blue")
                SaveOperator("Bob", "Green")
                ' The colour shown comes from the database, not from the setting.
                Settings.TrackColor = ""
                Using window As New FrmOperateur
                    window.Show()
                    Assert.Equal("Bob", window.cboOperateur.Text)
                    Assert.Equal("Green", window.Cbocolor.Text)
                    window.cboOperateur.Text = "Alice"
                    Assert.Equal("Blue", window.Cbocolor.Text)
                    ' Each operator's quick button takes its colour.
                    Assert.Equal({Color.Blue, Color.Green}, {window.ButOpe1.BackColor, window.ButOpe2.BackColor})
                End Using
            End Sub)
        Assert.Empty(errors)
        Assert.True(File.Exists(Path.Combine(Settings.PathProjet, "Pointage.sqlite")))
    End Sub

    ''' <summary>
    ''' A project database made before the Operateur table: the operator window keeps it, and
    ''' picking and saving an operator go on.
    ''' </summary>
    <Fact>
    Public Sub OperatorWindowKeepsADatabaseWithoutItsOperateurTable()
        Settings.PathProjet = NewFolder()
        Settings.Operateur = "/Alice/Bob"
        Dim database As String = Path.Combine(Settings.PathProjet, "Pointage.sqlite")
        Execute(database, "CREATE TABLE colorpoint (""Name Colorpoint"" TEXT NOT NULL, PRIMARY KEY (""Name Colorpoint"")); INSERT INTO colorpoint VALUES ('Rouge')")
        CloseDialogsDuring(
            Sub()
                Using window As New FrmOperateur
                    window.Show()
                    window.TabControl1.SelectedTab = window.TabPage2
                    window.cboOperateur.SelectedItem = "Bob"
                    window.btnSave.PerformClick()
                End Using
            End Sub)
        Using connection As New SQLiteConnection("Data Source=" & database)
            connection.Open()
            Assert.Equal("Rouge", New SQLiteCommand("SELECT ""Name Colorpoint"" FROM colorpoint", connection).ExecuteScalar())
        End Using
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
        ' The first add left an empty entry before Alice, which the list leaves out.
        Using window As New FrmOperateur
            window.Show()
            window.TabControl1.SelectedTab = window.TabPage2
            window.cboOperateur.SelectedItem = "Bob"
            AnswerDialogsDuring(Sub() window.ButDelOpe.PerformClick(), AddressOf ClickYes)
        End Using
        Assert.Equal("/Alice/Carol", Settings.Operateur)
    End Sub

    <Fact>
    Public Sub ChosenWorkIsLoggedInTheWeeksFileWhenTheMainWindowCloses()
        Settings.PathProjet = NewFolder()
        Settings.ArchDir = NewFolder()
        ' No project open: closing writes its map position beside the projects.
        Settings.LastOpen = ""
        Settings.Operateur = "/Alice"
        Settings.OperateurEnCours = "Alice"
        Settings.Travaux = "Abattage;Débardage"
        Dim main As New Frm_NORMENIA
        main.Show()
        AnswerDialogsDuring(Sub() main.ButInfOpe_TR.PerformClick(),
                            Sub(form)
                                Dim dialog As FrmOpera_Trav = TryCast(form, FrmOpera_Trav)
                                If dialog Is Nothing Then Return
                                dialog.Cbodomt.Text = "Débardage"
                                dialog.btnSave.PerformClick()
                            End Sub)
        Assert.Equal("Op. Débardage", main.LabTravaux.Text)
        ' Closing ends the activity and tells its duration in a message box.
        Dim closed As List(Of String) = CloseDialogsDuring(Sub() main.Close())
        Assert.True(main.IsDisposed)
        Assert.NotEmpty(closed)

        Dim log As String = Directory.GetFiles(Settings.ArchDir, "*_" & Settings.IdMAchine & "_Suivi_Travail.xls").Single()
        Assert.True(File.Exists(Path.ChangeExtension(log, ".xml")), "the grid's XML beside the .xls")
        Using stream As FileStream = File.OpenRead(log)
            Dim sheet = New HSSFWorkbook(stream).GetSheetAt(0)
            Assert.Equal(1, sheet.LastRowNum)
            Dim row = sheet.GetRow(1)
            Dim cell As Func(Of Integer, String) = Function(c) row.GetCell(c).StringCellValue
            Dim started As Date = Date.Parse(cell(1))
            Dim ended As Date = Date.Parse(cell(2))
            Assert.InRange(ended, started, started.AddMinutes(1))
            Assert.Equal("Débardage", cell(3))
            Assert.Equal("Alice", cell(4))
            Assert.InRange(Double.Parse(cell(5)), 0.0, 1.0)
        End Using
    End Sub

    <Fact>
    Public Sub OldWeeksFilesGoToTheArchiveWhenWorkIsLogged()
        Settings.PathProjet = NewFolder()
        Settings.ArchDir = NewFolder()
        Settings.LastOpen = ""
        Settings.Operateur = "/Alice"
        Settings.OperateurEnCours = "Alice"
        Settings.Travaux = "Abattage;Débardage"
        For Each week As String In {"20250106", "20250113", "20250120"}
            File.WriteAllText(Path.Combine(Settings.ArchDir, week & "_" & Settings.IdMAchine & "_Suivi_Travail.xls"), "")
        Next
        Dim main As New Frm_NORMENIA
        main.Show()
        AnswerDialogsDuring(Sub() main.ButInfOpe_TR.PerformClick(),
                            Sub(form)
                                Dim dialog As FrmOpera_Trav = TryCast(form, FrmOpera_Trav)
                                If dialog Is Nothing Then Return
                                dialog.Cbodomt.Text = "Débardage"
                                dialog.btnSave.PerformClick()
                            End Sub)
        CloseDialogsDuring(Sub() main.Close())

        ' Each entry zips the oldest weeks until two files are left, this week's among them.
        Dim kept As String() = Directory.GetFiles(Settings.ArchDir, "*_Suivi_Travail.xls").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
        Assert.Equal(2, kept.Length)
        Assert.Equal("20250120_" & Settings.IdMAchine & "_Suivi_Travail.xls", kept(0))
        Assert.NotEmpty(Directory.GetFiles(Path.Combine(Settings.ArchDir, "ARCHIVE"), "*.zip"))
    End Sub
End Class
