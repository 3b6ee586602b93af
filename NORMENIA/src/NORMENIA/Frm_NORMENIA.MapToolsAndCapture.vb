' Runs the map form's GPS track capture, its map tools and its shutdown. GPS fix events feed a
' buffer of points, and every few fixes the buffer is turned into a mean heading that rotates the
' map. Play builds a point-capture object, and its SetValues event asks this form for the
' attribute row of each recorded point. Stop tears the capture down and resets the Play, Stop and
' frequency buttons. The pan, measure and waypoint buttons act as mutually exclusive map tools.
' Closing archives the data, stores the last map centre and stops every transfer and logging
' service.
Imports ESRI.ArcGIS.Mobile.Geometries
Imports System.IO
Imports Support

Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

#Region "Refresh of other forms"
    Private Sub RefreshAddVoyageButton()
        ' _badgeValue is set before ButAddVoyage.Refresh, so the repaint draws the current basket
        ' count.
        _badgeValue = Panier.CurrentPanierCount
        ButAddVoyage.Refresh()
    End Sub
    ''' <summary>
    ''' Also used as the WifiTransferFacade.ErrorOccurred handler, which OnFormClosing removes.
    ''' </summary>
    Private Sub SetWifiErrorText(ByVal err As String)
        'Show message in LblWifiError
        LblWifiError.Text = err
    End Sub
#End Region
#Region "Extra Commands"
    ''' <summary>
    ''' Starts an executable named in resources from the application's own folder, with a hidden
    ''' window. A missing file or a failed start is ignored.
    ''' </summary>
    Private Sub LaunchHiddenExecutable()

        Try
            Dim W As New ProcessStartInfo
            Dim LinkFile As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
            LinkFile = IO.Path.Combine(LinkFile, My.Resources.Str_LoggerVALVOBEXExe)
            With W
                .FileName = LinkFile
                .WindowStyle = ProcessWindowStyle.Hidden
            End With
            Process.Start(W)

        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "Control events"
    ''' <summary>
    ''' Runs on each GPS change while RotationAuto is on. Fixes are counted in _rotationState and
    ''' buffered in _rotationPoints. With FreqRotation 5, each later batch holds five points,
    ''' because the fix that triggers a rotation is added after the reset and opens the next list.
    ''' </summary>
    Private Sub RecordRotationPoint() Handles _valvobexMobileMap.GpsChangedEvent
        'Document the trajectorie on screen
        'An alternative to Map.AutoPannning
        'Use the RotationFrequence With an arraylist and the RotationAngle Method of the Map.
        'Verify if there is an invokation nessesary
        Try
            ' GPS events can arrive off the UI thread, and Map1 and the point list are touched
            ' only on the UI thread, so the call is re-posted there.
            If Me.InvokeRequired Then
                Invoke(New ActionHandler(AddressOf RecordRotationPoint))
                Exit Sub
            End If
            If SettingsModule.Settings.RotationAuto Then
                Dim BuuMapPoint As New ESRI.ArcGIS.Mobile.Geometries.Point(_valvobexMobileMap.MobileGPS.GetCoordinate)
                _rotationState += 1
                If _rotationState >= SettingsModule.Settings.FreqRotation Then
                    ' The heading is computed from the points gathered before this fix. The
                    ' counter and the list are then cleared, so each rotation uses one batch only.
                    Dim Angle As Double = ComputeMeanHeading(_rotationPoints, Map1.RotationAngle)
                    Map1.RotationAngle = Angle
                    _rotationState = 0
                    _rotationPoints.Clear()
                    _rotationPoints = New ArrayList
                End If
                Dim inter As Integer = _rotationPoints.Add(BuuMapPoint)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Turns a batch of track points into a map rotation in degrees. OldRotationAngle is returned
    ''' when no segment qualifies or when anything throws.
    ''' </summary>
    Private Function ComputeMeanHeading(ByVal tableOfPoint As ArrayList, ByVal OldRotationAngle As Double) As Double

        Try
            'An angle is perpendicular with the trajectory
            Dim arlist As New List(Of Double)
            Dim i As Integer = 0

            ' p1 is read at index i, which moves on by one only when a segment is accepted. Short
            ' hops are therefore measured from an earlier point. For example, with (0,0), (0.5,0),
            ' (2,0) the first pair is 0.5 long and skipped, then (0,0) to (2,0) is 2 long and
            ' gives angle 0.
            For ipt As Integer = 0 To tableOfPoint.Count - 2

                Dim p1 As ESRI.ArcGIS.Mobile.Geometries.Point = tableOfPoint(i)
                Dim p2 As ESRI.ArcGIS.Mobile.Geometries.Point = tableOfPoint(ipt + 1)

                Dim dx As Double = p2.Coordinate.X - p1.Coordinate.X
                Dim dy As Double = p2.Coordinate.Y - p1.Coordinate.Y
                Dim dist As Double = Math.Sqrt(Math.Pow(dx, 2) + Math.Pow(dy, 2))

                ' Segments of 1.2 map units or less are dropped, so GPS jitter while standing
                ' still adds no headings.
                If dist > 1.2 Then
                    arlist.Add(Math.Atan2(dy, dx))
                    i = i + 1
                End If

            Next


            ' Fewer than two points, or only short segments, leave the list empty and keep the old
            ' rotation.
            If arlist.Count = 0 Then Return OldRotationAngle
            Dim sumX As Double
            Dim sumY As Double
            ' Averaging unit vectors instead of raw angles handles the wrap-around. For example,
            ' 170° and −170° average to 180°, not 0°.
            For Each r As Double In arlist
                sumX += Math.Cos(r)
                sumY += Math.Sin(r)
            Next
            Dim theta As Double = Math.Atan2(sumY, sumX) / Math.PI * 180
            ' The 90° shift turns the math angle into the map rotation. A northward track (dx 0,
            ' dy > 0) gives atan2 = 90°, which becomes 0°.
            theta = theta - 90
            Return theta
        Catch ex As Exception
            Return OldRotationAngle
        End Try

    End Function
