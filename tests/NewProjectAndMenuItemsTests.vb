Imports System.IO
Imports System.Reflection
Imports NORMENIA
Imports Xunit

''' <summary>
''' A project made by "Nouveau projet" is listed by the windows that open and copy projects.
''' </summary>
Public Class NewProjectAndMenuItemsTests

    Private Shared Sub CallPrivate(target As Object, method As String)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, New Object() {Nothing, EventArgs.Empty})
    End Sub

    Private Shared Function Template() As String
        Return Path.Combine(Path.GetDirectoryName(GetType(Frm_NORMENIA).Assembly.Location), "MapFiles", "Lambert 93")
    End Function

    <Fact>
    Public Sub ProjectMadeByNewMapIsListedByOpenMapAndCopyData()
        Support.SettingsModule.Settings.PathProjet = NewFolder()
        Using newMap As New FrmNewMap
            newMap.txtProjectName.Text = "Parcelle"
            ' The tests run under the xunit runner, not from the program's folder: the combo names
            ' the template by its full path, which the handler combines as it combines a name
            ' under <exe folder>/MapFiles.
            newMap.cboProjection.SelectedIndex = newMap.cboProjection.Items.Add(Template())
            CallPrivate(newMap, "btnCreer_Click")
        End Using
        Assert.True(File.Exists(Path.Combine(Support.SettingsModule.Settings.PathProjet, "Parcelle", "Parcelle.proj")))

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
End Class
