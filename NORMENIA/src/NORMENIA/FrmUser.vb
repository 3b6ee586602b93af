' Lets the user edit the TransfertColor setting and manage the files in the archive folder named
' by ArchDir. On load and after each file action, GetFic refills two checked lists: ListBup from
' the Bup subfolder and ListArch from ArchDir itself. ButIn copies the checked Bup files into
' ArchDir, and ButOut deletes the checked files from ArchDir. ButSave stores the combo text in
' settings and confirms in French or English.
Imports System.IO

Namespace NORMENIA
Public Class FrmUser


    Private Sub FrmParam_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        cboType.Text = My.Settings.TransfertColor
        Dim a As Boolean = GetFic()
    End Sub
    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        Me.Close()
        GC.Collect()
        Exit Sub
    End Sub

    Private Sub ButSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButSave.Click
        ' Every save sets NbJourWifi to 1, whatever the form shows, before Save persists it with
        ' the combo text.
        My.Settings.NbJourWifi = 1

        My.Settings.TransfertColor = cboType.Text

        My.Settings.Save()
        If My.Settings.UseFrench Then
            MsgBox("les informations sont mises à jour.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Settings.NORMENIA_Version)
        Else
            Dim Rep As MsgBoxResult = MsgBox("The setting are updated", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Settings.NORMENIA_Version)
        End If

    End Sub

    Private Function GetFic() As Boolean
        ' Both lists hold bare file names, so ButIn and ButOut rebuild full paths by joining them
        ' onto ArchDir or its Bup subfolder.
        Dim FicBup As String = System.IO.Path.Combine(My.Settings.ArchDir, "Bup")
        ListBup.Items.Clear()
        ListArch.Items.Clear()
        'Remplissage de la liste BUP
        Dim MyFile() As String = Directory.GetFiles(FicBup, "*.*")
        Dim myfi As String
        For Each myfi In MyFile
            ListBup.Items.Add(Path.GetFileName(myfi))
        Next
        'Remplissage de la liste Archivage
        MyFile = Directory.GetFiles(My.Settings.ArchDir, "*.*")
        For Each myfi2 As String In MyFile
            Dim Num As Integer = ListArch.Items.Add(Path.GetFileName(myfi2))
        Next
        Return True
    End Function

    Private Sub ButIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButIn.Click
        'On boucle la liste de copie
        Dim DirPath As String
        ' With nothing checked this is -1, so the loop body never runs.
        Dim IndexItem As Integer = ListBup.CheckedItems.Count - 1
        Dim dir2 As String
        For i As Integer = 0 To IndexItem
            'le dossier 
            DirPath = Path.Combine(My.Settings.ArchDir, "Bup") + "\" + ListBup.CheckedItems(i)
            dir2 = Path.Combine(My.Settings.ArchDir, ListBup.CheckedItems(i))
            ' The existing archive file is removed first, and the copy also overwrites, so the Bup
            ' version replaces it.
            If File.Exists(dir2) Then File.Delete(dir2)
            File.Copy(DirPath, dir2, True)
        Next
        ' Reloading shows the copied files in ListArch and clears all checks.
        GetFic()
    End Sub

    Private Sub ButOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOut.Click
        Dim dir2 As String
        Dim IndexItem As Integer = ListArch.CheckedItems.Count - 1
        For i As Integer = 0 To IndexItem
            dir2 = Path.Combine(My.Settings.ArchDir, ListArch.CheckedItems(i))
            ' Only the archive copy is removed, and the Bup file stays, so ButIn can copy it back
            ' later.
            If File.Exists(dir2) Then File.Delete(dir2)
        Next
        GetFic()
    End Sub
End Class
End Namespace