#End Region
#Region "RegisterExtensionTrace Track"
    ''' <summary>
    ''' Registers the track-file extension named in resources under HKEY_CLASSES_ROOT, only when no
    ''' key for it exists yet, so an existing association is never overwritten.
    ''' </summary>
    Private Sub RegisterFileAssociation()
        Dim UseMesfichier As String = My.Resources.Str_FichierTraceGoogleEarth
        ' The extension is normalised to start with a dot. subKeyName is the same text without the
        ' dot, for example ".abc" gives "abc".
        If Not UseMesfichier.StartsWith(".") Then UseMesfichier = "." + UseMesfichier
        Dim regValue As String = UseMesfichier
        Dim subKeyName As String = regValue.Substring(1, regValue.Length - 1)
        Try
            With My.Computer
                ' The extension key's default value names subKeyName. The open command key under
                ' subKeyName receives the executable path followed by a quoted argument from
                ' resources. A failed registry write, for example for lack of rights, is ignored.
                If .Registry.ClassesRoot.OpenSubKey(regValue) Is Nothing Then
                    ' Create the registry key for this file type.
                    .Registry.ClassesRoot.CreateSubKey(regValue).SetValue("", _
                        subKeyName, Microsoft.Win32.RegistryValueKind.String)
                    ' Create an "Open" command for this key.
                    .Registry.ClassesRoot.CreateSubKey(subKeyName & _
                        My.Resources.Str_ActionOuvrir).SetValue("", (Application.ExecutablePath & """" & My.Resources.Str_AdditionAfterExe & """"), _
                        Microsoft.Win32.RegistryValueKind.String)
                End If
            End With
        Catch ex As Exception


        End Try
    End Sub
#End Region
#Region "Enable Controls"
    Private Sub EnableControls()
        ' Play is enabled only when Stop is not, so a capture that is already running never gets a
        ' second Play.
        If Not ButStop.Enabled Then ButPlay.Enabled = True
        btnFrequence.Enabled = True
        ButPan.Enabled = True
        MnuRotation.Enabled = True
        MnuZoomAll.Enabled = True
        But_Mesure.Enabled = True
        But_Area.Enabled = True
        btnExportDataMnu.Enabled = True
        btnImportDataMnu.Enabled = True
        btnCaptureWaypoint.Enabled = True
        ButAddLineAbat.Enabled = True
        MenuAddImages.Enabled = True
        btnSingleZoomIn.Enabled = True
        btnSingleZoomOut.Enabled = True
        btnCenterOnGPS.Enabled = True
        CboZoom.Enabled = True
        btnDeleteWaypoint.Enabled = True
        ButBrigthness.Enabled = True
        MnuDeleteTrack.Enabled = True
        But_Transfert.Enabled = True
        ButAddVoyage.Enabled = True
        ButCaptGeom.Enabled = True
        ButHandTrace.Enabled = True
    End Sub
#End Region
#Region "Map Actions"
    ''' <summary>
    ''' sender is accessed late-bound as a checkbox. A checked tool shows CreateWaypointsCheckBox's
    ''' image as its pressed marker, and DoEvents lets pending UI messages run before the image is
    ''' swapped.
    ''' </summary>
    Private Sub OnPanCheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButPan.CheckStateChanged
        Try
            If sender.Checked Then
                System.Windows.Forms.Application.DoEvents()
                sender.BackgroundImage = CreateWaypointsCheckBox.BackgroundImage
            Else
                sender.BackgroundImage = Nothing
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Checking Pan installs the pan action and unchecks the other tools, so only one map action is
    ''' active. AutoPan is turned off so the GPS does not pull the map back while the user drags.
    ''' </summary>
    Private Sub HandlePanToggle(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButPan.Click
        Try
            If ButPan.Checked Then
                Map1.MapAction = New ESRI.ArcGIS.Mobile.WinForms.PanMapAction()
                _valvobexMobileMap.MobileGPS.AutoPan = False
                But_Mesure.Checked = False
                But_Area.Checked = False
                btnCaptureWaypoint.Checked = False
                ButAddLineAbat.Checked = False
            Else
                Map1.MapAction = Nothing
                ButPan.BackColor = Color.Transparent
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same checked-image pattern as the pan button.
    ''' </summary>
    Private Sub OnAreaCheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles But_Area.CheckStateChanged
        Try
            If sender.Checked Then
                System.Windows.Forms.Application.DoEvents()
                sender.BackgroundImage = CreateWaypointsCheckBox.BackgroundImage
            Else
                sender.BackgroundImage = Nothing
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Checking the area tool installs the area measuring action and unchecks the other tools.
    ''' Unchecking leaves the map with no action.
    ''' </summary>
    Private Sub HandleMeasureAreaToggle(ByVal sender As Object, ByVal e As System.EventArgs) Handles But_Area.Click
        Try
            If But_Area.Checked Then
                Map1.MapAction = New MeasureAreaMapAction()
                _valvobexMobileMap.MobileGPS.AutoPan = False
                ButPan.Checked = False
                But_Mesure.Checked = False
                btnCaptureWaypoint.Checked = False
                ButAddLineAbat.Checked = False
            Else
                Map1.MapAction = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "Control Play Stop Capture"

    Private Sub OnPlayClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButPlay.Click
        StartGpsCapture()
    End Sub

    ''' <summary>
    ''' Does nothing when the mobile map is not loaded. The order is: start tracking, build the
    ''' capture on the point layer's feature source with the configured frequency, start it, then
    ''' subscribe to SetValues. Play and the frequency button are disabled so the rate cannot change
    ''' mid-capture, and AutoPan keeps the map following the position.
    ''' </summary>
    Private Sub StartGpsCapture()
        If Not _valvobexMobileMap Is Nothing Then

            Try
                ActivateGpsTracking()
                _gpsCapture = New MobileGpsPointCapture(_valvobexMobileMap.MobileGPS, _
                                                              _valvobexMobileMap.GetMobileLayer(My.Resources.Str_CoatingPTnAME).GetFeatureSource(), _
                                                              MobileCache1, CInt(SettingsModule.Settings.Frequence))

                _gpsCapture.StartCapture()

                'Use the event here for adding the columns
                AddHandler _gpsCapture.SetValues, AddressOf Me.SetValuesHandler
                ButStop.Enabled = True
                btnFrequence.Enabled = False
                ButPlay.Enabled = False
                _valvobexMobileMap.MobileGPS.AutoPan = True
            Catch ex As Exception

            End Try

        Else

        End If

    End Sub
    ''' <summary>
    ''' Builds one attribute row for a captured point, sized to the point layer's column count.
    ''' Indices 0 to 5 are filled, so the layer needs at least six columns. With fewer, the index
    ''' throws, the exception is swallowed and e.values is left unset.
    ''' </summary>
    Public Sub SetValuesHandler(ByVal sender As System.Object, ByVal e As MobileGpsPointCapture.SetValuesEventArgs)
        'Implement acquisition of the necessary informations
        Try
            'maj IdOperateur
            _currentOperator = SettingsModule.Settings.OperateurEnCours
            Dim AeffCopy As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureSource = _valvobexMobileMap.GetMobileLayer(My.Resources.Str_CoatingPTnAME).GetFeatureSource()
            Dim val(AeffCopy.Columns.Count - 1) As Object
            val(0) = e.currentGPSCoordinate.X
            val(1) = e.currentGPSCoordinate.Y
            Dim datedez As DateTime
            ' A usable fix time is kept. Otherwise the current local time is stored, formatted
            ' with the resource format string.
            If IsDate(e.dateTime) Then
                datedez = e.dateTime
                Try
                    datedez = datedez

                Catch ex As Exception
                    datedez = DateTime.Now
                End Try
            Else
                datedez = DateTime.Now
            End If

            val(2) = datedez.ToString(My.Resources.Str_dateEn_us)
            ' Column 3 holds _currentWork when WelrilinEpand is set, otherwise the machine id.
            ' Column 5 holds the resource colour while LaunchPending is set, otherwise the track
            ' colour.
            If SettingsModule.Settings.WelrilinEpand Then
                ' If Reserve is checked saving the Identification of the machine
                'Else saving what is in resources
                val(3) = _currentWork
            Else
                val(3) = SettingsModule.Settings.IdMAchine
            End If
            val(4) = _currentOperator
            If SystemHelper.LaunchPending Then
                val(5) = My.Resources.Str_Color

            Else
                val(5) = SettingsModule.Settings.TrackColor
            End If
            e.values = val
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Stopping needs the password dialog to return True. The map action is cleared before the
    ''' capture is stopped.
    ''' </summary>
    Private Sub OnStopClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButStop.Click
        If Not SystemHelper.RequirePasswordDialog() Then Exit Sub
        'Stop the capture 
        Map1.MapAction = Nothing
        StopGpsCapture()

    End Sub

    Private Sub StopGpsCapture()
        Try
            ' The capture is stopped only if it exists and is running. The buttons are reset in
            ' every case, matching the rule in EnableControls.
            If _gpsCapture IsNot Nothing AndAlso _gpsCapture.IsCapturing Then
                _gpsCapture.StopCapture()
                _gpsCapture = Nothing
            End If
            ButStop.Enabled = False
            ButPlay.Enabled = True
            btnFrequence.Enabled = True
        Catch ex As Exception
        End Try
    End Sub

#End Region


#Region "Map Events"
    'See if the envelope is out of the fullextend envelope
    Private Sub ClampMapScale(ByVal sender As Object, ByVal e As System.EventArgs) Handles Map1.ExtentChanged
        Try
            ' Scales above 5,100,000 snap to 5,000,000. The new value is below the threshold, so
            ' the extent change this causes does not snap again.
            If Map1.Scale > 5100000 Then Map1.Scale = 5000000

            ' A view larger than the full extent is replaced by the full extent centred on the
            ' current centre, so the zoom level is capped while the position is kept.
            If Map1.Extent.Area > Map1.FullExtent.Area Then
                Dim coord As ESRI.ArcGIS.Mobile.Geometries.Coordinate = Map1.Extent.Center
                Map1.Extent = Map1.FullExtent.CenterAt(coord)
            End If
        Catch ex As Exception

        End Try

    End Sub
#End Region
#Region "Closing Form"
    ''' <summary>
    ''' Copies archive files (matched by the resource suffix) to the card folder, overwriting any
    ''' with the same name. Each file has its own Try, so one failed copy does not stop the rest.
    ''' </summary>
    Private Sub CopyArchivesToMicroSD()
        If Not Directory.Exists(SettingsModule.Settings.DirMicroSD) Then Exit Sub
        Try
            If Directory.Exists(SettingsModule.Settings.ArchDir) Then
                Dim arrFi() As String
                arrFi = Directory.GetFiles(SettingsModule.Settings.ArchDir, "*" + My.Resources.Str_FichierArchiveGpsVALVOBEX)
                For Each XG As String In arrFi
                    Try
                        Dim _Ride As New FileInfo(XG)
                        Dim _RideBack As FileInfo = _Ride.CopyTo(Path.Combine(SettingsModule.Settings.DirMicroSD, Path.GetFileName(XG)), True)
                    Catch ex As Exception

                    End Try
                Next
            End If

        Catch ex As Exception

        End Try

    End Sub
    Private Sub OnFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            ' Archiving runs while the map and its layers still exist, and only then is the mobile
            ' map disposed.
            If Not _valvobexMobileMap Is Nothing Then
                If Map1.MapLayers.Count > 0 Then
                    If SettingsModule.Settings.UseMicroSD Then CopyArchivesToMicroSD()
                    RunArchiveCycle(False)
                End If

                _valvobexMobileMap.Dispose()
                GC.Collect()
            End If
        Catch ex As Exception
        End Try
        'clos phone if there is a process
        Try
            AdHocTransfer.Stop()
        Catch
        End Try

        ' Saves the view centre as two lines, X then Y, each rounded to two decimals, in a file
        ' under the project's last-open folder. The old file is deleted first.
        Try
            Dim Lst As String = SettingsModule.Settings.LastOpen
            Lst = Path.Combine(SettingsModule.Settings.PathProjet, Lst)
            Lst = Path.Combine(Lst, My.Resources.Str_LastOpen)

            If File.Exists(Lst) Then File.Delete(Lst)
            If Map1.Extent IsNot Nothing Then
                Dim Center As ESRI.ArcGIS.Mobile.Geometries.Coordinate = Map1.Extent.Center
                Using sw As StreamWriter = System.IO.File.CreateText(Lst)
                    sw.WriteLine(Math.Round(Center.X, 2).ToString)
                    sw.WriteLine(Math.Round(Center.Y, 2).ToString)
                End Using
                Map1 = Nothing
            End If
            ' A non-empty CachedValue is flushed through AppendTravauxEntry and then cleared, so
            ' it is written only once.
            If Not SystemHelper.CachedValue = "" Then
                AppendTravauxEntry(False, False, True, "")
                SystemHelper.CachedValue = ""
            End If

        Catch ex As Exception

        Finally
            Try
                ' In full-screen mode on the OS version named in resources, the saved window
                ' handle is shown again on exit.
                If System.Environment.OSVersion.Version.ToString.StartsWith(My.Resources.Str_OsVerion) Then
                    If SettingsModule.Settings.ModeFullScreen Then ShowWindow(_windowHandle, 1)
                End If
            Catch ed As Exception

            End Try
            System.GC.Collect()

        End Try

        ' Each service is stopped in its own Try, so a failure in one still lets the others stop.
        ' The radio pair is stopped only when SendByIP is set.
        Try
            SacrificatorSensor.Stop()
        Catch ex As Exception

        End Try

        Try
            RemoveHandler WifiTransferFacade.ErrorOccurred, AddressOf SetWifiErrorText
            SerialTransfer.Stop()
            SerialTransferSend.Stop()
            If SettingsModule.Settings.SendByIP Then
                RadioTransferSend.Stop()
                RadioTransferReceive.Stop()
            End If
            DebugLog.Stop2()
            HDataWriter.Stop()

        Catch ex As Exception

        End Try
        Try
            FtpTransferAuto.Stop()

        Catch ex As Exception

        End Try

    End Sub
#End Region
#Region "Zoom GPS Control"
    Private Sub ZoomInMap(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSingleZoomIn.Click
        Try
            Dim extentZoomOut As ESRI.ArcGIS.Mobile.Geometries.Envelope = Map1.Extent
            ' Scales the extent by 0.6, so a 1000-unit-wide view becomes 600. The zoom-out factor
            ' is 1.4, so zooming in then out gives 0.84 and does not restore the view.
            Dim ExtentZoomIn As ESRI.ArcGIS.Mobile.Geometries.Envelope = extentZoomOut.Resize(0.6)
            Map1.Extent = ExtentZoomIn
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ZoomOutMap(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSingleZoomOut.Click
        Try
            Dim extentZoomIn As ESRI.ArcGIS.Mobile.Geometries.Envelope = Map1.Extent
            Dim ExtentZoomOut As ESRI.ArcGIS.Mobile.Geometries.Envelope = extentZoomIn.Resize(1.4)
            Map1.Extent = ExtentZoomOut
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the current extent's size and recentres it on the GPS fix, so the zoom level is
    ''' unchanged. This happens only with a valid fix, and AutoPan is turned back on, undoing what
    ''' the map tools set.
    ''' </summary>
    Private Sub CenterMapOnGps(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCenterOnGPS.Click
        Try
            'get the current extent, change the location and go back to your old zoom level
            Dim myExtent As Envelope = Map1.Extent


            If _valvobexMobileMap Is Nothing Then
            Else
                Dim gpsDevice As MobileGPS = _valvobexMobileMap.MobileGPS
                If gpsDevice.IsFixValid Then
                    Dim buuEvelop As Envelope = myExtent.CenterAt(gpsDevice.GetCoordinate)
                    Map1.Extent = buuEvelop
                    gpsDevice.AutoPan = True
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub
#End Region
    ''' <summary>
    ''' Same checked-image pattern as the pan and area buttons.
    ''' </summary>
    Private Sub OnCaptureWaypointCheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCaptureWaypoint.CheckStateChanged
        Try
            If sender.Checked Then
                System.Windows.Forms.Application.DoEvents()
                sender.BackgroundImage = CreateWaypointsCheckBox.BackgroundImage
            Else
                sender.BackgroundImage = Nothing
            End If
        Catch
        End Try
    End Sub

End Class
End Namespace
