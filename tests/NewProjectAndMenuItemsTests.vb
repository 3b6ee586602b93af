Imports System.IO
Imports NORMENIA
Imports Xunit

''' <summary>
''' A project made by "Nouveau projet" becomes the open project and is listed by the windows that open and copy projects, and the
''' map-update and transfer menu items of the main window start their windows and actions.
''' </summary>
Public Class NewProjectAndMenuItemsTests

    <Fact>
    Public Sub ProjectMadeByNewMapIsListedByOpenMapAndCopyData()
        Support.SettingsModule.Settings.PathProjet = NewFolder()
        Support.SettingsModule.Settings.LastOpen = ""
        Using newMap As New FrmNewMap
            newMap.txtProjectName.Text = "Parcelle"
            ' The tests run under the xunit runner, not from the program's folder: the combo names
            ' the template by its full path, which the handler combines as it combines a name
            ' under <exe folder>/MapFiles.
            newMap.cboProjection.SelectedIndex = newMap.cboProjection.Items.Add(Template())
            CallPrivate(newMap, "btnCreer_Click")
        End Using
        Assert.True(File.Exists(Path.Combine(Support.SettingsModule.Settings.PathProjet, "Parcelle", "Parcelle.proj")))
        Assert.Equal("Parcelle", Support.SettingsModule.Settings.LastOpen)

        Using openMap As New FrmOpenMap
            openMap.Show()
            Assert.Contains("Parcelle", openMap.cboProjets.Items.Cast(Of String))
        End Using
        Using copyData As New FrmCopyDatatoProject
            copyData.Show()
            Assert.Contains("Parcelle", copyData.cboProjetsIn.Items.Cast(Of String))
            Assert.Contains("Parcelle", copyData.ListDelPrj.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Public Sub MapUpdateAndTransferMenuItemsStartTheirTargets()
        Dim project As String = NewProject()
        Dim projects As String = Support.SettingsModule.Settings.PathProjet
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            OpenProjectBehindLicenceCheck(main, project, enableControls:=True)

            ' The online catalog can't be reached: the window shows the error it handles.
            Dim opened As List(Of String) = CloseDialogsDuring(Sub() main.MiseÀJourDeLaCarteToolStripMenuItem.PerformClick())
            Assert.Contains("Télécharger un projet", opened)

            opened = CloseDialogsDuring(Sub() main.Mnu_Transfert_USB.PerformClick())
            Assert.Contains("Transfert entre machines", opened)

            ' Receiving takes in the file waiting in the Wi-Fi inbox (its name is one of the
            ' program's hidden strings) and removes it.
            Dim inbox As String = Path.Combine(projects, Support.SettingsModule.Settings.ImportWifi)
            Directory.CreateDirectory(inbox)
            Dim received As String = inbox & Support.ResourceStrings.GetString(74613)
            File.WriteAllText(received, "")
            CloseDialogsDuring(Sub() main.MnureceiveWifi.PerformClick())
            Assert.False(File.Exists(received), "received file taken in")
        Finally
            main.Close()
        End Try
    End Sub
End Class
