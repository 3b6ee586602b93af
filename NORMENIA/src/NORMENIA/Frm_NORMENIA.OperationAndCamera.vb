' This part of the main form matches a SQLite file's "TR" tables against two row layouts, opens
' the operator and work dialog, drives a DirectShow camera preview in a split container, and turns
' a camera frame into a geotagged photo and a point feature. DetectDatabaseLayout reads each
' candidate table through QueryDataTable and compares it with the lists from GetColumnNames.
' QueryDataTable returns Nothing after a failure, so its callers must handle that. For a photo,
' the GPS position is converted to decimal degrees, the frame goes through two temporary files,
' and WriteGpsExif writes it into the project photo folder. The user then views it and names it,
' and InsertFeatureRecord saves a point at the projected position.
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.Geometries
Imports System.IO
Imports System.Data.SQLite
Imports Support

Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

    Private Sub OnTimer1Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
    End Sub

    ''' <summary>
    ''' Fills t1 with the first table whose "libelle" values include all seven names from
    ''' GetColumnNames(True), and t2 with the last table that includes all five from
    ''' GetColumnNames(False). t1 is set only while it is still empty, so a non-empty value passed
    ''' in is kept. Any exception, such as a table without a "libelle" column or a Nothing result
    ''' from QueryDataTable, stops the scan for all later tables and shows a message.
    ''' </summary>
    Private Sub DetectDatabaseLayout(SqliteFile As String, ByRef t1 As String, ByRef t2 As String)
        Dim Tab_ActifTables As New ArrayList
        Dim Tab_ActifNames As New ArrayList
        Dim Tab_ActifTableColumns As New ArrayList
        Dim dt As New System.Data.DataTable
        Dim File As String

        Dim mycon As SQLiteConnection
        Dim dtSchema As DataTable
        Dim strstartcon As String
        Dim colcount As Integer
        Dim Table As Integer
        Dim x As Integer

        Try
            strstartcon = "Data Source=" + SqliteFile
            mycon = New SQLiteConnection
            mycon.ConnectionString = strstartcon
            If mycon.State = ConnectionState.Closed Then mycon.Open()
            ' The COLUMNS schema has one row per column, so a table name ending in "TR" is added
            ' once for each of its columns, and the loop below visits that table that many times.
            dtSchema = mycon.GetSchema("COLUMNS")
            For Each Row As System.Data.DataRow In dtSchema.Rows
                'Liste de toutes les tables et toutes les colonnes
                If Row("TABLE_NAME").ToString.EndsWith("TR") Then
                    Tab_ActifTables.Add(Row("TABLE_NAME"))
                End If
            Next
            colcount = Tab_ActifTables.Count - 1
            For Table = 0 To colcount
                File = "Select * from " + Tab_ActifTables(Table) + " t"

                ' The string passed as File is the SQL text. QueryDataTable opens its own
                ' connection for each query.
                dt = QueryDataTable(File, SqliteFile)
                Tab_ActifTableColumns = New ArrayList
                Tab_ActifTableColumns = GetColumnNames(True)
                Tab_ActifNames.Clear()
                For Each Row As System.Data.DataRow In dt.Rows
                    Tab_ActifNames.Add(Row("libelle").ToString)
                Next
                'If any col in liste is not in tab_temp then out
                For x = 0 To Tab_ActifTableColumns.Count - 1
                    ' The names compared are values stored in the "libelle" column, not column
                    ' names. ArrayList.IndexOf is case-sensitive. The loop leaves x at the list
                    ' length only when every name is found. For example, if "RaC" is missing, it
                    ' exits with x = 4.
                    If Tab_ActifNames.IndexOf(Tab_ActifTableColumns(x)) < 0 Then Exit For
                Next
                ' The 7 here and the 5 below must match the lengths of the two lists in
                ' GetColumnNames.
                If x = 7 Then
                    If t1 = "" Then t1 = Tab_ActifTables(Table)
                End If

                Tab_ActifTableColumns = GetColumnNames(False)
                For x = 0 To Tab_ActifTableColumns.Count - 1
                    If Tab_ActifNames.IndexOf(Tab_ActifTableColumns(x)) < 0 Then Exit For
                Next
                If x = 5 Then
                    t2 = Tab_ActifTables(Table)
                End If
            Next
        Catch ex As Exception
            If Settings.UseFrench Then
                MsgBox("??? " & SqliteFile & ex.Message, MsgBoxStyle.Critical, "")
            Else
                MsgBox("  Corrupted_File : " & SqliteFile & ex.Message, MsgBoxStyle.Critical, "")
            End If
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the names a table must hold as "libelle" values. True gives seven and False gives
    ''' five. Case matters, since "RefExt" and "refext" are separate entries.
    ''' </summary>
    Private Function GetColumnNames(ByVal NameStr As Boolean) As ArrayList
        Dim Tab As New ArrayList

        If NameStr Then

            Tab.Add("libelle")
            Tab.Add("type")
            Tab.Add("color")
            Tab.Add("RefExt")
            Tab.Add("RaC")
            Tab.Add("Lati")
            Tab.Add("Longi")
        Else

            Tab.Add("idcp")
            Tab.Add("libelle")
            Tab.Add("type")
            Tab.Add("color")
            Tab.Add("refext")
        End If
        Return Tab
    End Function

    ''' <summary>
    ''' Fills a new DataTable from the SQL in File. The adapter opens and closes the connection
    ''' around Fill. On failure it shows a message and returns Nothing instead of raising.
    ''' </summary>
    Private Function QueryDataTable(File As String, SqliteFile As String) As DataTable
        Dim da As SQLiteDataAdapter = Nothing
        Try
            Dim constr As String = "Data Source=" + SqliteFile
            Dim dt As New DataTable()
            da = New SQLiteDataAdapter(File, constr)

            da.Fill(dt)
            Return dt
        Catch ex As Exception
            da.Dispose()
            GC.Collect()
            ' Only a file that SQLite does not read as a database is deleted before the message is
            ' shown; any other query failure leaves the file and its data in place.
            If IsUnreadableDatabase(ex) Then System.IO.File.Delete(SqliteFile)
            If Settings.UseFrench Then
                Dim errAnswer As MsgBoxResult = MsgBox(ex.Message + "  Fichier Corrompu : " + SqliteFile, MsgBoxStyle.Critical, "")
            Else
                MsgBox(ex.Message + "   Corrupted_File : " + SqliteFile, MsgBoxStyle.Critical, "")
            End If
            ' The Finally block still runs after this Return and disposes the adapter a second
            ' time.
            Return Nothing
        Finally
            If da IsNot Nothing Then
                da.Dispose()
                GC.Collect()
            End If
        End Try
    End Function

    Private Sub OnOperationClick(sender As System.Object, e As System.EventArgs) Handles ButInfOpe_TR.Click
        ShowOperationDialog()
    End Sub
    Private Sub ShowOperationDialog()
        Dim frmTrav As New FrmOpera_Trav
        ' _currentOperator carries the operator and _currentWork the work. An empty value
        ' from the dialog keeps the previous one.
        frmTrav._currentOperator = _currentOperator
        frmTrav._currentWork = _currentWork
        Dim intResult = frmTrav.ShowDialog()
        If frmTrav._currentOperator <> "" Then
            _currentOperator = frmTrav._currentOperator
        End If
        If frmTrav._currentWork <> "" Then
            _currentWork = frmTrav._currentWork
            LabTravaux.Text = "Op. " & frmTrav._currentWork
            ' Exactly one of the first two flags is True: the first when no work was cached
            ' before, the second when one was. The call must come before the cache update on the
            ' next line so that these flags describe the previous work.
            AppendTravauxEntry(SystemHelper.CachedValue = "", SystemHelper.CachedValue <> "", False, frmTrav._currentWork)
            SystemHelper.CachedValue = frmTrav._currentWork
        End If
        ' Visibility follows the setting whether or not the dialog changed anything.
        ' OnShowPercentClick sets this setting to False.
        LabTravaux.Visible = Settings.WelrilinEpand
        If Settings.ShowOpeName = True Then
            LabOpeName.Visible = True
            ' With the ID configuration, UseAbat takes precedence over UseTransp. If neither is
            ' set, the label is shown with its previous text.
            If Settings.UseIdDeConfig = True Then
                If Settings.UseAbat = True Then
                    LabOpeName.Visible = True
                    LabOpeName.Text = "Ab. " & Settings.NoAbbateuse
                ElseIf Settings.UseTransp = True Then
                    LabOpeName.Visible = True
                    LabOpeName.Text = "Tr. " & Settings.NoTransporteur
                End If
            Else
                LabOpeName.Visible = True
                ' The label text comes from the setting, not from _currentOperator chosen in the
                ' dialog.
                LabOpeName.Text = Settings.OperateurEnCours
            End If
        Else
            LabOpeName.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Acts only while the camera is enabled. The controls are raised again after the restart so
    ''' they stay above the video control.
    ''' </summary>
    Private Sub OnCameraPanelChanged(sender As System.Object, e As System.EventArgs) Handles CameraSelector.SelectedIndexChanged
        If _cameraEnabled = True Then
            If CameraSelector.Items.Count > 0 Then
                StopCamera()
                If CameraSelector.Items.Count > 0 Then
                    StartCamera()
                    CameraSelector.BringToFront()
                    PanCamInButton.BringToFront()
                    ButPanCamOut.BringToFront()
                    ButcloseCam.BringToFront()
                End If
                Me.Refresh()
                Me.Invalidate()
            Else
                SpCont.Panel1Collapsed = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stops any running source first, so only one device streams at a time. If nothing is
    ''' selected, it picks the first entry. The selector's items must be in the same order as
    ''' _videoDevices, because the same index picks the device. Any failure is ignored and the
    ''' preview simply stays stopped.
    ''' </summary>
    Private Sub StartCamera()
        Try
            StopCamera()
            If CameraSelector.Items.Count > 0 Then
                If CameraSelector.SelectedIndex = -1 Then
                    CameraSelector.SelectedIndex = 0
                End If
            End If
            If CameraSelector.SelectedIndex > -1 Then
                If CameraSelector.Text <> "" Then
                    Dim vidsource As New AForge.Video.DirectShow.VideoCaptureDevice(_videoDevices.Item(CameraSelector.SelectedIndex).MonikerString)
                    VideoPlay.VideoSource = vidsource
                    VideoPlay.Start()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub StopCamera()
        VideoPlay.SignalToStop()
        ' Blocks until the capture thread has ended, so a restart never overlaps the old source.
        VideoPlay.WaitForStop()
    End Sub

    Private Sub OnShrinkPanelClick(sender As System.Object, e As System.EventArgs) Handles PanCamInButton.Click
        If SpCont.Panel1Collapsed = True Then SpCont.Panel1Collapsed = False
        ' Shrinks by 50 only while the distance is above 100. For example, 120 becomes 70, and
        ' further clicks leave it at 70.
        If SpCont.SplitterDistance > 100 Then
            SpCont.SplitterDistance -= 50
        End If
    End Sub
    Private Sub OnGrowPanelClick(sender As System.Object, e As System.EventArgs) Handles ButPanCamOut.Click
        If SpCont.Panel1Collapsed = True Then SpCont.Panel1Collapsed = False
        If SpCont.SplitterDistance < SpCont.Width Then
            ' The panel grows in 50-pixel steps up to the largest distance the control takes.
            SpCont.SplitterDistance = System.Math.Min(SpCont.SplitterDistance + 50, SpCont.Width - SpCont.Panel2MinSize - SpCont.SplitterWidth)
        End If
    End Sub
    Private Sub OnCollapseRightPanel(sender As System.Object, e As System.EventArgs) Handles ButcloseCam.Click
        ' Hides the camera panel and keeps the map panel shown.
        SpCont.Panel2Collapsed = True
        SpCont.Panel1Collapsed = False
    End Sub

    Private Sub OnDeleteTrackClick(sender As System.Object, e As System.EventArgs) Handles MnuDeleteTrack.Click
        If SystemHelper.RequirePasswordDialog() = False Then
            Exit Sub
        End If
        ' The archive cycle runs before the delete dialog opens. The map is redrawn afterward to
        ' drop deleted tracks, and redraw errors are ignored.
        RunArchiveCycle(False)
        Using frmDeletTrack As FrmDeleteTrack = New FrmDeleteTrack(MobileCache1) 'We pass the cache object created when the project is open.
            frmDeletTrack.ShowDialog()
        End Using
        Try
            Map1.Invalidate()
        Catch
        End Try
    End Sub
    Private Sub OnShowPercentClick(sender As System.Object, e As System.EventArgs) Handles ButAddVoyage.Click
        Dim ptX, ptY As Double
        ptY = 0
        ptX = 0
        Dim frmp As FrmPourcEss
        Dim intResult As DialogResult

        frmp = New FrmPourcEss

        If _valvobexMobileMap IsNot Nothing Then
            Dim Location As MobileGPS = _valvobexMobileMap.MobileGPS
            If Location IsNot Nothing Then
                Dim coord As Coordinate = Location.GetCoordinate
                If coord IsNot Nothing Then
                    ptX = coord.X
                    ptY = coord.Y
                End If
            End If
        End If
        ' The setting is cleared and saved before the test below. This also hides LabTravaux the
        ' next time ShowOperationDialog runs.
        Settings.WelrilinEpand = False
        Settings.Save()
        If Settings.WelrilinEpand Then

        Else
            intResult = frmp.ShowDialog
        End If
        frmp.Dispose()
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Fills the attribute values for a new "TR" polyline from the user's choices. The array is
    ''' sized to the layer's column count, so type goes to the first column and colour to the third,
    ''' and all others stay Nothing. The layer needs at least three columns. Cancelling sets
    ''' e.cancel and leaves e.values unset.
    ''' </summary>
    Public Sub SetValuesPolylineHandler(sender As Object, e As MobilePolylineCapture.SetValuesEventArgs)
        ' Get the schema source 
        Dim SchemaSource As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureSource

        SchemaSource = _valvobexMobileMap.GetMobileLayer("TR").GetFeatureSource()

        ' Get array of values for the schema 
        Dim Values(SchemaSource.Columns.Count - 1) As Object

        Dim Typ As String = ""
        Dim Col As String = ""
        Using frmLine As FrmSetPolyline = New FrmSetPolyline()
            Dim intResult = frmLine.ShowDialog()
            If frmLine.Cancel = True Then
                e.cancel = True
                Exit Sub
            Else
                Typ = frmLine.Type
                Col = frmLine.Couleur
            End If
        End Using

        Values(0) = Typ
        Values(2) = Col

        ' Finally assign the values to the editor 
        e.values = Values

    End Sub

    Private Sub OnCaptureGeometryClick(sender As System.Object, e As System.EventArgs) Handles ButCaptGeom.Click
        If _valvobexMobileMap Is Nothing Then Exit Sub

        Dim location As MobileGPS = _valvobexMobileMap.MobileGPS
        ' With an active GPS, the only effect is hiding the waypoint checkbox.
        If Not location.IsActive Then
            If Settings.UseFrench Then
                Dim va As MsgBoxResult = MsgBox("Vous devez activer le GPS RTK avant d'utiliser cette option", MsgBoxStyle.Information,
                                                     "GPS is needed to measure points!")
            Else
                MsgBox("You must Activate RTK GPS Before Using this option", MsgBoxStyle.Information,
                                                     "GPS is needed to measure points!")
            End If
        Else
            CreateWaypointsCheckBox.Visible = False
        End If
    End Sub

#Region "Fonctions utiles pour les coordonnées du GPS "


    ''' <summary>
    ''' Tab slots 1 to 5 feed refext, type, RaC, Lati and Longi. Each is written only when the
    ''' feature source has that column, and color is always "Green". A Nothing in slot 1 returns
    ''' before the map redraw. An array shorter than six, or any other error, is swallowed. In the
    ''' slot case this happens before the row is added, so nothing is saved.
    ''' </summary>
    Private Sub InsertFeatureRecord(coord As Geometries.Coordinate, Tab() As Object)
        Try
            'Add the object to the VALVOBEX_Tables in the null sqlite.

            Dim fs As FeatureSource = MobileCache1.FeatureSources("VALVOBEX_Tables")
            Dim data As FeatureDataTable = fs.GetDataTable()
            Dim newRow As FeatureDataRow = data.NewRow()
            If Tab(1) Is Nothing Then
                Exit Sub
            End If

            If newRow.FeatureSource.Columns.IndexOf("refext") >= 0 Then
                If Tab.Count > 0 Then
                    newRow("refext") = Tab(1)
                End If
            End If
            If newRow.FeatureSource.Columns.IndexOf("color") >= 0 Then
                newRow("color") = "Green"
            End If
            If newRow.FeatureSource.Columns.IndexOf("type") >= 0 Then
                newRow("type") = Tab(2)
            End If
            If newRow.FeatureSource.Columns.IndexOf("RaC") >= 0 Then
                newRow("RaC") = Tab(3)
            End If
            If newRow.FeatureSource.Columns.IndexOf("Lati") >= 0 Then
                newRow("Lati") = Tab(4)
            End If
            If newRow.FeatureSource.Columns.IndexOf("Longi") >= 0 Then
                newRow("Longi") = Tab(5)
            End If
            ' The row is added before its point geometry is set. SaveInFeatureSource then commits
            ' both, and its returned count is not checked.
            data.Rows.Add(newRow)

            Dim geomPoint As New ESRI.ArcGIS.Mobile.Geometries.Point
            geomPoint.AddCoordinate(coord)
            newRow.Geometry = geomPoint
            Dim nret As Integer = data.SaveInFeatureSource()
        Catch ex As Exception
        End Try

        Try
            Map1.Invalidate()
        Catch
        End Try

    End Sub

#End Region

    Private Sub OnCapturePhotoClick(sender As System.Object, e As System.EventArgs) Handles ButTakePhoto.Click
        Try
            If _valvobexMobileMap Is Nothing Then Exit Sub

            Dim img As Image
            Dim location As MobileGPS = _valvobexMobileMap.MobileGPS
            If Not location.IsActive Then Exit Sub
            Dim coord As Geometries.Coordinate = location.GetCoordinate
            ' locPostGPS keeps the map-projected position for the feature, while coord is replaced
            ' next by its decimal-degree form for the photo's GPS data.
            Dim locPostGPS As Geometries.Coordinate = coord 'Position lorsque le GPS s'est fixé définitivement (le bip...!)
            If coord Is Nothing Then Exit Sub

            Dim coordList As IList(Of String)
            Dim coordinates As New List(Of Geometries.Coordinate)

            coordinates.Add(coord)
            coordList = MobileCache1.SpatialReference.ToDecimalDegree(8, coordinates)
            coord = ParseCoordinate(coordList)

            'Next, get a bitmap and save exifdata directly on hard disk, because operations that do not follow
            'do not recognize exifdata. So get bitmap of the image in img
            Dim tempPath As String = System.IO.Path.GetTempPath
            Dim imfich As String = System.IO.Path.Combine(tempPath, "Photognss.jpg")
            Dim im1fich As String

            ' No current frame, for example when the camera is stopped, ends the capture with
            ' nothing saved.
            Dim imag As Bitmap = VideoPlay.GetCurrentVideoFrame
            If imag Is Nothing Then Exit Sub
            img = imag
            Dim filePrenom As String = Settings.LastOpen
            filePrenom = System.IO.Path.Combine(Settings.PathProjet, filePrenom & "_Photos23")
            If Not Directory.Exists(filePrenom) Then
                Dim di As DirectoryInfo = Directory.CreateDirectory(filePrenom)
            End If

            Dim ftmp As String = "SG_Ph_"
            Dim f1 As String = "SG_Ph_"
            Dim ind As Integer = 0

            'Select ftmp + index.ToString 
            While System.IO.File.Exists(System.IO.Path.Combine(filePrenom, f1 + ".jpg"))
                ind = ind + 1
                f1 = ftmp + ind.ToString
            End While
            ftmp = System.IO.Path.Combine(filePrenom, f1 + ".jpg")

            If System.IO.File.Exists(imfich) Then
                System.IO.File.Delete(imfich)
            End If

            'Save Coordinates in exif data in Jpeg file and add geotagging....
            img.Save(imfich, Imaging.ImageFormat.Exif)

            ' The Exif save is read back from disk and resaved as a plain JPEG, Photognss1.jpg, in
            ' the temp folder. Disposing the bitmap afterward releases its lock on the first temp
            ' file.
            imag = New Bitmap(imfich)
            img = imag
            im1fich = System.IO.Path.GetFileNameWithoutExtension(imfich) & "1.jpg"
            im1fich = System.IO.Path.Combine(tempPath, im1fich)
            If System.IO.File.Exists(im1fich) Then
                System.IO.File.Delete(im1fich)
            End If

            img.Save(im1fich, Imaging.ImageFormat.Jpeg)  'Save the image in this form.....
            img.Dispose()
            img = Nothing

            System.Windows.Forms.Application.DoEvents()
            GC.Collect()
            ' Writes the decimal-degree position into the photo, reading the temp JPEG and
            ' producing the numbered file in the project photo folder. The preview and the feature
            ' below depend only on that file existing.
            WriteGpsExif(coord, im1fich, ftmp)
            If System.IO.File.Exists(ftmp) Then
                Dim FormPh As New FrmSeePhoto
                FormPh._photoPath = ftmp
                Dim intRes As Windows.Forms.DialogResult = FormPh.ShowDialog

                FormPh.Dispose()
                GC.Collect()
            End If

            If System.IO.File.Exists(ftmp) = True Then
                Dim messEnt As String = ""

                Using frm As New FrmSetWaypoint
                    Dim intres As Windows.Forms.DialogResult = frm.ShowDialog
                    If frm.Cancel = True Then
                        ' Cancelling leaves the photo on disk but creates no point feature.
                        Exit Sub
                    Else
                        messEnt = frm.Value
                    End If
                End Using

                ' Slots 1 to 5 are read by InsertFeatureRecord as refext, type, RaC, Lati and
                ' Longi, so Lati receives Y and Longi receives X. Slot 0 is never read. The date has
                ' a four-digit year, then month and day, separated by hyphens.
                Dim TabPhotos() As Object = {Nothing, messEnt, Date.Now.ToString("yyyy'-'MM'-'dd"), Nothing, locPostGPS.Y, locPostGPS.X}
                InsertFeatureRecord(locPostGPS, TabPhotos)
            End If
        Catch ex As Exception
            ' Any failure in the capture steps is reported with its message, and no feature is
            ' added.
            Dim va As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

End Class
End Namespace
