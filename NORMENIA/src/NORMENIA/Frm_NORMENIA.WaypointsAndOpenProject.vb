' Handles waypoint capture and project opening for the main map form. A waypoint is placed either
' at the current GPS fix, through a naming dialog and a row written to the "wpts" source, or by
' clicking with a map action. The optional buffer polygon goes to "waypTextText". Opening a
' project tears down the previous GPS, map wrapper and cache before reopening the cache from the
' project folder. It then rebuilds the GPS wrapper, rebinds the delete and status map actions to
' the new feature sources, and appends an entry to the per-machine tracking log.
Imports System.IO
Imports System.Reflection
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.WinForms
Imports NORMENIA.VALVOBEXLicense.LicenseManager
Imports Support
Namespace NORMENIA

Partial Public Class Frm_NORMENIA
    Inherits Form

#Region "Ajouts de features"

    ''' <summary>
    ''' Runs on every click of the toggle button. Checked is already flipped when this runs, so True
    ''' means the user just switched capture on.
    ''' </summary>
    Private Sub OnCaptureWaypointToggled(sender As Object, e As EventArgs) Handles btnCaptureWaypoint.Click
        Try

            If btnCaptureWaypoint.Checked Then

                ' The dialog's ExitMode picks the placement mode. 1 adds a point at the current
                ' GPS fix at once, and 0 abandons the capture. Any other value falls through to
                ' the click-to-place map action.
                Using FrmDef As New FrmposiWPTS
                FrmDef.ShowDialog()
                Select Case FrmDef.ExitMode
                    Case = 1
                        Call AddWaypointAtGps()
                        ' The early exits in cases 1 and 0 skip both the map-action setup and the
                        ' unchecking of the other tools below, so those buttons keep their state.
                        Exit Sub

                    Case = 0
                        Exit Sub

                End Select
                End Using
                ' Set the map action to add waypoints
                Map1.MapAction = New AddWaypointMapAction(MobileCache1.FeatureSources("wpts"), Map1, MobileCache1)

                ' Disable auto-pan of the map 
                With _valvobexMobileMap.MobileGPS
                    ' Auto-pan is turned off while placing by click, so the view does not move
                    ' under the user's tap when a new GPS fix arrives.
                    .AutoPan = False
                End With

            Else
                ' Switching capture off removes any active map action, which leaves the map with
                ' no tool.
                Map1.MapAction = Nothing
            End If
            ' These tools are cleared in both branches, so at most one drawing or measuring tool
            ' looks active next to the waypoint tool.
            ButAddLineAbat.Checked = False
            But_Mesure.Checked = False
            But_Area.Checked = False
            ButPan.Checked = False
        Catch ex As Exception
        End Try

    End Sub
