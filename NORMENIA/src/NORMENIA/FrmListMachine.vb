' Edits a list of machine names that settings keep as one pipe-delimited string. Load splits the
' stored string into the checked list box in upper case. Add, delete and import change only the
' on-screen list, and settings change only when Save joins the items back together and saves them.
' Export writes one name per line to a text file, and import reads that same format back. Messages
' use French or English text according to the UseFrench setting.
Imports Support

Namespace NORMENIA
Public Class FrmListMachine

    Private Sub ButAddMach_Click(sender As System.Object, e As System.EventArgs) Handles ButAddMach.Click
        Dim sNombre As String = InputBox(My.Resources.AjoutNomMachine, My.Resources.MachineList, "")
        ' InputBox returns an empty string on Cancel or blank input, so neither adds an item. The
        ' name is added as typed, with no upper-casing or duplicate check.
        If sNombre <> "" Then
            Dim iItem As Integer = ListMachine.Items.Add(sNombre)
        End If
    End Sub

    Private Sub ButDelMAchine_Click(sender As System.Object, e As System.EventArgs) Handles ButDelMAchine.Click
        Dim sTxt As String = My.Resources.DeleteMachine
        If SettingsModule.Settings.UseFrench = False Then
            sTxt = My.Resources.DeleteMachine_En
        End If
        Dim Reponse = MsgBox(sTxt, CType(MsgBoxStyle.YesNo + MsgBoxStyle.Information, MsgBoxStyle), My.Resources.MachineList)
        ' Answering No leaves the list untouched. Otherwise only checked items are removed.
        If Reponse = MsgBoxResult.No Then
            Exit Sub
        End If
        ' The loop walks backward so each RemoveAt shifts only items already visited. With items 0
        ' to 3 and items 1 and 2 checked, it removes 2 and then 1, and both indexes are still
        ' correct when used.
        For i As Integer = ListMachine.Items.Count - 1 To 0 Step -1
            If ListMachine.GetItemChecked(i) = True Then
                ListMachine.Items.RemoveAt(i)
            End If
        Next
    End Sub

    Private Sub btnQuit_Click(sender As System.Object, e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
        GC.Collect()
    End Sub

    Private Sub FrmListMachine_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ListMachine.Items.Clear()
        ' Save ends every name with a pipe, so "A|B|" splits into {"A","B",""}. The empty-string
        ' check drops that trailing element. Names are upper-cased here, so a name added in lower
        ' case shows in upper case after saving and reopening.
        Dim ListeMachine As String() = Split(SettingsModule.Settings.ListeDeMAchine, "|")
        For Each sMachine In ListeMachine
            If sMachine <> "" Then
                Dim iItem As Integer = ListMachine.Items.Add(sMachine.ToUpper)
            End If
        Next
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        If ListMachine.Items.Count > 0 Then
            Dim ListeMachine As String = ""
            ' Every item gets a trailing pipe, so "A" and "B" become "A|B|", which is the form
            ' Load expects.
            For i As Integer = 0 To ListMachine.Items.Count - 1
                ListeMachine += ListMachine.Items(i).ToString & "|"
            Next
            SettingsModule.Settings.ListeDeMAchine = ListeMachine
        Else
            ' An empty list is stored as an empty string, and Load then adds nothing.
            SettingsModule.Settings.ListeDeMAchine = ""
        End If
        SettingsModule.Settings.Save()
        If SettingsModule.Settings.UseFrench = True Then
            Dim qep = MsgBox(My.Resources.SaveDone, CType(MsgBoxStyle.Information, MsgBoxStyle), SettingsModule.Settings.NORMENIA_Version)
        Else
            Dim qep = MsgBox(My.Resources.SaveDone_En, CType(MsgBoxStyle.Information, MsgBoxStyle), SettingsModule.Settings.NORMENIA_Version)
        End If

    End Sub

    Private Sub ButExport_Click(sender As System.Object, e As System.EventArgs) Handles ButExport.Click
        Using sfd As New SaveFileDialog
            sfd.Title = My.Resources.SaveListMachine
            sfd.Filter = "Txt Files (*.txt)|*.txt"
            If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then

                ' There is only one filter, so every choice of file takes the Case Else branch.
                Select Case sfd.FilterIndex
                    Case Else
                        If System.IO.File.Exists(sfd.FileName) Then System.IO.File.Delete(sfd.FileName)
                        Try
                            Using sw As System.IO.StreamWriter = System.IO.File.CreateText(sfd.FileName)
                                For i As Integer = 0 To ListMachine.Items.Count - 1
                                    ' Each item is written on its own line, which is the format
                                    ' import reads back.
                                    sw.WriteLine(ListMachine.Items(i).ToString)
                                Next
                            End Using
                            If SettingsModule.Settings.UseFrench Then
                                Dim res = MsgBox(My.Resources.SaveDone, CType(MsgBoxStyle.Information, MsgBoxStyle), My.Resources.Infos)
                            Else
                                MsgBox(My.Resources.SaveDone_En, CType(MsgBoxStyle.Information, MsgBoxStyle), SettingsModule.Settings.NORMENIA_Version)
                            End If

                        Catch ex As Exception
                            ' Write errors are caught and shown as a message, so the form stays
                            ' open.
                            Dim res = MsgBox(ex.Message, CType(MsgBoxStyle.Information, MsgBoxStyle), My.Resources.Infos)
                        End Try

                End Select


            End If
        End Using
    End Sub

    Private Sub ButImport_Click(sender As System.Object, e As System.EventArgs) Handles ButImport.Click
        Using ofd As New OpenFileDialog
            ofd.Title = My.Resources.OpenListMachine
            ofd.Filter = "Txt Files (*.txt)|*.txt"
            If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then

                Select Case ofd.FilterIndex
                    Case Else
                        Try
                            Using sr As New System.IO.StreamReader(ofd.FileName)
                                Dim l = sr.ReadLine()
                                Do While Not l Is Nothing
                                    ' A line is skipped if an equal string is already in the list.
                                    ' The match is exact, so "abc" in the file and "ABC" in the
                                    ' list are both kept. Empty lines are added unless an empty
                                    ' item is already present.
                                    If ListMachine.Items.IndexOf(l) < 0 Then
                                        Dim iItem As Integer = ListMachine.Items.Add(l)
                                    End If
                                    l = sr.ReadLine()
                                Loop
                            End Using
                            If SettingsModule.Settings.UseFrench = True Then
                                Dim res = MsgBox(My.Resources.SaveDone, CType(MsgBoxStyle.Information, MsgBoxStyle), SettingsModule.Settings.NORMENIA_Version)
                            Else
                                Dim res = MsgBox(My.Resources.SaveDone_En, CType(MsgBoxStyle.Information, MsgBoxStyle), SettingsModule.Settings.NORMENIA_Version)
                            End If


                        Catch ex As Exception
                            ' Read errors are shown by their message. Lines read before the error
                            ' stay in the list.
                            Dim res = MsgBox(ex.Message, CType(MsgBoxStyle.Information, MsgBoxStyle), My.Resources.Error_)
                        End Try

                End Select


            End If
        End Using
    End Sub

End Class
End Namespace
