' Lets an operator record volume entries in a grid, keeps them in a per-project "Suivie.grdxml"
' file, and compares their summed volume with an estimate typed on the form. Loading reads the
' grid file, restores the estimate and block number from application settings, fills the operator
' choices and arranges the columns. Adding a row turns the add button off, and only a save that
' passes the checks on the last row turns it back on. Both load and save end by calling
' CalcVolume, which refreshes the total and difference labels. The grid can also be exported to an
' Excel file.
Imports System.Windows.Forms
Imports TouchKeyboard
Imports Support
Namespace NORMENIA
Public Class FrmSuiviVolume

    Private Sub btnShowKeyboard_Click(sender As Object, e As EventArgs) Handles btnShowKeyboard.Click
        Try
            Dim ProcessID As Long = 0
            Dim Result As Boolean = False
            Try
                Dim NomClavier As String = "osk.exe"
                ' Result records whether the redirection call succeeded, so the Finally block
                ' undoes it only in that case, passing back the same ProcessID value.
                Result = SystemHelper.Wow64DisableWow64FsRedirection(ProcessID)
                Process.Start(NomClavier)
            Catch ex As Exception
                Dim x As Process
                Try
                    ' If starting by name fails, the full System32 path is tried. A failure here
                    ' is passed on to the outer handler.
                    x = Process.Start("C:\windows\system32\osk.exe")
                Catch ex1 As Exception
                    Throw
                End Try

            Finally
                If Result Then RevertFsRedirection(ProcessID)
            End Try
        Catch ex As Exception
            ' Any failure from either launch attempt ends here, and the user gets a message in the
            ' configured language.
            If SettingsModule.Settings.UseFrench Then
                Dim rslt = MsgBox("Impossible d'accéder au clavier visuel", vbOKOnly)
            Else
                Dim rslt = MsgBox("Impossible to show VKB", vbOKOnly)
            End If
        End Try
    End Sub
    Private Function ExporterGrdVersFichierExcel() As Boolean
        ' Disposing the dialog through Using releases it even when the user cancels.
        Using fichierSauvegarde As New System.Windows.Forms.SaveFileDialog()
            fichierSauvegarde.Filter = "Fichier Excel (*.xls,)|*.xls"
            If (fichierSauvegarde.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                ' The existing file is deleted before SaveExcel writes the grid under the same
                ' name.
                If IO.File.Exists(fichierSauvegarde.FileName) Then
                    IO.File.Delete(fichierSauvegarde.FileName)
                End If
                Me.GrdSuivieVol.SaveExcel(fichierSauvegarde.FileName, C1.Win.C1FlexGrid.FileFlags.AsDisplayed)
                If (SettingsModule.Settings.UseFrench = True) Then
                    MsgBox("Fichier créé", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                Else
                    Dim Resu As MsgBoxResult = MsgBox("file created", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                End If
            End If
        End Using

        ' True is returned whether the file was written or the dialog was cancelled.
        Return True

    End Function

    Private Sub TxtVolumeEstim_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtVolumeEstim.KeyPress

        ' Only digits and control keys such as Backspace get through, so a decimal point or minus
        ' sign can't be typed, though pasted text can still reach the box.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then e.Handled = True
    End Sub

    Private Sub TxtVolumeEstim_TextChanged(sender As Object, e As EventArgs) Handles TxtVolumeEstim.TextChanged

    End Sub

    Private Sub FrmSuiviVolume_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Failures while attaching the touch keyboard are ignored, so the form still opens.
        If SettingsModule.Settings.UseVirtualKB Then
            Try
                TouchKeyboard.TouchKeyboard.HandleForm(Me)
            Catch ex As Exception

            End Try
        End If
        Dim oper As String = CType(SettingsModule.Settings.Operateur, String)
        Dim res As String() = Split(oper, "/")
        Dim maliste As String = ""
        ' The operators' "/" list; each item is followed by a semicolon, so "A/B" becomes "A;B;".
        For Each Item In res
            maliste = maliste + Item + ";"
        Next
        ' The grid file sits in a folder named after the last opened project under the project
        ' path, and the save handler builds the same path.
        Dim PathCompletFichierData As String = IO.Path.Combine(IO.Path.Combine(SettingsModule.Settings.PathProjet, SettingsModule.Settings.LastOpen), "Suivie.grdxml")

        If IO.File.Exists(PathCompletFichierData) Then
            Try
                Me.GrdSuivieVol.ReadXml(PathCompletFichierData)
                Me.GrdSuivieVol.AutoSizeCols(15)
            Catch ex As Exception
                Dim Resu As MsgBoxResult = MsgBox(ex.Message)
            End Try

        End If
        ' The values are stored per project, using LastOpen as the section, and default to "0"
        ' when nothing has been saved yet.
        TxtVolumeEstim.Text = GetSetting(System.Windows.Forms.Application.ProductName, SettingsModule.Settings.LastOpen, "TxtVolumeEstim", "0")
        Txtno_Bloc.Text = GetSetting(System.Windows.Forms.Application.ProductName, SettingsModule.Settings.LastOpen, "Txtno_Bloc", "0")
        GrdSuivieVol.Cols("Opérateur").ComboList = maliste
        ' If the loaded grid has no "N° Bloc" column, one is appended and moved to index 2.
        If GrdSuivieVol.Cols.IndexOf("N° Bloc") < 0 Then
            GrdSuivieVol.Cols.Add()
            GrdSuivieVol.Cols(GrdSuivieVol.Cols.Count - 1).Name = "N° Bloc"
            GrdSuivieVol.Cols(GrdSuivieVol.Cols.Count - 1).Caption = "N° Bloc"
            GrdSuivieVol.Cols.Move(GrdSuivieVol.Cols.Count - 1, 2)
        End If
        ' The DateTime column is always moved to the last position, after any added column.
        Dim Index As Integer = GrdSuivieVol.Cols.IndexOf("DateTime")
        GrdSuivieVol.Cols.Move(Index, GrdSuivieVol.Cols.Count - 1)

        Dim Result As Boolean = CalcVolume()
    End Sub

    Private Sub btnEnregistrer_Click(sender As Object, e As EventArgs) Handles btnEnregistrer.Click

        ' Only the last row, the one most recently added, is checked: "Effectué" must be filled
        ' first, then "Remarque", and nothing is saved until both hold a value.
        If IsDBNull(GrdSuivieVol.Item(GrdSuivieVol.Rows.Count - 1, "Effectué")) OrElse GrdSuivieVol.Item(GrdSuivieVol.Rows.Count - 1, "Effectué") Is Nothing Then
            If SettingsModule.Settings.UseFrench = False Then
                Dim rslt = MsgBox("The column 'Performed' is empty, fill it by specifying the operation's state!", vbInformation, "'Performed' column is empty")
            Else
                Dim rslt = MsgBox("La colonne 'Effectué' n'est pas remplie, remplir la en indiquant l'état de l'opération.!", vbInformation, "La colonne 'Effectué' est vide")

            End If
        Else
            If IsDBNull(GrdSuivieVol.Item(GrdSuivieVol.Rows.Count - 1, "Remarque")) OrElse GrdSuivieVol.Item(GrdSuivieVol.Rows.Count - 1, "Remarque") Is Nothing Then
                If SettingsModule.Settings.UseFrench = False Then
                    Dim rslt = MsgBox("Indicate the reason why the operation was not performed, FillIn the column 'Remarks'!", vbInformation, "Remarque")
                Else
                    Dim rslt = MsgBox("Indiquer la raison du non Deroulement de l'opération, remplir la colonne remarques.!", vbInformation, "Remarque")

                End If
            Else

                ' Text box values are saved to settings before the grid file is written, so they
                ' persist even if writing the XML fails.
                Dim PathCompletFichierData As String = IO.Path.Combine(IO.Path.Combine(SettingsModule.Settings.PathProjet, SettingsModule.Settings.LastOpen), "Suivie.grdxml")
                SaveSetting(System.Windows.Forms.Application.ProductName, SettingsModule.Settings.LastOpen, "TxtVolumeEstim", TxtVolumeEstim.Text)
                SaveSetting(System.Windows.Forms.Application.ProductName, SettingsModule.Settings.LastOpen, "Txtno_Bloc", Txtno_Bloc.Text)
                ' A failed delete is ignored, and WriteXml then tries to write over the existing
                ' file.
                If IO.File.Exists(PathCompletFichierData) Then
                    Try
                        IO.File.Delete(PathCompletFichierData)
                    Catch ex As Exception
                    End Try

                End If
                Try
                    Me.GrdSuivieVol.WriteXml(PathCompletFichierData)
                Catch ex As Exception
                    Dim Resu As MsgBoxResult = MsgBox(ex.Message)
                End Try
                ' The add button is turned back on only here, after both checks pass, which allows
                ' one unsaved new row at a time.
                ButAddVol.Enabled = True
                Dim Result As Boolean = CalcVolume()

            End If
        End If
    End Sub

    Private Function exportExcel() As Boolean
        Try
            Dim NomFichier As String = GetFichArchiveName()
            If IO.File.Exists(NomFichier) Then
                IO.File.Delete(NomFichier)
            End If
            ' The archive name comes from GetFichArchiveName, and any failure in naming, deleting
            ' or saving is swallowed.
            Me.GrdSuivieVol.SaveExcel(NomFichier, C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells)
        Catch ex As Exception
        End Try
    End Function

    Private Function CalcVolume() As Boolean
        Dim vol As Double = 0.0

        ' The loop starts at row 1, leaving out row 0, and skips DBNull cells, so rows without a
        ' volume add nothing.
        For i = 1 To Me.GrdSuivieVol.Rows.Count - 1
            If Not IsDBNull(GrdSuivieVol.Item(i, "Vol (m3)")) Then
                vol += GrdSuivieVol.Item(i, "Vol (m3)")
            End If
        Next
        LabVolumeTotal.Text = vol.ToString
        ' Example: volumes 2.5 and 4 with an estimate of 10 give a total of 6.5 and a difference
        ' of -3.5; if the estimate is not numeric, the difference label keeps its previous text.
        If IsNumeric(TxtVolumeEstim.Text) Then
            LabDiff.Text = (vol - Val(TxtVolumeEstim.Text)).ToString

        End If
        Return True

    End Function

    Private Function GetFichArchiveName() As String
        Dim Resultat As String = ""
        Try
            Dim Debutsemaine As Date
            ' DayOfWeek.Sunday is 0, so the offset is minus (today minus (JourneArchivage + 1))
            ' days. With JourneArchivage 0 on a Wednesday (3), the date moves back 2 days to
            ' Monday.
            If Now.DayOfWeek >= SettingsModule.Settings.JourneArchivage + 1 Then
                Debutsemaine = Now.AddDays(DayOfWeek.Sunday - (Now.DayOfWeek - (SettingsModule.Settings.JourneArchivage + 1)))
                Resultat = Debutsemaine.ToString("dd_MMM_yyyy") + "-" + SettingsModule.Settings.IdMAchine
                Resultat = IO.Path.Combine(SettingsModule.Settings.ArchDir, Resultat + "-Diary.grdxml")
            Else
                ' When today comes before that weekday, 7 more days are subtracted. With
                ' JourneArchivage 0 on a Sunday (0), the date moves back 0 - 1 + 7 = 6 days to the
                ' previous Monday.
                Debutsemaine = Now.AddDays(DayOfWeek.Sunday - (Now.DayOfWeek - (SettingsModule.Settings.JourneArchivage + 1) + 7))
                Resultat = Debutsemaine.ToString("dd_MMM_yyyy") + "-" + SettingsModule.Settings.IdMAchine
                Resultat = IO.Path.Combine(SettingsModule.Settings.ArchDir, Resultat + "-Diary.grdxml")
            End If
            ' If an exception occurs, a message is shown and the function returns Nothing.
            GetFichArchiveName = Resultat
        Catch ex As Exception
            Dim rslt = MsgBox("Erreur de cration du fichier" & ex.Message, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)

        End Try
    End Function

    Private Sub btnAjoutVolume_Click(sender As Object, e As EventArgs) Handles ButAddVol.Click
        Try
            Dim newrow As C1.Win.C1FlexGrid.Row = Me.GrdSuivieVol.Rows.Add

            ' The timestamp is stored as text in the dd/MM/yyyy HH:mm:ss format, and the operator
            ' and block number are copied into the new row at the same time.
            Me.GrdSuivieVol.Item(Me.GrdSuivieVol.Rows.Count - 1, "DateTime") = Now.ToString("dd/MM/yyyy HH:mm:ss")
            Me.GrdSuivieVol.Item(Me.GrdSuivieVol.Rows.Count - 1, "Opérateur") = SettingsModule.Settings.OperateurEnCours
            Me.GrdSuivieVol.Item(Me.GrdSuivieVol.Rows.Count - 1, "N° Bloc") = Txtno_Bloc.Text
            ' Disabling the button makes the user save, passing the checks in
            ' btnEnregistrer_Click, before adding another row. If adding fails, the button stays
            ' enabled.
            ButAddVol.Enabled = False
        Catch ex As Exception
            ButAddVol.Enabled = True

        End Try

    End Sub

    ''' <summary>
    ''' The Boolean result is not used; the export function shows its own confirmation message.
    ''' </summary>
    Private Sub btnExportVersfichierExcell_Click(sender As Object, e As EventArgs) Handles ButExport.Click
        Dim resutl = ExporterGrdVersFichierExcel()
    End Sub
End Class
End Namespace
