' Reads a position string into a map coordinate, converts it to degrees, minutes and seconds, and
' writes it as GPS EXIF tags into a copy of a photo. The same form part handles toolbar and menu
' events: they swap the map's active map action, toggle the camera side panel and open modal
' dialogs. RunArchiveCycle drives periodic archiving. After a status report succeeds it may call
' CreateExportDatabase, which creates a new SQLite file and fills it with one script from
' BuildSchemaScript and BuildAttachStatement. That script attaches the project database as
' "source" and copies its rows, and ExecuteSqliteCommand runs it.
Imports ESRI.ArcGIS.Mobile.Geometries
Imports System.IO
Imports System.Data.SQLite
Imports Support

Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

    Private Function ParseCoordinate(ByVal positions As IList(Of String)) As Coordinate

        Dim cord As Coordinate = New Coordinate()
        Dim p2 As String()
        Dim La As String = ""
        Dim Lo As String = ""
        ' Each entry is split on a single space into a latitude token and a longitude token, and
        ' each pass overwrites the last, so only the final entry counts. An empty list leaves Lo
        ' empty, and the Substring call below then throws, so callers must pass at least one
        ' entry.
        For Each data As String In positions
            p2 = Split(data, " ")
            La = p2(0)
            Lo = p2(1)
        Next

        ' Drops the trailing hemisphere letter. For example, "45.5N 73.2W" leaves La "45.5" and Lo
        ' "73.2".
        Lo = Lo.Substring(0, Lo.Length - 1)
        La = La.Substring(0, La.Length - 1)
        ' A western longitude is negative.
        cord.X = If(p2(1).EndsWith("W"), -Val(Lo), Val(Lo))
        ' Val reads digits with "." as the decimal point whatever the culture, so the example
        ' above gives X = -73.2 and Y = 45.5.
        cord.Y = Val(La)
        Return cord
    End Function

    Private Sub WriteGpsExif(ByVal ccc As Coordinate, ByVal strPhotoPath As String, ByVal tempPhotoPath As String)
        ' The photo is read from strPhotoPath and saved to tempPhotoPath, so the source file
        ' itself is not rewritten by this method.
        Dim imgPhoto As ExifLibrary.ImageFile = ExifLibrary.ImageFile.FromFile(strPhotoPath)

        '' Check for One Of existing GPS Tag
        If imgPhoto.Properties.ContainsKey(ExifLibrary.ExifTag.GPSVersionID) = False Then
            '' Create the new GPS Version ID property.
            imgPhoto.Properties.Add(New ExifLibrary.ExifByteArray(ExifLibrary.ExifTag.GPSVersionID, New Byte() {2, 2, 0, 0}))
        End If
        imgPhoto.Properties.Add(New ExifLibrary.GPSTimeStamp(ExifLibrary.ExifTag.DateTime, Nothing))
        imgPhoto.Properties(ExifLibrary.ExifTag.DateTime) = New ExifLibrary.ExifDateTime(ExifLibrary.ExifTag.DateTime, System.DateTime.Now)
        ' The altitude is written as a fixed value, not taken from the coordinate.
        imgPhoto.Properties(ExifLibrary.ExifTag.GPSAltitude) = New ExifLibrary.ExifUInt(ExifLibrary.ExifTag.GPSAltitude, 100)

        imgPhoto.Properties(ExifLibrary.ExifTag.GPSAltitudeRef) = New ExifLibrary.ExifByte(ExifLibrary.ExifTag.GPSAltitudeRef, 0)
        Dim degrees As UInteger
        Dim minutes As UInteger
        Dim seconds As Double
        ' Magnitudes go in as absolute values, and the sign is carried only by the N/S and E/W
        ' reference tags below. For example, X = -73.2 gives 73°12'0" with "W", and Y = 45.5 gives
        ' 45°30'0" with "N".
        ToDegreesMinutesSeconds(System.Math.Abs(ccc.Y), degrees, minutes, seconds)
        Dim latitude As New ExifLibrary.GPSLatitudeLongitude(ExifLibrary.ExifTag.GPSLatitude, {New ExifLibrary.MathEx.UFraction32(degrees), New ExifLibrary.MathEx.UFraction32(minutes), New ExifLibrary.MathEx.UFraction32(seconds)})
        ToDegreesMinutesSeconds(System.Math.Abs(ccc.X), degrees, minutes, seconds)
        Dim longitude As New ExifLibrary.GPSLatitudeLongitude(ExifLibrary.ExifTag.GPSLongitude, {New ExifLibrary.MathEx.UFraction32(degrees), New ExifLibrary.MathEx.UFraction32(minutes), New ExifLibrary.MathEx.UFraction32(seconds)})
        imgPhoto.Properties(ExifLibrary.ExifTag.GPSLatitude) = latitude
        imgPhoto.Properties(ExifLibrary.ExifTag.GPSLongitude) = longitude
        imgPhoto.Properties(ExifLibrary.ExifTag.GPSLatitudeRef) = New ExifLibrary.ExifAscii(ExifLibrary.ExifTag.GPSLatitudeRef, If((ccc.Y < 0), "S", "N"), System.Text.Encoding.ASCII)
        imgPhoto.Properties(ExifLibrary.ExifTag.GPSLongitudeRef) = New ExifLibrary.ExifAscii(ExifLibrary.ExifTag.GPSLongitudeRef, If((ccc.X < 0), "W", "E"), System.Text.Encoding.ASCII)
        imgPhoto.Save(tempPhotoPath)
    End Sub

    ''' <summary>
    ''' The value is turned into text with the current culture and cut at that culture's decimal
    ''' separator, so Val only ever sees the integer digits. For example, 45.51 gives deg 45, then
    ''' 0.51 * 60 = 30.6 gives min 30, then 0.6 * 60 gives sec of about 36. A value with no
    ''' fractional digits, such as exactly 45 or a minutes part of exactly 30, is taken whole.
    ''' </summary>
    Private Shared Sub ToDegreesMinutesSeconds(ByVal degrees As Double, ByRef deg As UInteger, ByRef min As UInteger, ByRef sec As Double)
        Dim pos As String = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        Dim values As Double
        ' The implicit Double-to-String conversion uses the current culture, which is why the
        ' separator is looked up from CurrentInfo rather than assumed to be ".".
        Dim str As String = degrees
        Dim p As Integer = str.IndexOf(pos)
        Dim str_degre As String = Mid(str, 1, If(p < 0, str.Length, p))
        deg = Val(str_degre)
        values = (degrees - deg) * 60
        str = values
        p = str.IndexOf(pos)
        Dim str_min As String = Mid(str, 1, If(p < 0, str.Length, p))
        min = Val(str_min)
        ' Seconds are computed from the original value minus the whole degrees and whole minutes.
        ' Abs keeps the result non-negative for the unsigned fraction it feeds.
        sec = ((degrees - deg) * 60 - min) * 60
        sec = Math.Abs(sec)
    End Sub

    Private Sub ToggleSidePanel(ByVal sender As Object, ByVal e As EventArgs) Handles ButCam.Click

        ' Collapsing the panel first saves its current width and the selected camera index, so
        ' reopening can restore both.
        If SpCont.Panel2Collapsed = False Then
            Settings.LargeurCamView = SpCont.SplitterDistance
            Settings.Save()
            SpCont.Panel2Collapsed = True
            If CameraSelector.SelectedIndex > -1 Then

                Settings.CameraUse = CameraSelector.SelectedIndex
                Settings.Save()
            End If
        Else

            ' Reopening rebuilds the camera panels and then restores the saved width.
            ' SplitterDistance throws when the stored width no longer fits the container, and the
            ' empty Catch ignores that.
            RefreshCameraPanels()
            Try

                SpCont.SplitterDistance = Settings.LargeurCamView
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub ToggleWaypointCheckVisibility(ByVal sender As Object, ByVal e As EventArgs) Handles ButHandTrace.Click
        CreateWaypointsCheckBox.Visible = Not CreateWaypointsCheckBox.Visible
    End Sub

    Private Sub OnWaypointCheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CreateWaypointsCheckBox.CheckedChanged
        If CreateWaypointsCheckBox.Checked Then
            ' Adding waypoints turns off GPS auto-pan, so the map is not moved by GPS fixes while
            ' points are placed.
            Map1.MapAction = New AddWaypointMapAction(Me.MobileCache1.FeatureSources("Waypoints"), Me.Map1, Me.MobileCache1)
            With (_valvobexMobileMap.MobileGPS)
                .AutoPan = False
            End With

        Else
            Map1.MapAction = Nothing
        End If

        ' Both branches clear the measure, area and pan buttons, so those tools do not stay
        ' checked next to the waypoint tool.
        But_Mesure.Checked = False
        But_Area.Checked = False
        ButPan.Checked = False

    End Sub

    Private Sub OnAddLineAbatCheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ButAddLineAbat.CheckedChanged
        Try
            ' sender is late-bound, so Tag is converted to Boolean at run time. A Tag that cannot
            ' convert, or a sender with no Image property, throws into the empty Catch.
            If sender.Tag Then
                Application.DoEvents()
                sender.Image = CreateWaypointsCheckBox.BackgroundImage
            Else
                sender.Image = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToggleLineAbatMode(ByVal sender As Object, ByVal e As EventArgs) Handles ButAddLineAbat.Click
        If ButAddLineAbat.Checked Then

            ' A new polyline action is built on each check, writing to the "Traces" source and
            ' wired to the confirm-point and end-capture buttons.
            _tracePolylineMapAction = New AddPolylineMapAction(Me.MobileCache1.FeatureSources("Traces"), Me.Map1, True, Me.ButCreatePolylineConfirmPoint, Me.ButCreatePolylineEndCapture)
            AddHandler _tracePolylineMapAction.SetValues, AddressOf SetValuesPolylineHandler
            Me.Map1.MapAction = _tracePolylineMapAction


            btnCaptureWaypoint.Checked = False
            But_Mesure.Checked = False
            But_Area.Checked = False
            ButPan.Checked = False

        Else
            ' Capture is cancelled and the handler removed while the reference is still set.
            ' RemoveHandler needs the same instance, so clearing the field first would leave the
            ' subscription in place.
            _tracePolylineMapAction.CancelCapture()
            Me.Map1.MapAction = Nothing
            RemoveHandler _tracePolylineMapAction.SetValues, AddressOf SetValuesPolylineHandler
            _tracePolylineMapAction = Nothing
        End If
    End Sub

    Private Sub ToggleGotoMode(ByVal sender As Object, ByVal e As EventArgs) Handles ChkGoto.CheckedChanged

        ' Without a map wrapper or its GPS, the checkbox changes state but no goto action is set.
        If _valvobexMobileMap Is Nothing Then Return
        If _valvobexMobileMap.MobileGPS Is Nothing Then Return
        If ChkGoto.Checked = True Then
            Map1.MapAction = New GotoMapAction(_valvobexMobileMap.MobileGPS)
            ChkGoto.Parent = Map1
            ChkGoto.BackColor = Color.Orange

        Else
            ' Goto is stopped on the GPS before the map action is cleared. The orange or
            ' transparent background shows which mode is on.
            _valvobexMobileMap.MobileGPS.StopGoto()
            Map1.MapAction = Nothing
            ChkGoto.Parent = Map1
            ChkGoto.BackColor = Color.Transparent
        End If
    End Sub


    Private Sub OpenCopyDataDialog(ByVal sender As Object, ByVal e As EventArgs) Handles CopieDeDonnéesToolStripMenuItem.Click

        Dim newf As FrmCopyDatatoProject = New FrmCopyDatatoProject()
        Dim d As DialogResult = newf.ShowDialog()
        ' The modal dialog is disposed explicitly because ShowDialog does not dispose the form it
        ' shows.
        newf.Dispose()
        GC.Collect()
    End Sub

    Private Sub OpenDownloadProjectDialog(ByVal sender As Object, ByVal e As EventArgs) Handles MiseÀJourDeLaCarteToolStripMenuItem.Click
        Using newf As New FrmDownloadProject
            newf.ShowDialog()
        End Using
    End Sub

    Private Sub UpdateOperatorStatus(ByVal sender As Object, ByVal e As EventArgs) Handles LabOpeName.DoubleClick

        If Settings.StatFromHead Then
            ' When StatFromHead is set, the label shows the operator followed by a summary
            ' covering the stored DateStatH up to now. Both bounds are passed as
            ' "yyyy_MM_dd_HH_mm" text.
            LabOpeName.Text = Settings.OperateurEnCours & " " & ApplicationUpdater.BuildStatSummary(Settings.DateStatH.ToString("yyyy_MM_dd_HH_mm"), Now.ToString("yyyy_MM_dd_HH_mm"))
        Else
            ShowOperationDialog()
        End If

    End Sub

    Private Sub ShowMainDialog(ByVal sender As Object, ByVal e As EventArgs) Handles ButAbout.Click
        Try
            ' Any active map tool is cleared before the modal dialog opens. A failure while
            ' clearing it is ignored.
            Map1.MapAction = Nothing
        Catch ex As Exception
        End Try
        Dim newf As LicenseForm = New LicenseForm()
        Dim d As DialogResult = newf.ShowDialog()
        newf.Close()
        newf.Dispose()
        GC.Collect()
    End Sub

    Private Sub OnZoomComboClick(ByVal sender As Object, ByVal e As EventArgs) Handles CboZoom.Click
    End Sub

    Private Sub ExecuteSqliteCommand(ByVal dbPath As String, ByVal sql As String)
        Try
            ' The path is put straight into the connection string, and the whole sql text is run
            ' as one non-query, so a script of several ";"-separated statements runs in one call.
            Dim connString As String = "Data Source=" & dbPath
            Using conn As SQLiteConnection = New SQLiteConnection()
                conn.ConnectionString = connString
                Using cmd As SQLiteCommand = New SQLiteCommand(sql)
                    cmd.Connection = conn
                    If conn.State = ConnectionState.Closed Then
                        conn.Open()
                    End If
                    Dim n As Integer = cmd.ExecuteNonQuery()
                    cmd.Connection.Close()
                End Using
            End Using
        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so callers get no signal that the
            ' script failed.
            Dim r As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, Settings.NORMENIA_Version)
        End Try
    End Sub

    Private Sub RunArchiveCycle(ByVal forceArchive As Boolean)
        AdHocTransfer.Start()
        UpdatePowerButtonVisibility()

        ' Nothing is archived when the archive folder or the project's .qpr file is missing. The
        ' exit at the .qpr check is inside the Try, so the Finally still runs.
        If System.IO.Directory.Exists(Settings.ArchDir) = False Then Exit Sub
        Try
            Dim chemin As String = Settings.PathProjet
            Dim fichier As String = Path.Combine(chemin, _basePath + ".qpr")
            If Not File.Exists(fichier) Then
                Exit Sub

            End If
            Dim scc As String = ""
            Dim cle As String = ""

            DetectDatabaseLayout(fichier, scc, cle)
            Dim ChrOn As Boolean = False
            Dim codeC As String = ""
            Dim zk As String = ""
            GetArchivePaths(ChrOn, codeC, zk)

            ' A False result from the status report stops the cycle before any export, zipping,
            ' clock sync or radio reset.
            Dim b As Boolean = BuildAndSendStatusReport(fichier, codeC, "tgf", scc, ChrOn, False, zk)
            If b = False Then Exit Sub
            If forceArchive And Settings.ArchiveWPTS Then

                CreateExportDatabase(Settings.LastOpen, "", "points tactiques")
            Else
                If Settings.ArchiveWPTS Then
                    ' Without forcing, the export runs on every tenth cycle. For example, a
                    ' counter at 9 becomes 10, the export runs, and the counter resets to 0.
                    _archiveCounter += 1
                    If _archiveCounter >= 10 Then
                        CreateExportDatabase(Settings.LastOpen, "", "points tactiques")
                        _archiveCounter = 0
                    End If
                End If
            End If
            ' Old archives are zipped on every cycle that reaches this point, whether or not an
            ' export ran.
            ZipOldArchives()
            If forceArchive Then
                If Settings.UseFrench Then
                    Dim rs1 As MsgBoxResult = MsgBox("Archivage des points terminé.", MsgBoxStyle.Information, Settings.NORMENIA_Version)
                Else
                    Dim rs2 As MsgBoxResult = MsgBox("Points archiving completed.", MsgBoxStyle.Information, Settings.NORMENIA_Version)
                End If
            End If
            Try
                ' Failures while reading GPS time or setting the clock are ignored so they do not
                ' abort the rest of the cycle.
                If Settings.SetToGPSTime Then
                    If _valvobexMobileMap.MobileGPS IsNot Nothing Then
                        Dim gpsTime As DateTime = _valvobexMobileMap.MobileGPS.Connection.DateTime
                        DeviceDateTime.SetPCtoGPSTime(gpsTime)
                    End If
                End If
            Catch ex As Exception
            End Try

            ' In non-manual radio mode, each completed cycle resets the send count and activity
            ' state.
            If Settings.RadioManuel = False Then

                _radioSendCount = 0
                initActivity(False, 0)
            End If
        Catch ex As Exception
            Dim rs As MsgBoxResult = MsgBox(ex.Message & " File has to be re open", MsgBoxStyle.Information, Settings.NORMENIA_Version)
        Finally
            GC.Collect()

        End Try

    End Sub

    Private Sub CreateExportDatabase(ByVal baseName As String, ByVal projectname As String, layername As String)

        Dim wkid As Integer = Me.MobileCache1.SpatialReference.FactoryCode
        Dim arch As String = Path.Combine(Settings.ArchDir, "ArchivePoint")
        If Not Directory.Exists(arch) Then
            Dim di As DirectoryInfo = Directory.CreateDirectory(arch)
        End If
        Try
            ' Every existing .sqlite file in ArchivePoint is deleted first, and individual delete
            ' failures are ignored, so normally only the newest export remains.
            Dim fs As String() = Directory.GetFiles(arch, "*.sqlite")
            Dim s As String
            For Each s In fs
                Try
                    File.Delete(s)
                Catch ex As Exception
                End Try

            Next
            ' The incoming projectname is ignored and replaced by "yyyy-MM-dd_" plus the machine
            ' id, then by the full archive path. For example, baseName "Site1" becomes
            ' PathProjet\Site1.qpr.
            projectname = Now.ToString("yyyy-MM-dd") & "_" & Settings.IdMAchine
            Dim base As String = Path.Combine(Settings.ArchDir & "\ArchivePoint", projectname & ".sqlite")
            projectname = base
            baseName = Path.Combine(Settings.PathProjet, baseName) & ".qpr"
            If File.Exists(base) Then File.Delete(base)
            SQLiteConnection.CreateFile(projectname)

            Dim strT As String = ""


            ' Single quotes in the source path are doubled so the path stays a valid SQL string
            ' literal in the attach statement.
            strT = strT & "attach '" & baseName.Replace("'", "''") & "' as source;"
            strT = strT & BuildSchemaScript()
            strT = strT & BuildAttachStatement(" ], '" & layername & "')")
            strT = strT & "" & wkid.ToString() & ""


            ' The attach and copy statements run as one script against the newly created file. Any
            ' failure here is swallowed by the empty Catch.
            ExecuteSqliteCommand(projectname, strT)

        Catch ex As Exception
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Function BuildAttachStatement(ByVal layername As String) As String
        ' The layer text is spliced in as given, without escaping. The second statement's filter
        ' is fixed to map 1 and the 'points tactiques' layer, whatever argument is passed.
        Dim strT As String = "insert into main." & "[maps] select [name], [source], [tableName], ' [" & layername & "insert into main." & "[subdriverAttributes] select  ["
        strT = strT & " from source." & "[subdriverAttributes] where [mapId]=1 and [layerName]='points tactiques';"
        Return strT
    End Function

    Private Function BuildSchemaScript() As String
        Dim strT As String = ""

        ' Copies the project rows from the database attached as "source". The calling script must
        ' attach it before this text runs.
        strT = "insert into main." & "[project] select [id], [name], [description], [view], [metadata]"
        strT = strT & " from source." & "[project];"
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        strT = strT & ""
        Return strT
    End Function


End Class

End Namespace
