Imports System.IO
Imports NORMENIA
Imports Xunit

''' <summary>
''' Fichier > Ajouter des images (FrmAddJPG), behind the licence check: photos of a chosen folder
''' are listed and copied into the project's photo folder, and the ticked ones deleted from it.
''' </summary>
Public Class AddImagesTests

    ''' <summary>The names of the images that the grid lists, sorted.</summary>
    Private Shared Function Listed(grid As C1.Win.C1FlexGrid.C1FlexGrid) As List(Of String)
        Return Enumerable.Range(1, grid.Rows.Count - 1).Select(Function(i) Path.GetFileName(CStr(grid.Item(i, "LPath")))).OrderBy(Function(n) n, StringComparer.Ordinal).ToList()
    End Function

    Private Shared Function Files(folder As String) As List(Of String)
        Return Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n, StringComparer.Ordinal).ToList()
    End Function

    <Fact>
    Public Sub ImagesOfAChosenFolderAreAddedWithTheirCompanionsOnceAndTheTickedOneIsDeleted()
        Support.SettingsModule.Settings.PathProjet = NewFolder()
        Support.SettingsModule.Settings.LastOpen = "Parcelle"
        ' Capitals in the folder and the names: Linux paths keep their case. One .jpeg in a subfolder.
        Dim source As String = Path.Combine(NewFolder(), "Photos")
        Directory.CreateDirectory(Path.Combine(source, "Vieilles"))
        Dim all As String() = {"Carte.gtg", "Carte.gts", "Carte.sfr", "Photo1.gts", "Photo1.jpg", "Photo1.sfr", "Photo2.gts", "Photo2.jpg", "Photo2.sfr", "cam A.jpeg", "photo3.jpeg"}
        For Each name As String In all
            IO.File.WriteAllText(Path.Combine(source, If(name = "cam A.jpeg", "Vieilles", ""), name), name)
        Next
        Dim images As String() = {"Carte.gtg", "Photo1.jpg", "Photo2.jpg", "cam A.jpeg", "photo3.jpeg"}

        Dim form As New FrmAddJPG
        ' Its load looks for removable drives, finds none and says so in a message box, closed here.
        CloseDialogsDuring(Sub() form.Show())
        Try
            form.lblDirName.Text = source
            form.ButSearch.PerformClick()
            Assert.Equal(images, Listed(form.GrdProjet))

            CloseDialogsDuring(Sub() form.ButAddToProjet.PerformClick())

            Dim photos As String = Path.Combine(Support.SettingsModule.Settings.PathProjet, "Parcelle") + VarJpgDir
            Assert.Equal(all, Files(photos))
            ' A new search lists the folder once more, unticked as they are in the project, and the
            ' project's photo list holds them all.
            form.ButSearch.PerformClick()
            Assert.Equal(images, Listed(form.GrdProjet))
            Assert.DoesNotContain(Enumerable.Range(1, images.Length), Function(i) form.GrdProjet.GetCellCheck(i, 2) = C1.Win.C1FlexGrid.CheckEnum.Checked)
            Assert.Equal(images, Listed(form.GrdDelete))

            ' Supprimer, with Photo1 ticked in its check box.
            form.TabControl1.SelectedTab = form.TabPage2
            Dim row As Integer = Enumerable.Range(1, form.GrdDelete.Rows.Count - 1).First(Function(i) CStr(form.GrdDelete.Item(i, "LPath")).EndsWith("Photo1.jpg"))
            Assert.Equal(C1.Win.C1FlexGrid.CheckEnum.Unchecked, form.GrdDelete.GetCellCheck(row, 2))
            form.GrdDelete.SetCellCheck(row, 2, C1.Win.C1FlexGrid.CheckEnum.Checked)
            AnswerDialogsDuring(Sub() form.ButDel.PerformClick(), AddressOf ClickYes)
            Assert.Equal(all.Where(Function(n) Not n.StartsWith("Photo1")), Files(photos))
            Assert.Equal(images.Where(Function(n) Not n.StartsWith("Photo1")), Listed(form.GrdDelete))
        Finally
            form.Close()
        End Try
    End Sub
End Class
