Imports System.IO
Imports System.Reflection
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports NORMENIA
Imports Xunit

''' <summary>
''' "Ouvrir une carte" (FrmOpenMap, behind its licence check) imports and opens a project folder;
''' "Copie de données" (FrmCopyDatatoProject) copies the rows of one project into another.
''' </summary>
Public Class OpenAndCopyProjectTests

    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>The values of one column in the rows of a feature source of the project folder.</summary>
    Private Shared Function Rows(project As String, source As String, column As String) As List(Of String)
        Dim cache As New MobileCache(project)
        cache.Open()
        Try
            Return cache.FeatureSources(source).GetDataTable().Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(column))).ToList()
        Finally
            cache.Close()
        End Try
    End Function

    <Fact>
    Public Sub ImportedProjectFolderIsCopiedListedAndOpened()
        Support.SettingsModule.Settings.PathProjet = NewFolder()
        Support.SettingsModule.Settings.LastOpen = ""
        Dim source As String = ProjectFromTemplate(NewFolder(), "Foret")
        File.WriteAllText(Path.Combine(source, "notes.txt"), "parcelle 12")

        ' What Frm_NORMENIA.OnOpenMapClick does once NewVerifValvobexLicence has passed.
        Using openMap As New FrmOpenMap
            openMap.Show()
            ' The file dialog is answered with the project's map document.
            AnswerDialogsDuring(Sub() openMap.btnImporter.PerformClick(),
                                Sub(dialog)
                                    Dim fileDialog As Object = dialog.GetType().GetField("owner", Flags).GetValue(dialog)
                                    CType(GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(fileDialog), ComboBox).Text = Path.Combine(source, "Lambert 93.MXD")
                                    CType(GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(fileDialog), Button).PerformClick()
                                End Sub)

            Dim imported As String = Path.Combine(Support.SettingsModule.Settings.PathProjet, "Foret")
            Assert.Equal("parcelle 12", File.ReadAllText(Path.Combine(imported, "notes.txt")))
            Assert.True(File.Exists(Path.Combine(imported, "MobileCache.xml")), "project copied")
            Assert.Contains("Foret", openMap.cboProjets.Items.Cast(Of String))
            Assert.Equal("Foret", openMap.cboProjets.Text)

            openMap.btnOuvrir.PerformClick()
            Assert.False(openMap.Annuler)
            Assert.Equal("Foret", openMap.ProjectName)
        End Using
        Support.SettingsModule.Settings.Reload()
        Assert.Equal("Foret", Support.SettingsModule.Settings.LastOpen)
    End Sub

    <Fact>
    Public Sub CopyDataPutsTheSourceRowsInTheTarget()
        Dim projects As String = NewFolder()
        Support.SettingsModule.Settings.PathProjet = projects
        Dim source As String = ProjectFromTemplate(projects, "Source")
        ProjectFromTemplate(projects, "Cible")
        Dim cache As New MobileCache(source)
        cache.Open()
        For Each name As String In {"Scarifiage", "Debroussaillage"}
            Dim table As FeatureDataTable = cache.FeatureSources("cost_method").GetDataTable()
            Dim row As FeatureDataRow = table.NewRow()
            row("cost_method_name") = name
            table.Rows.Add(row)
            table.SaveInFeatureSource()
        Next
        Dim points As FeatureDataTable = cache.FeatureSources("trackpoints").GetDataTable()
        Dim point As FeatureDataRow = points.NewRow()
        point("description") = "Borne 4"
        points.Rows.Add(point)
        points.SaveInFeatureSource()
        cache.Close()

        Using copyData As New FrmCopyDatatoProject
            copyData.Show()
            copyData.cboProjetsIn.SelectedItem = "Source"
            copyData.cboProjetsOut.SelectedItem = "Cible"
            Dim messages As List(Of String) = AnswerDialogsDuring(Sub() copyData.btnTransfert.PerformClick(), AddressOf ClickYes)
            Assert.Contains(modGeneral.GProcessCopiedOK, messages)
        End Using

        Dim target As String = Path.Combine(projects, "Cible")
        Assert.Equal({"Scarifiage", "Debroussaillage"}, Rows(target, "cost_method", "cost_method_name"))
        Assert.Equal({"Borne 4"}, Rows(target, "trackpoints", "description"))
    End Sub

    <Fact>
    Public Sub CopyDataRefusesTheSameProjectAsSourceAndTarget()
        Dim projects As String = NewFolder()
        Support.SettingsModule.Settings.PathProjet = projects
        ProjectFromTemplate(projects, "Source")
        ProjectFromTemplate(projects, "Cible")
        Using copyData As New FrmCopyDatatoProject
            copyData.Show()
            copyData.cboProjetsIn.SelectedItem = "Cible"
            copyData.cboProjetsOut.SelectedItem = "Cible"
            Dim messages As List(Of String) = AnswerDialogsDuring(Sub() copyData.btnTransfert.PerformClick(), AddressOf ClickYes)
            Assert.Equal({modGeneral.GWaypointstart_project_and_end_project_are_the_same_}, messages)
            Assert.True(copyData.Visible, "window stays open")
        End Using
    End Sub
End Class
