Imports System.IO
Imports NORMENIA
Imports Xunit

''' <summary>
''' Fichier > Ajouter des images (FrmAddJPG), behind the licence check: photos of a chosen folder
''' are listed and copied into the project's photo folder.
''' </summary>
Public Class AddImagesTests

    Private Shared Function Listed(grid As C1.Win.C1FlexGrid.C1FlexGrid) As List(Of String)
        Return Enumerable.Range(1, grid.Rows.Count - 1).Select(Function(i) Path.GetFileName(CStr(grid.Item(i, "LPath"))).ToLower).ToList()
    End Function

    <Fact>
    Public Sub ImagesOfAChosenFolderAreListedOnceAndAddedToTheProject()
        Support.SettingsModule.Settings.PathProjet = NewFolder()
        Support.SettingsModule.Settings.LastOpen = "Parcelle"
        Dim source As String = NewFolder()
        For Each name As String In {"img1.jpg", "img1.gts", "img1.sfr", "photo2.jpeg"}
            IO.File.WriteAllText(Path.Combine(source, name), name)
        Next
        Directory.CreateDirectory(Path.Combine(source, "Vieilles"))

        Dim form As New FrmAddJPG
        ' Its load looks for removable drives, finds none and says so in a message box, closed here.
        CloseDialogsDuring(Sub() form.Show())
        Try
            form.lblDirName.Text = source
            form.ButSearch.PerformClick()
            Assert.Equal({"img1.jpg", "photo2.jpeg"}, Listed(form.GrdProjet))

            CloseDialogsDuring(Sub() form.ButAddToProjet.PerformClick())

            Dim photos As String = Path.Combine(Support.SettingsModule.Settings.PathProjet, "Parcelle") + VarJpgDir
            For Each name As String In {"img1.jpg", "img1.gts", "img1.sfr", "photo2.jpeg"}
                Assert.True(IO.File.Exists(Path.Combine(photos, name)), name)
            Next
            ' A new search lists the folder once more, and the project's photo list holds both.
            form.ButSearch.PerformClick()
            Assert.Equal({"img1.jpg", "photo2.jpeg"}, Listed(form.GrdProjet))
            Assert.Equal({"img1.jpg", "photo2.jpeg"}, Listed(form.GrdDelete))
        Finally
            form.Close()
        End Try
    End Sub
End Class
