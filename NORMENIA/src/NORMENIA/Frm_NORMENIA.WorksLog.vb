' Keeps a field work log in the Grdtravaux grid and handles several toolbar actions of the main
' form. AppendTravauxEntry opens or closes log rows with timestamps, operator and duration, then
' rewrites the whole grid to a weekly workbook plus an XML copy. GetArchivePath builds that weekly
' file name and then calls ArchiveOldFiles, which zips and deletes older weekly workbooks once
' more than two exist. The other handlers show modal dialogs, toggle the double pass mode with a
' blinking timer, send archives, switch the identify map action, report zip progress and reload
' image layers.
Imports System.IO
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.DataProducts.RasterData

Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

#Region "Attributes"
#End Region

    ''' <summary>
    ''' Incremente une ligne pour suivie du travail sur le terrain
    ''' </summary>
    Private Sub OpenOperatorDialog(ByVal sender As Object, ByVal e As EventArgs) Handles ButOper.Click
        ' The dialog is shown modally and disposed before the settings are read, so the label and
        ' title reflect whatever the settings hold once it closes.
        Dim Oper As New FrmOperateur
        Dim res As System.Windows.Forms.DialogResult = Oper.ShowDialog
        Oper.Dispose()
        System.GC.Collect()
        If My.Settings.ShowOpeName = True Then
            ' OpeOnMap takes precedence over OpeOnTitle; if neither is set, the label and title
            ' are left as they were.
            If My.Settings.OpeOnMap = True Then
                LabOpeName.Visible = True
                LabOpeName.Text = My.Settings.OperateurEnCours
                Me.Text = "GALRALIX - NORMENIA - " & My.Settings.PathProjet & "\" & My.Settings.LastOpen
            ElseIf My.Settings.OpeOnTitle = True Then
                Me.Text = "GALRALIX - NORMENIA - " & My.Settings.PathProjet & "\" & My.Settings.LastOpen & " - " & My.Settings.OperateurEnCours
                LabOpeName.Text = ""
                LabOpeName.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Permet de faire clignoter le label travaux
    ''' </summary>
    Private Sub ToggleTravauxBlink(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerSweep.Tick
        ' Each tick swaps the two colours; any background other than white becomes white on the
        ' next tick.
        If LabTravaux.BackColor = Color.White Then
            LabTravaux.BackColor = Color.Red
            LabTravaux.ForeColor = Color.White
        Else
            LabTravaux.BackColor = Color.White
            LabTravaux.ForeColor = Color.Red
        End If
    End Sub
    ''' <summary>
    ''' Permet de calculer le temps passé sur chaque activité
    ''' </summary>
    Private Sub AppendTravauxEntry(ByVal ActivityStart As Boolean, ByVal ActivityChange As Boolean, ByVal ActivityEnd As Boolean, ByVal Activity As String)
        ' Start takes precedence over end, and end over change; if no flag is set, only the save
        ' step below runs.
        If ActivityStart = True Then
            ' The new row is the last one, so every write below addresses it with Rows.Count - 1.
            Me.Grdtravaux.Rows.Count += 1
            Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, HeadStart) = Now.ToString(Lang.FormatDate)
            Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, Activit) = Activity
            Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, [Operator]) = My.Settings.OperateurEnCours
        Else
            If ActivityEnd = True Then
                Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, HeaderEnd) = Now.ToString(Lang.FormatDate)
                ' Duration is filled in only when the row has a start time; otherwise only the end
                ' time is written.
                If Not IsDBNull(Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, HeadStart)) Then
                    ' The start is parsed back from its text, so Lang.FormatDate must produce text
                    ' CDate can read.
                    Dim DtStart As Date = CDate(Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, HeadStart))
                    Dim DtEnd As Date = Now
                    Dim ActTime As TimeSpan = DtEnd.Subtract(DtStart)
                    Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, Duree) = ActTime.TotalMinutes.ToString(Lang.FormatDouble)
                    ' Example: 65.5 minutes gives TotalMinutes 65.5 and the text "1h05h30''".
                    Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, DureeString) = ActTime.Hours.ToString & "h" & ActTime.Minutes.ToString("00") & "h" & ActTime.Seconds.ToString("00") & "''"
                    Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, [Operator]) = My.Settings.OperateurEnCours
                    MsgBox("Tu as passé " & ActTime.Hours.ToString & "h" & ActTime.Minutes.ToString("00") & "h" & ActTime.Seconds.ToString("00") & "'' sur la tache: " & CStr(Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, Activit)), MsgBoxStyle.OkOnly)
                End If
            ElseIf ActivityChange = True Then
                Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, HeaderEnd) = Now.ToString(Lang.FormatDate)
                ' A change closes the current row and opens the next one; this branch converts the
                ' start cell with no null check, so the last row must already have a start time.
                Dim Start As Date = CDate(Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, HeadStart))
                Dim ActTime As TimeSpan = Now.Subtract(Start)
                Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, Duree) = ActTime.TotalMinutes.ToString(Lang.FormatDouble)
                Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, DureeString) = ActTime.Hours.ToString & "h" & ActTime.Minutes.ToString("00") & "h" & ActTime.Seconds.ToString("00") & "''"

                Me.Grdtravaux.Rows.Count += 1
                Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, HeadStart) = Now.ToString(Lang.FormatDate)
                Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, Activit) = Activity
                Me.Grdtravaux(Me.Grdtravaux.Rows.Count - 1, [Operator]) = My.Settings.OperateurEnCours
            End If
        End If
        ' The save runs after every call and rewrites both files completely; any error is ignored
        ' and the grid keeps its rows.
        Try
            Dim Filename As String = Me.GetArchivePath
            ' The XML copy sits next to the workbook with the same name and a .xml extension, and
            ' its path is kept in _operationName.
            _operationName = Path.ChangeExtension(Filename, ".xml")
            If File.Exists(Filename) Then
                File.Delete(Filename)
            End If
            Me.Grdtravaux.SaveExcel(Filename, C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells)
            If File.Exists(_operationName) Then
                File.Delete(_operationName)
            End If
            Me.Grdtravaux.WriteXml(_operationName)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Permet de retourner le nom du fichier d'archivage du suivi de travail sur le terrain
    ''' </summary>
    ''' <returns>Le nom du fichier</returns>
    Private Function GetArchivePath() As String
        Dim DirRep As String = ""
        Dim MyDate As Date
        Try
            ' DayOfWeek runs from Sunday = 0 to Saturday = 6, and JourneArchivage + 1 is the first
            ' day of the archive week. Example: with JourneArchivage 0, a Wednesday (3) goes back
            ' 2 days to Monday, while a Sunday (0) goes back 0 - 1 + 7 = 6 days to the previous
            ' Monday.
            If Not Now.DayOfWeek < My.Settings.JourneArchivage + 1 Then
                'Archivage du suivi de travail sur la semaine en cours
                MyDate = Now.AddDays(-(Now.DayOfWeek - (My.Settings.JourneArchivage + 1)))
                ' All calls within the same week therefore give the same name,
                ' yyyyMMdd_IdMAchine_Suivi_Travail.xls.
                DirRep = MyDate.ToString("yyyyMMdd") & "_" & My.Settings.IdMAchine
                GetArchivePath = System.IO.Path.Combine(My.Settings.ArchDir, DirRep & "_Suivi_Travail.xls")
            Else
                MyDate = Now.AddDays(-(Now.DayOfWeek - (My.Settings.JourneArchivage + 1) + 7))
                DirRep = MyDate.ToString("yyyyMMdd") & "_" & My.Settings.IdMAchine
                GetArchivePath = System.IO.Path.Combine(My.Settings.ArchDir, DirRep & "_Suivi_Travail.xls")
            End If
        Catch ex As Exception
            ' After an error the function returns no path, and the caller's save then fails
            ' silently.
            MsgBox("Error" & ex.Message, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
        End Try
        ' Archiving runs on every call, after the name has been computed.
        ArchiveOldFiles()
    End Function
    ''' <summary>
    ''' Archivage du suivi sur le terrain
    ''' </summary>
    Private Sub ArchiveOldFiles()
        ' Weekly workbooks are archived only while more than this many remain.
        Dim NbFiles As Integer = 2 ' On copie dans l'archive tant qu'il reste au moins 3 fichiers d'archive 
        Dim MaListeFichier() As String = Nothing
        ' Only the top level of ArchDir is searched, for files matching the weekly workbook
        ' pattern.
        MaListeFichier = Directory.GetFiles(My.Settings.ArchDir, "*_Suivi_Travail.xls")
        Dim NbrFiles As Integer = MaListeFichier.Length
        Dim ZipFileName As String
        Dim FileName As String = CDate(Now).ToString("yyyyMMdd") & My.Settings.IdMAchine & "_Suivi_travail.zip"
        Dim RepArchive As String = System.IO.Path.Combine(My.Settings.ArchDir, "ARCHIVE")
        If Not Directory.Exists(RepArchive) Then
            Directory.CreateDirectory(RepArchive)
        End If
        If NbrFiles > NbFiles Then
            Dim MyZip As New C1.C1Zip.C1ZipFile
            ZipFileName = System.IO.Path.Combine(RepArchive, FileName)
            If File.Exists(ZipFileName) Then
                Dim J As Integer = 0
                ' The counter is prepended to the current name each time, so the names grow:
                ' "name", then "0name", then "10name".
                While File.Exists(ZipFileName)
                    ZipFileName = System.IO.Path.Combine(RepArchive, J.ToString & Path.GetFileName(ZipFileName))
                    J += 1
                End While
            End If
            If NbrFiles > 2 Then
                Try
                    Dim DtImgFiles As New Data.DataTable
                    Dim ColName As Data.DataColumn = DtImgFiles.Columns.Add(FullPath, GetType(System.String))
                    Dim ColCDate As Data.DataColumn = DtImgFiles.Columns.Add(CreatDt, GetType(System.String))
                    DtImgFiles.AcceptChanges()
                    MyZip.Create(ZipFileName)
                    For Each ImgFiles As String In MaListeFichier
                        Dim afichier As New FileInfo(ImgFiles)
                        Dim row As DataRow = DtImgFiles.NewRow
                        row(FullPath) = ImgFiles
                        ' The creation time is recorded, but the sort below uses only the path.
                        row(CreatDt) = afichier.CreationTime.ToString(Lang.FormatDate)
                        DtImgFiles.Rows.Add(row)
                    Next
                    DtImgFiles.AcceptChanges()
                    ' An empty filter keeps every row, sorted by path in ascending order. Because
                    ' the file names start with yyyyMMdd, the oldest weeks come first.
                    Dim TriRow() As DataRow = DtImgFiles.Select("", FullPath)
                    For Each tempRow As DataRow In TriRow
                        MyZip.Entries.Add(tempRow(FullPath))
                        Try
                            ' A failed delete is ignored, but the file still counts as archived.
                            File.Delete(tempRow(FullPath))
                        Catch ex As Exception
                        End Try
                        NbrFiles -= 1
                        ' Example: with 5 workbooks, the first 3 are zipped and deleted, and the 2
                        ' last by path stay.
                        If NbrFiles <= 2 Then
                            MyZip.Close()
                            MyZip = Nothing
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Active ou désactive le suivi de volume 
    ''' </summary>
    Private Sub OpenVolumeMonitor(ByVal sender As Object, ByVal e As EventArgs) Handles ButSuivieVol.Click
        ' The volume dialog runs modally and is disposed as soon as it closes.
        Dim VolumeProduction As New FrmSuiviVolume
        Dim res As System.Windows.Forms.DialogResult = VolumeProduction.ShowDialog
        VolumeProduction.Dispose()
        System.GC.Collect()
    End Sub
    Private Sub ToggleDoublePass(ByVal sender As Object, ByVal e As EventArgs) Handles ButDoublepass.Click
        ' Each click inverts the mode, and the button text, colours and timer follow the new
        ' state.
        _doublePassActive = Not _doublePassActive
        If _doublePassActive = True Then
            ButDoublepass.BackColor = Color.Red
            ButDoublepass.ForeColor = Color.White
            If My.Settings.UseFrench = True Then
                ButDoublepass.Text = "Double passage"
            Else
                ButDoublepass.Text = "Second pass"
            End If
            TimerDoubPas.Start()
            ' The shared ReadyFlag mirrors the double pass state.
            Support.SystemHelper.ReadyFlag = True
        Else
            TimerDoubPas.Stop()
            ButDoublepass.BackColor = Color.LightGray
            ButDoublepass.ForeColor = Color.Black
            If My.Settings.UseFrench = True Then
                ButDoublepass.Text = "Passage unique"
            Else
                ButDoublepass.Text = "Single pass"
            End If
            Support.SystemHelper.ReadyFlag = False
        End If
    End Sub
    ''' <summary>
    ''' Same blink scheme as the work label: each tick swaps white and red.
    ''' </summary>
    Private Sub ToggleDoublePassBlink(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDoubPas.Tick
        If ButDoublepass.BackColor = Color.White Then
            ButDoublepass.BackColor = Color.Red
            ButDoublepass.ForeColor = Color.White
        Else
            ButDoublepass.BackColor = Color.White
            ButDoublepass.ForeColor = Color.Red
        End If
    End Sub

    Private Sub SendArchives(ByVal sender As Object, ByVal e As EventArgs) Handles MnuSendFTP.Click
        ' The archive cycle runs before the transfer, and the completion message appears only when
        ' SendArchiveFiles returns True.
        Call RunArchiveCycle(False)
        If Ftp.SendArchiveFiles(True) = True Then
            Call ShowTransferCompleted()
        End If
    End Sub

    ''' <summary>
    ''' Identifie les objets de la carte 
    ''' </summary>
    Private Sub ToggleIdentifyMode(ByVal sender As Object, ByVal e As EventArgs) Handles chkIdentify.CheckedChanged
        ' Clicks are ignored until the mobile map has been set.
        If _valvobexMobileMap Is Nothing Then
            Return
        End If
        If chkIdentify.Checked = True Then
            Me.Map1.MapAction = New IdentifyMapAction(Me.MobileCache1)
            chkIdentify.BackColor = Color.Orange
        Else
            Me.Map1.MapAction = Nothing
            ' The checkbox is placed on the map so that its transparent background shows the map
            ' beneath it.
            chkIdentify.Parent = Map1
            chkIdentify.BackColor = Color.Transparent
        End If
    End Sub

    Private Sub OnZipProgress(ByVal sender As Object, ByVal e As C1.C1Zip.ZipProgressEventArgs) Handles _zip.Progress
        Try
            LoadProgress.Maximum = 100
            ' A zero length is skipped to avoid dividing by zero. Example: position 512 of 2048
            ' gives 25.
            If e.FileLength > 0 Then
                LoadProgress.Value = CInt((e.Position / e.FileLength) * 100)
                ' DoEvents lets the progress bar repaint while the zip operation is still running.
                System.Windows.Forms.Application.DoEvents()
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Ajoute des images aux projets
    ''' </summary>
    Private Sub AddJpgLayer(ByVal sender As Object, ByVal e As EventArgs) Handles MenuAddImages.Click
        ' Existing image layers are removed before the dialog so that they can be rebuilt from the
        ' folder afterwards.
        If Not _tileCacheLayer Is Nothing Then
            Me.Map1.MapLayers.Remove(Me._tileCacheLayer)
            _tileCacheLayer = Nothing
            chkImg.Visible = False
            ButSendImgBack.Visible = False
            chkImg.Checked = False
            TrB.Visible = False
            System.GC.Collect()
        End If
        If Not _rasterLayer Is Nothing Then
            Me.Map1.MapLayers.Remove(Me._rasterLayer)
            _rasterLayer = Nothing
            System.GC.Collect()
        End If
        Dim AddImgFrm As New FrmAddJPG
        Dim res As System.Windows.Forms.DialogResult = AddImgFrm.ShowDialog
        AddImgFrm.Dispose()
        ' Layers are reloaded whatever the dialog result was.
        Call LoadRasterFromFolder()
        Call LoadTileCacheLayers()
        System.GC.Collect()
    End Sub

End Class
End Namespace