#End Region
#Region "Declaration du GPS"

    ''' <summary>
    ''' Builds the waypoint from the latest GPS coordinate and a user-supplied name. It passes them
    ''' to InsertWaypointRow and then, if the setting asks for it, to AddBufferFeature. It stops
    ''' quietly when there is no GPS object, no fix, or the dialog is cancelled.
    ''' </summary>
    Private Sub AddWaypointAtGps()
        Dim strWaypointName As String

        Try
            ' Gives the map keyboard focus before the modal dialog opens; the returned flag is not
            ' used.
            Dim TestFocus As Boolean = Map1.Focus()

            If _valvobexMobileMap.MobileGPS Is Nothing Then Exit Sub
            ' Get current GPS location 
            Dim GPSCoordinate As Coordinate = _valvobexMobileMap.MobileGPS.GetCoordinate

            ' GetCoordinate can return Nothing when there is no fix yet, and nothing is saved in
            ' that case.
            If GPSCoordinate Is Nothing Then
                Exit Sub
            End If
            strWaypointName = ""
            ' Prompt the user for a name for the waypoint
            Using FrmS As New FrmSetWaypoint
                ' The title shows the fix rounded to two decimals, e.g. X 512345.678 becomes
                ' 512345.68.
                FrmS.Text = "X: " + Math.Round(GPSCoordinate.X, 2).ToString + " Y: " + Math.Round(GPSCoordinate.Y, 2).ToString()
                FrmS._coordinate = GPSCoordinate
                Dim DlgRes As DialogResult = FrmS.ShowDialog()
                ' Cancel, not DlgRes, decides whether to abort, so the dialog form must set that
                ' flag itself.
                If FrmS.Cancel = True Then
                    Exit Sub
                End If
                strWaypointName = FrmS.Value

            End Using

            ' Sized to the column count of "wpts", but only indexes 1 to 4 are filled. A layer
            ' with fewer than 5 columns throws here, and the outer Catch reports it and drops the
            ' waypoint.
            Dim LesVAlue(MobileCache1.FeatureSources("wpts").Columns.Count - 1)
            ' The slot order is read by InsertWaypointRow: 1 is the name, 2 the local timestamp, 3
            ' the Y and 4 the X coordinate. Slot 0 stays Nothing.
            LesVAlue(1) = strWaypointName
            LesVAlue(2) = System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
            LesVAlue(3) = GPSCoordinate.Y
            LesVAlue(4) = GPSCoordinate.X

            InsertWaypointRow(GPSCoordinate, LesVAlue)

            ' With BigWaypoint on, the point also gets a 12-unit buffer polygon in the text layer,
            ' with empty text.
            If SettingsModule.Settings.BigWaypoint Then
                AddBufferFeature(GPSCoordinate, "")
            End If
            Try
                ' A repaint failure is ignored here because the waypoint has already been saved.
                Map1.Invalidate()
            Catch ex As Exception

            End Try


        Catch ex As Exception
            ' Any failure above, including a missing "wpts" source, is shown to the user and no
            ' point is kept.
            Dim reste As MsgBoxResult = MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Saves a circular buffer polygon around Pos into "waypTextText", tagged "gsfpts", with libpt
    ''' as its text when those columns exist.
    ''' </summary>
    Private Sub AddBufferFeature(ByVal Pos As Coordinate, ByVal libpt As String)
        Try
            Dim FeaturesDS As FeatureDataTable = MobileCache1.FeatureSources("waypTextText").GetDataTable
            Dim FDRPts As FeatureDataRow = FeaturesDS.NewRow


            Dim l As New Point
            l.AddCoordinate(Pos)

            ' The distance is fixed at 12 map units. With that value, the numeric fallback to 5
            ' and the minimum of 3 both leave it unchanged.
            Dim Dist As Integer = 12
            If Not IsNumeric(Dist) Then Dist = 5
            If Dist < 3 Then
                Dist = 3
            End If
            Dim Tampon As Polygon
            Try
                Tampon = l.BufferGeometry(Dist)
                ' The row is attached to the table before its geometry is set, which is the same
                ' order InsertWaypointRow uses.
                FeaturesDS.Rows.Add(FDRPts)
                FDRPts.Geometry = Tampon


                ' Columns are looked up by name, so a text layer without "type" or "text" still
                ' gets the polygon saved.
                If FeaturesDS.FeatureSource.Columns.IndexOf("type") > -1 Then
                    FDRPts("type") = "gsfpts"
                End If
                If FeaturesDS.FeatureSource.Columns.IndexOf("text") > -1 Then
                    FDRPts("text") = libpt
                End If
                ' SaveInFeatureSource writes the pending rows to the cache. AcceptChanges then
                ' marks them unchanged so a later save does not write them again.
                Dim mdisit As Integer = FeaturesDS.SaveInFeatureSource
                FeaturesDS.AcceptChanges()
            Catch ex As Exception
                Dim u As MsgBoxResult = MsgBox(ex.Message)

            Finally
                ' References are cleared and a collection is forced whether or not the save
                ' worked.
                FeaturesDS = Nothing
                FDRPts = Nothing
                GC.Collect()
            End Try

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes one "wpts" point from the value slots built by AddWaypointAtGps. Each attribute is
    ''' filled only if its column exists in the layer, and nothing is saved when the name slot is
    ''' Nothing.
    ''' </summary>
    Private Sub InsertWaypointRow(ByVal Pos As Coordinate, ByVal LesVAlue As Object())

        Try
            Dim FeaturesDS As FeatureDataTable = MobileCache1.FeatureSources("wpts").GetDataTable
            Dim FDRPts As FeatureDataRow = FeaturesDS.NewRow

            ' A Nothing name, such as a dialog that returned no value, drops the waypoint without
            ' any message.
            If LesVAlue(1) Is Nothing Then
                Exit Sub
            End If
            If FDRPts.FeatureSource.Columns.IndexOf("text") >= 0 Then
                If LesVAlue.Count > 0 Then
                    FDRPts("text") = LesVAlue(1)
                End If
            End If

            If FDRPts.FeatureSource.Columns.IndexOf("type") >= 0 Then
                FDRPts("type") = "gsfpts"
            End If
            If FDRPts.FeatureSource.Columns.IndexOf("labeltext") >= 0 Then
                ' The labeltext, labeltext1 and labeltext2 columns receive the timestamp, Y and X
                ' in that order, not X before Y.
                FDRPts("labeltext") = LesVAlue(2)
            End If
            If FDRPts.FeatureSource.Columns.IndexOf("labeltext1") >= 0 Then
                FDRPts("labeltext1") = LesVAlue(3)
            End If
            If FDRPts.FeatureSource.Columns.IndexOf("labeltext2") >= 0 Then
                FDRPts("labeltext2") = LesVAlue(4)
            End If
            FeaturesDS.Rows.Add(FDRPts)

            Dim Lepoint As New Point

            Lepoint.AddCoordinate(Pos)
            ' The geometry is a one-coordinate Point built from the same fix that was shown in the
            ' naming dialog.
            FDRPts.Geometry = Lepoint


            Dim mdisit As Integer = FeaturesDS.SaveInFeatureSource
        Catch ex As Exception
            Dim reste As MsgBoxResult = MsgBox(ex.Message)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Disables itself on its first tick, so the timer acts as a one-shot delay each time other
    ''' code enables it.
    ''' </summary>
    Private Sub OnGpsTimerTick(sender As Object, e As System.EventArgs) Handles timerGPS.Tick
        timerGPS.Enabled = False

    End Sub

    ''' <summary>
    ''' Opens a project chosen by name from the project root after a licence check. The expected
    ''' layout is a folder named after the project that holds a same-named .gsfp file, e.g. "Site"
    ''' gives PathProjet\Site\Site.gsfp.
    ''' </summary>
    Private Sub OnOpenMapClick(sender As System.Object, e As EventArgs) Handles MenuOpen.Click
        If Not NewVerifValvobexLicence(True, True) Then Exit Sub

        ' The image-on-top preference is read again at each open so that a setting changed since
        ' startup takes effect.
        _imageOnTop = SettingsModule.Settings.ImgOnTop

        Using FrmO As New FrmOpenMap
            Dim DlgRes As DialogResult = FrmO.ShowDialog()
            If FrmO.Annuler = True Then
                Exit Sub

            End If
            If Not FrmO.ProjectName Is Nothing Then
                ' The three Nots reduce to one, so the project opens only when the trimmed name is
                ' not empty.
                If Not Not Not FrmO.ProjectName.Trim = "" Then

                    Dim NewpathProj As String = Path.Combine(SettingsModule.Settings.PathProjet, FrmO.ProjectName)
                    Dim chimin As String = Path.Combine(NewpathProj, FrmO.ProjectName & ".gsfp")

                    OpenProject(chimin)
                End If

            End If
        End Using

    End Sub


    ''' <summary>
    ''' Appends one row of date, machine id, project folder and version to the machine's XML
    ''' tracking file in the archive directory. It does nothing unless both archive settings are on
    ''' and that directory exists.
    ''' </summary>
    Private Sub WriteArchiveLog(ByVal cheminProjet As String)
        'Ajout de l'open dans le fichier de suivi des enregistrement.

        If Not SettingsModule.Settings.UseArchAuto Then Exit Sub
        If Not SettingsModule.Settings.AddSuiviCarte Then Exit Sub
        Dim Dtnew As New System.Data.DataTable
        If Directory.Exists(SettingsModule.Settings.ArchDir) Then
            Dim fichierarch As String = Path.Combine(SettingsModule.Settings.ArchDir, SettingsModule.Settings.IdMAchine & "SuiviCarte.arc3")

            ' An existing file that cannot be parsed is not read. A fresh four-column table is
            ' used instead, and the rewrite below overwrites the old content.
            If File.Exists(fichierarch) Then
                Try
                    Dim lr As System.Data.XmlReadMode = Dtnew.ReadXml(fichierarch)
                Catch ex As Exception
                    Dtnew.Columns.Add("Date", GetType(String))
                    Dtnew.Columns.Add("IdMachine", GetType(String))
                    Dim za As System.Data.DataColumn = Dtnew.Columns.Add("Chemin", GetType(String))
                    Dim UneVTE As System.Data.DataColumn = Dtnew.Columns.Add("Version", GetType(String))
                    Dtnew.AcceptChanges()
                End Try

            Else
                Dim za As System.Data.DataColumn = Dtnew.Columns.Add("Date", GetType(String))
                Dim UneVTE As System.Data.DataColumn = Dtnew.Columns.Add("IdMachine", GetType(String))
                Dim UneVTTa As System.Data.DataColumn = Dtnew.Columns.Add("Chemin", GetType(String))
                Dtnew.Columns.Add("Version", GetType(String))
                Dtnew.AcceptChanges()
            End If
            ' Logs written before the Version column existed get it added, so the assignment below
            ' does not fail.
            If Dtnew.Columns.IndexOf("Version") < 0 Then
                Dtnew.Columns.Add("Version", GetType(String))
                Dtnew.AcceptChanges()
            End If
            Dim Ligne As DataRow = Dtnew.NewRow
            Ligne("Date") = Now.ToString("yyyy-MM-dd HH:mm:ss")
            Ligne("IdMachine") = SettingsModule.Settings.IdMAchine
            Ligne("Chemin") = cheminProjet
            Ligne("Version") = SettingsModule.Settings.NORMENIA_Version

            Dtnew.Rows.Add(Ligne)
            Dtnew.TableName = "SuiviCarte"
            Dtnew.AcceptChanges()
            Try
                ' The table is written with its schema to a .tmp file first, which lets the next
                ' ReadXml rebuild the columns. The old file is deleted and replaced only after
                ' that write succeeds.
                Dtnew.WriteXml(fichierarch & ".tmp", XmlWriteMode.WriteSchema, True)
                File.Delete(fichierarch)
                File.Move(fichierarch & ".tmp", fichierarch)
            Catch ex As Exception
                Dim reste As MsgBoxResult = MsgBox(ex.Message)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Replaces the open project with the one whose .gsfp is at fichierProjet. Only the folder of
    ''' that path is given to the cache. The steps run in order: stop capture, dispose the old GPS
    ''' and map, archive and close the old cache, open the new one, rebuild GPS, rebind tools, then
    ''' load extra layers.
    ''' </summary>
    Private Sub OpenProject(ByVal fichierProjet As String)
        ' A case-insensitive prefix test keeps opens inside the configured project root.
        If Not fichierProjet.ToUpper.StartsWith(SettingsModule.Settings.PathProjet.ToUpper) Then
            If SettingsModule.Settings.UseFrench Then
                Dim res As MsgBoxResult = MsgBox("Vous ne pouvez pas ouvrir un projet en dehors de votre zone de travail " & SettingsModule.Settings.PathProjet, vbInformation, SettingsModule.Settings.NORMENIA_Version)

            Else
                Dim res As MsgBoxResult = MsgBox("You are working in this directory " & SettingsModule.Settings.PathProjet, vbInformation, SettingsModule.Settings.NORMENIA_Version)
            End If
            Exit Sub
        End If

        If Not NewVerifValvobexLicence(True, True) Then Exit Sub
        ' A running capture is stopped and its buttons reset to the idle state: Stop off, Play and
        ' frequency on.
        If Not _gpsCapture Is Nothing Then
            If _gpsCapture.IsCapturing Then
                _gpsCapture.StopCapture()
                _gpsCapture = Nothing
                ButStop.Enabled = False
                ButPlay.Enabled = True
                btnFrequence.Enabled = True
            End If
        End If
        If Not _valvobexMobileMap Is Nothing Then
            Dim GPSMO As MobileGPS = _valvobexMobileMap.MobileGPS
            GPSMO.DeactivateGPS()

            GPSMO.Dispose()
            _valvobexMobileMap.Dispose()
            GC.Collect()
        End If
        ' The archive cycle runs while the old cache is still open. The cache is then disposed, so
        ' a new instance must be created before StoragePath can be set.
        If MobileCache1.IsOpen Then
            RunArchiveCycle(False)
            MobileCache1.Close()
            MobileCache1.Dispose()
            MobileCache1 = New MobileCache
        End If
        Try
            Map1.MapLayers.Clear()

            MobileCache1.StoragePath = Path.GetDirectoryName(fichierProjet)
            MobileCache1.Open()
            Map1.MapLayers.Add(MobileCache1)

            ' After Clear and Add, index 0 is the cache layer just added. LayerDefinitions(1) must
            ' exist, or the outer Catch reports the error.
            Dim VectorMacheLayer As MobileCacheMapLayer = Map1.MapLayers(0)
            Dim LD As MobileCacheMapLayerDefinition = VectorMacheLayer.LayerDefinitions(1)
            Dim TPtTypePCache As Type = GetType(MobileCacheMapLayerDefinition)
            ' Sets a non-public field of that layer definition to 7 through reflection. If the
            ' field is missing, GetField returns Nothing, and the resulting exception goes to the
            ' outer Catch.
            TPtTypePCache.GetField("_trackingPointMaximumAge", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(LD, 7)

            ' The wrapper is rebuilt on the new cache because the previous one was disposed above.
            _valvobexMobileMap = New ValvobexMobileMap(MobileCache1, Map1, Me, Timer1)

            Dim theGPS As MobileGPS = _valvobexMobileMap.MobileGPS
            ' With automatic start, GPS is activated without asking. The same connection is shared
            ' with the satellite view.
            If SettingsModule.Settings.StratGPSAuto Then
                theGPS.ActivateGPS()
                GpsConnection1 = theGPS.Connection

                UscSatView1.Connection = theGPS.Connection
                If SettingsModule.Settings.bufferOnByDefault Then
                    theGPS.ShowBuffer(SettingsModule.Settings.defaultBufferSize)
                    ' When the buffer is shown by default, trails are switched off and auto-pan is
                    ' turned on. The trail setting below can still turn trails back on.
                    _valvobexMobileMap.MobileGPS.ShowTrails = False
                    theGPS.AutoPan = True
                Else
                    theGPS.HideBuffer()
                End If
                If SettingsModule.Settings.gpsShowTrail Then
                    theGPS.ShowTrail()
                End If

                Try
                    If Not SettingsModule.Settings.CollectData Then
                        If SettingsModule.Settings.StratGPSAuto Then
                            ' Capture starts only when CollectData is off. The inner StratGPSAuto
                            ' test is always true in this branch.
                            Call StartGpsCapture()

                        End If

                    End If
                Catch ex As Exception
                    Dim reste As MsgBoxResult = MsgBox(ex.Message)

                End Try

            Else

                ' Without automatic start, the user is asked. If the answer is no, the map is
                ' centred on the last saved position instead of a live fix.
                If MsgBox(LocalizedStrings.ouvrirGPS, MsgBoxStyle.YesNo, SettingsModule.Settings.NORMENIA_Version) = MsgBoxResult.Yes Then
                    theGPS.ActivateGPS()
                    GpsConnection1 = theGPS.Connection
                    UscSatView1.Connection = Me.GpsConnection1


                    If SettingsModule.Settings.gpsShowTrail Then
                        theGPS.ShowTrail()
                    End If
                    If SettingsModule.Settings.bufferOnByDefault Then
                        theGPS.ShowBuffer(SettingsModule.Settings.defaultBufferSize)
                        theGPS.AutoPan = True
                    Else
                        theGPS.HideBuffer()
                    End If
                    Try
                        If Not SettingsModule.Settings.CollectData Then
                            Call StartGpsCapture()

                        End If
                    Catch ex As Exception
                        Dim reste As MsgBoxResult = MsgBox(ex.Message)

                    End Try
                Else
                    'Open last position and center map
                    Dim pathlast As String = Path.GetDirectoryName(fichierProjet)
                    ' LastPosition is a plain text file in the project folder. Its first line
                    ' holds X and its second line holds Y.
                    pathlast = Path.Combine(pathlast, "LastPosition")
                    If File.Exists(pathlast) Then
                        Dim Xposition As String
                        Dim YPosition As String
                        Using TReader As New StreamReader(pathlast)
                            Xposition = TReader.ReadLine
                            YPosition = TReader.ReadLine
                            TReader.Close()
                        End Using
                        ' Comparing a String to Nothing also matches an empty string, so both
                        ' lines must be non-empty.
                        If Not Xposition = Nothing And Not YPosition = Nothing Then
                            Try
                                ' ParseLocaleDouble converts the text into a number. Any parse or
                                ' extent error is ignored and the map keeps its current view.
                                Dim DX As Double = ParseLocaleDouble(Xposition)
                                Dim DY As Double = ParseLocaleDouble(YPosition)


                                Dim poscoor As New Coordinate(DX, DY)
                                Map1.Extent = Map1.FullExtent.CenterAt(poscoor)
                            Catch ex As Exception

                            End Try

                        End If

                    End If
                End If

            End If

            ' The delete and status map actions are pointed at the new cache's feature sources,
            ' because their old sources belonged to the closed cache.
            _deleteWaypointMapAction.SelectionFeatureSources.Clear()
            _deleteWaypointMapAction.SelectionFeatureSources.Add(_valvobexMobileMap.GetFeatureSourceByName("wpts"))
            _deleteLineMapAction.SelectionFeatureSources.Clear()
            _deleteLineMapAction.SelectionFeatureSources.Add(_valvobexMobileMap.GetFeatureSourceByName(CircuitChar))
            _changeTransfertPointStatusMapAction.SelectionFeatureSources.Clear()
            _changeTransfertPointStatusMapAction.SelectionFeatureSources.Add(_valvobexMobileMap.GetFeatureSourceByName(WaypointLayerName))

            Map1.UseBuiltInNavigation = True

            Call EnableControls()

            ' Val reads the leading number of the zoom setting, e.g. "2500 m" gives 2500.
            Map1.Scale = Val(SettingsModule.Settings.ZoomFixe)

            ' A desktop shortcut named after the project file is created so the project can be
            ' reopened from the desktop.
            Dim CreatedShortcurt As String = Link.AppShortcut.AddLnkShortcut(Path.GetFileNameWithoutExtension(fichierProjet), fichierProjet, "", "", "", "", 0, ProcessWindowStyle.Maximized, My.Computer.FileSystem.SpecialDirectories.Desktop, "")

            ' New geometry created elsewhere takes the spatial reference of the map that just
            ' opened.
            SystemHelper.DefaultSpatialRef = Map1.SpatialReference
            If SettingsModule.Settings.OpeOnTitle Then
                Text = "VALVOBEX-NAV" & " " & fichierProjet & " " & GSSV & SettingsModule.Settings.OperateurEnCours

            Else
                Text = "VALVOBEX-NAV" & " " & fichierProjet
            End If

            Try
                btnSingleZoomIn.BackColor = Color.Transparent
                btnSingleZoomOut.BackColor = Color.Transparent
                btnCenterOnGPS.BackColor = Color.Transparent
                ButAddVoyage.BackColor = Color.Transparent
                ButCam.BackColor = Color.Transparent
                ' The camera button is hidden when no camera was detected.
                If CameraSelector.Items.Count <= 0 Then
                    ButCam.Visible = False
                End If
                ChkGoto.BackColor = Color.Transparent
                LoadRotationAngle()

                ' _basePath is set to the project folder before obstacle detection and the log.
                ' The log therefore records the folder, not the .gsfp path.
                _basePath = Path.GetDirectoryName(fichierProjet)
                StartObstacleDetection()


                'Enregistrer dans le fichier de suivi
                WriteArchiveLog(_basePath)
                ' Old features are purged only when AutoDeletetrack is on, and this runs before
                ' the raster and tile layers are loaded.
                If SettingsModule.Settings.AutoDeletetrack Then
                    PurgeOldFeatures()
                End If
                LoadRasterFromFolder()
                Call LoadTileCacheLayers()
                Call LoadTileCacheLayersFromBase()
            Catch ex As Exception
                Dim reste As MsgBoxResult = MsgBox(ex.Message)
            End Try
            Try
                ' This runs in its own Try, so a failure here does not undo or report anything
                ' already loaded.
                DeleteExcessAutoLines()

            Catch ex As Exception

            End Try
        Catch ex As Exception

            ' The full exception text, including its stack, is shown for any failure while
            ' reopening the cache or building the map.
            Dim mdip As MsgBoxResult = MsgBox("File project" & ex.ToString, vbInformation, "NORMENIA")
        End Try
    End Sub

    End Class
End Namespace
