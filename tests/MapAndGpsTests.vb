Imports System.IO
Imports System.Reflection
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.WinForms
Imports NORMENIA
Imports Xunit

''' <summary>
''' The map and GPS jobs of the main window on a project made from the template, opened behind the
''' licence check; the GPS is fed with NMEA through a pseudo-terminal and the serial stand-in.
''' </summary>
Public Class MapAndGpsTests
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Stores one feature in a source of the project's cache.</summary>
    Private Shared Sub AddFeature(project As String, source As String, geometry As Geometry)
        Using cache As New MobileCache(project)
            cache.Open()
            Dim table As FeatureDataTable = cache.FeatureSources(source).GetDataTable()
            Dim row As FeatureDataRow = table.NewRow()
            table.Rows.Add(row)
            row.Geometry = geometry
            table.SaveInFeatureSource()
        End Using
    End Sub

    Private Shared Function Line(ParamArray coordinates As Coordinate()) As Polyline
        Return New Polyline(New CoordinateCollection(coordinates))
    End Function

    Private Shared Function Rows(main As Frm_NORMENIA, source As String) As FeatureDataTable
        Return main.MobileCache1.FeatureSources(source).GetDataTable()
    End Function

    ''' <summary>
    ''' Opens the project the way Frm_NORMENIA.OpenProject does once its licence check has passed:
    ''' the cache on the map, the project's map and its GPS (or the view centred on the last
    ''' position), the delete tools, the tool buttons and the fixed scale (1:5000 here).
    ''' </summary>
    Private Shared Sub OpenProjectBehindLicenceCheck(main As Frm_NORMENIA, project As String, Optional withGps As Boolean = False, Optional lastPosition As Coordinate = Nothing)
        Support.SettingsModule.Settings.ZoomFixe = "5000"
        TestFolder.OpenProjectBehindLicenceCheck(main, project)
        If withGps Then
            main._valvobexMobileMap.MobileGPS.ActivateGPS()
            main.GpsConnection1 = main._valvobexMobileMap.MobileGPS.Connection
        ElseIf lastPosition IsNot Nothing Then
            main.Map1.Extent = main.Map1.FullExtent.CenterAt(lastPosition)
        End If
        For Each tool As String() In {New String() {"_deleteWaypointMapAction", "wpts"}, New String() {"_deleteLineMapAction", "Traces"}}
            Dim action As SelectionMapAction = CType(GetType(Frm_NORMENIA).GetProperty(tool(0), Flags).GetValue(main), SelectionMapAction)
            action.SelectionFeatureSources.Clear()
            action.SelectionFeatureSources.Add(main._valvobexMobileMap.GetFeatureSourceByName(tool(1)))
        Next
        main.Map1.UseBuiltInNavigation = True
        GetType(Frm_NORMENIA).GetMethod("EnableControls", Flags).Invoke(main, Nothing)
        main.Map1.Scale = Val(Support.SettingsModule.Settings.ZoomFixe)
    End Sub

    ''' <summary>A tap on the map at the coordinate: the mouse goes down and up there.</summary>
    Private Shared Sub Tap(map As Map, coordinate As Coordinate)
        Dim location As Drawing.Point = map.ToClient(coordinate)
        Dim args As New MouseEventArgs(MouseButtons.Left, 1, location.X, location.Y, 0)
        GetType(Control).GetMethod("OnMouseDown", Flags).Invoke(map, {args})
        GetType(Control).GetMethod("OnMouseUp", Flags).Invoke(map, {args})
    End Sub

    ''' <summary>A double-click on the map at the coordinate: two taps, then the double-click.</summary>
    Private Shared Sub DoubleTap(map As Map, coordinate As Coordinate)
        Tap(map, coordinate)
        Tap(map, coordinate)
        Dim location As Drawing.Point = map.ToClient(coordinate)
        GetType(Control).GetMethod("OnDoubleClick", Flags).Invoke(map, {EventArgs.Empty})
        GetType(Control).GetMethod("OnMouseDoubleClick", Flags).Invoke(map, {New MouseEventArgs(MouseButtons.Left, 2, location.X, location.Y, 0)})
    End Sub

    Private Shared Sub ClickButton(form As Form, name As String)
        GetType(Control).GetMethod("OnClick", Flags).Invoke(form.Controls.Find(name, True).Single(), {EventArgs.Empty})
    End Sub

    ''' <summary>Opens the project with its GPS on and waits for the first fix.</summary>
    Private Shared Sub OpenWithGps(main As Frm_NORMENIA, project As String)
        OpenProjectBehindLicenceCheck(main, project, True)
        Assert.True(WaitFor(Function() main._valvobexMobileMap.MobileGPS.IsFixValid, 10), "GPS fix")
    End Sub

    <Fact>
    Public Sub ProjectOpensAndTheMapFollowsResizingAndZoomingOut()
        Dim project As String = NewProject()
        AddFeature(project, "Traces", Line(New Coordinate(650000, 6860000), New Coordinate(650500, 6860010)))
        Using main As New Frm_NORMENIA
            main.Show()
            OpenProjectBehindLicenceCheck(main, project, lastPosition:=New Coordinate(650250, 6860005))
            Assert.True(main.Map1.Extent.Contains(New Coordinate(650000, 6860000)) AndAlso main.Map1.Extent.Contains(New Coordinate(650500, 6860010)))
            ' A large screen, and the map zoomed out as far as it goes: a view larger than the project.
            main.Size = New Drawing.Size(2400, 1600)
            Application.DoEvents()
            main.Map1.Scale = 5000000
            Application.DoEvents()
            ' The view is the project's full extent fitted to the map, centred where it was.
            Dim view As Envelope = main.Map1.Extent, full As Envelope = main.Map1.FullExtent
            Assert.Equal(1, Math.Min(view.Width / full.Width, view.Height / full.Height), 6)
            Assert.True(view.Center.Distance(New Coordinate(650250, 6860005)) < 1)
            main.Close()
        End Using
    End Sub

    <Fact>
    Public Sub NewProjectOpensOnTheAreaOfItsSpatialReference()
        Dim project As String = NewProject()
        Using main As New Frm_NORMENIA
            main.Show()
            OpenProjectBehindLicenceCheck(main, project)
            Assert.True(main.Map1.Scale > 0)
            Dim paris As Coordinate = main.Map1.SpatialReference.FromGps(2.35, 48.85)
            Assert.True(main.Map1.FullExtent.Contains(paris), "Paris in the project's extent")
            Assert.True(main.Map1.Extent.Contains(main.Map1.FullExtent.Center))
            main.Close()
        End Using
    End Sub

    <Fact>
    Public Sub PlayThenStopSavesTrackPoints()
        Dim project As String = NewProject()
        Using feed As New NmeaFeed(2.35, 48.85), main As New Frm_NORMENIA
            main.Show()
            OpenWithGps(main, project)
            ' A point each second (the window sets Frequence from its work mode when it starts).
            Support.SettingsModule.Settings.Frequence = "1"
            main.ButPlay.PerformClick()
            WaitFor(Function() Rows(main, "Waypoints").Rows.Count >= 2, 10)
            main.ButStop.PerformClick()
            ' The track's point source (My.Resources.Str_CoatingPTnAME).
            Dim points As FeatureDataTable = Rows(main, "Waypoints")
            Assert.True(points.Rows.Count >= 2, points.Rows.Count & " track points")
            Dim point As FeatureDataRow = CType(points.Rows(0), FeatureDataRow)
            Assert.StartsWith("Parcelle Created Dates : ", CStr(point("gta_namafile")))
            Dim saved As Coordinate = CType(point.Geometry, ESRI.ArcGIS.Mobile.Geometries.Point).Coordinate
            Assert.True(saved.Distance(main.Map1.SpatialReference.FromGps(2.35, 48.85)) < 1)
            Dim count As Integer = points.Rows.Count
            WaitFor(Function() False, 1.5)
            Assert.Equal(count, Rows(main, "Waypoints").Rows.Count)
            main.Close()
        End Using
    End Sub

    <Fact>
    Public Sub GpsKeepsItsFixThroughGarbageCollections()
        Dim project As String = NewProject()
        Using feed As New NmeaFeed(2.35, 48.85), main As New Frm_NORMENIA
            main.Show()
            OpenWithGps(main, project)
            Dim lost As Boolean = False
            AddHandler main.GpsConnection1.GpsChanged, Sub() lost = lost OrElse main.GpsConnection1.FixStatus = ESRI.ArcGIS.Mobile.Gps.GpsFixStatus.Invalid
            ' The collector stops the reading thread with signals, which interrupt its wait on the port.
            Dim until As Date = Date.Now.AddSeconds(3)
            While Date.Now < until
                GC.Collect()
                Application.DoEvents()
            End While
            Assert.False(lost, "fix lost")
            main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' With automatic rotation, a GPS change raised off the window's thread records the rotation
    ''' point on the window's thread.
    ''' </summary>
    <Fact>
    Public Sub GpsChangeFromAnotherThreadRecordsARotationPoint()
        Dim project As String = NewProject()
        Dim feed As New NmeaFeed(2.35, 48.85)
        Using main As New Frm_NORMENIA
            main.Show()
            OpenWithGps(main, project)
            feed.Dispose()
            WaitFor(Function() False, 1.5)
            Support.SettingsModule.Settings.RotationAuto = True
            Support.SettingsModule.Settings.FreqRotation = 5
            Try
                Dim points As ArrayList = CType(GetType(Frm_NORMENIA).GetField("_rotationPoints", Flags).GetValue(main), ArrayList)
                Dim count As Integer = points.Count
                Dim raise As Threading.Tasks.Task = Threading.Tasks.Task.Run(Sub() GetType(ValvobexMobileMap).GetMethod("_mobileGPS_GpsChangedEvent", Flags).Invoke(main._valvobexMobileMap, Nothing))
                WaitFor(Function() raise.IsCompleted)
                Assert.Equal(count + 1, points.Count)
            Finally
                Support.SettingsModule.Settings.RotationAuto = False
                main.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ZoomButtonsChangeTheScaleAndCentreGoesToTheGps()
        Dim project As String = NewProject()
        Using feed As New NmeaFeed(2.35, 48.85), main As New Frm_NORMENIA
            main.Show()
            OpenWithGps(main, project)
            Dim scale As Double = main.Map1.Scale
            main.btnSingleZoomIn.PerformClick()
            Assert.Equal(scale * 0.6, main.Map1.Scale, 3)
            main.btnSingleZoomOut.PerformClick()
            Assert.Equal(scale * 0.6 * 1.4, main.Map1.Scale, 3)

            main.Map1.CenterAt(New Coordinate(700000, 6500000))
            main.btnCenterOnGPS.PerformClick()
            Dim gps As Coordinate = main._valvobexMobileMap.MobileGPS.GetCoordinate
            Assert.True(main.Map1.Extent.Center.Distance(gps) < 1, "centred on the GPS")
            main.Close()
        End Using
    End Sub

    <Fact>
    Public Sub WaypointTappedOnTheMapKeepsItsNameDateAndCoordinates()
        Support.SettingsModule.Settings.WptsDef = "Souche;Rocher"
        Support.SettingsModule.Settings.LastDescript = ""
        Dim project As String = NewProject()
        Using main As New Frm_NORMENIA
            main.Show()
            OpenProjectBehindLicenceCheck(main, project)
            Dim place As Coordinate = main.Map1.Extent.Center
            ' "Ajouter un point" > "Sur la carte", then a tap and the name's OK.
            AnswerDialogsDuring(Sub() main.btnCaptureWaypoint.PerformClick(), Sub(f) ClickButton(f, "ButDeterm"))
            Dim answered As New List(Of Form)
            AnswerDialogsDuring(Sub() Tap(main.Map1, place),
                                Sub(f)
                                    answered.Add(f)
                                    ClickButton(f, "btnAjouter")
                                End Sub)
            Assert.IsType(Of FrmSetWaypoint)(answered.Single())

            Dim row As FeatureDataRow = CType(Rows(main, "wpts").Rows.Cast(Of FeatureDataRow)().Single(), FeatureDataRow)
            Assert.Equal("Souche", row("WP_Name"))
            Assert.True(IsDate(row("gta_annotation")), "date")
            Dim tapped As Coordinate = main.Map1.ToMap(main.Map1.ToClient(place))
            Assert.Equal(tapped.Y, CDbl(row("gtb_lat")), 3)
            Assert.Equal(tapped.X, CDbl(row("gtb_lon")), 3)
            main.Close()
        End Using
    End Sub

    <Fact>
    Public Sub TappedLineIsDeleted()
        Dim project As String = NewProject()
        AddFeature(project, "Traces", Line(New Coordinate(650000, 6860000), New Coordinate(650100, 6860000)))
        Using main As New Frm_NORMENIA
            main.Show()
            OpenProjectBehindLicenceCheck(main, project, lastPosition:=New Coordinate(650050, 6860000))
            AnswerDialogsDuring(Sub() main.btnDeleteWaypoint.PerformClick(), Sub(f) CType(f.Controls.Find("ChkCreLine", True).Single(), CheckBox).Checked = True)
            Dim answered As List(Of String) = AnswerDialogsDuring(Sub() Tap(main.Map1, New Coordinate(650050, 6860000)), AddressOf ClickYes)
            Assert.Single(answered)
            Assert.Equal(0, Rows(main, "Traces").Rows.Count)
            main.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CancelledLineDialogDropsTheLine()
        Dim project As String = NewProject()
        Using main As New Frm_NORMENIA
            main.Show()
            OpenProjectBehindLicenceCheck(main, project)
            ' What the line tool asks once a line is drawn; the user cancels the dialog.
            Dim args As New MobilePolylineCapture.SetValuesEventArgs
            AnswerDialogsDuring(Sub() main.SetValuesPolylineHandler(Nothing, args), Sub(f) ClickButton(f, "ButCancel"))
            Assert.True(args.cancel)
            main.Close()
        End Using
    End Sub

    <Fact>
    Public Sub MeasuresADistanceAndAnAreaFromTaps()
        Dim project As String = NewProject()
        Using main As New Frm_NORMENIA
            main.Show()
            OpenProjectBehindLicenceCheck(main, project)
            Dim corners As Coordinate() = {main.Map1.ToMap(New Drawing.Point(100, 200)), main.Map1.ToMap(New Drawing.Point(200, 200)), main.Map1.ToMap(New Drawing.Point(200, 150))}
            Dim side As Double = main.Map1.ToMap(100), height As Double = main.Map1.ToMap(50)

            AnswerDialogsDuring(Sub() main.But_Mesure.PerformClick(), Sub(f) ClickButton(f, "ButManuel"))
            Assert.IsType(Of MeasureMapAction)(main.Map1.MapAction)
            For Each corner As Coordinate In corners
                Tap(main.Map1, corner)
            Next
            Dim measured As CoordinateCollection = CType(GetType(MeasureMapAction).GetField("_coordinates", Flags).GetValue(main.Map1.MapAction), CoordinateCollection)
            Assert.InRange(New Polyline(measured).Length, side + height - 0.01, side + height + 0.01)

            main.But_Area.PerformClick()
            Assert.IsType(Of MeasureAreaMapAction)(main.Map1.MapAction)
            For Each corner As Coordinate In corners
                Tap(main.Map1, corner)
            Next
            Dim area As Func(Of Double) = Function()
                                              measured = CType(GetType(MeasureAreaMapAction).GetField("_coordinates", Flags).GetValue(main.Map1.MapAction), CoordinateCollection)
                                              Return New Polygon(New CoordinateCollection(measured.Concat({measured(0)}))).Area
                                          End Function
            Assert.InRange(area(), side * height / 2 * 0.9999, side * height / 2 * 1.0001)

            ' A double-click ends the area: the next taps measure a new one, twice as wide and high.
            DoubleTap(main.Map1, corners(2))
            For Each corner As Drawing.Point In {New Drawing.Point(100, 200), New Drawing.Point(300, 200), New Drawing.Point(300, 100)}
                Tap(main.Map1, main.Map1.ToMap(corner))
            Next
            Assert.InRange(area(), side * height * 2 * 0.9999, side * height * 2 * 1.0001)
            main.Close()
        End Using
    End Sub

    <Fact>
    Public Sub IdentifyListsTheFeatureUnderATap()
        Dim project As String = NewProject()
        Dim square As New CoordinateCollection({New Coordinate(650000, 6860000), New Coordinate(650000, 6860100), New Coordinate(650100, 6860100), New Coordinate(650100, 6860000), New Coordinate(650000, 6860000)})
        AddFeature(project, "Layer_Polygon", New Polygon(square))
        Using main As New Frm_NORMENIA
            main.Show()
            OpenProjectBehindLicenceCheck(main, project, lastPosition:=New Coordinate(650050, 6860050))
            main.chkIdentify.Checked = True
            Dim listed As New List(Of String)
            AnswerDialogsDuring(Sub() Tap(main.Map1, New Coordinate(650050, 6860050)),
                                Sub(f)
                                    listed.AddRange(CType(f.Controls.Find("lstResults", True).Single(), ListBox).Items.Cast(Of Object)().Select(Function(i) i.ToString()))
                                    f.Close()
                                End Sub)
            Assert.Equal({"1 - Layer_Polygon"}, listed)
            main.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ProximityAlertFiresNearAChosenLayer()
        Support.SettingsModule.Settings.DetectObstacle = True
        Support.SettingsModule.Settings.ProximityList = "Traces"
        Support.SettingsModule.Settings.ProximityDistance = 20
        Dim project As String = NewProject()
        Dim sr As ESRI.ArcGIS.Mobile.SpatialReferences.SpatialReference = ESRI.ArcGIS.Mobile.SpatialReferences.SpatialReference.Create(2154)
        Dim gps As Coordinate = sr.FromGps(2.35, 48.85)
        AddFeature(project, "Traces", Line(New Coordinate(gps.X - 50, gps.Y + 10), New Coordinate(gps.X + 50, gps.Y + 10)))
        Dim highlighted As FieldInfo = GetType(ProximityDetector).GetField("_listOfGeometries", BindingFlags.NonPublic Or BindingFlags.Static)
        Using feed As New NmeaFeed(2.35, 48.85), main As New Frm_NORMENIA
            main.Show()
            OpenWithGps(main, project)
            GetType(Frm_NORMENIA).GetMethod("StartObstacleDetection", Flags).Invoke(main, Nothing)
            feed.Longitude = 2.35001
            WaitFor(Function() CType(highlighted.GetValue(Nothing), IList).Count > 0)
            Assert.NotEmpty(CType(highlighted.GetValue(Nothing), IList))
            ProximityDetector.Stop()
            main.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CancelledFrequencyChangesNothing()
        Support.SettingsModule.Settings.UseSettingPassWord = False
        Support.SettingsModule.Settings.UseAbat = True
        Support.SettingsModule.Settings.FreqAbat = "10"
        Using main As New Frm_NORMENIA
            main.Show()
            Dim text As String = main.btnFrequence.Text
            AnswerDialogsDuring(Sub() main.btnFrequence.PerformClick(),
                                Sub(f)
                                    ClickButton(f, "btnPlus")
                                    ClickButton(f, "btnAnnuler")
                                End Sub)
            Assert.Equal(text, main.btnFrequence.Text)
            Assert.Equal("10", Support.SettingsModule.Settings.FreqAbat)
            main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' A 100 x 100 raster north-west of the centre of a map turned half a turn is drawn
    ''' south-east of it, in its own place.
    ''' </summary>
    <Fact>
    Public Sub RasterIsDrawnInItsPlaceOnARotatedMap()
        Dim tile As String = Path.Combine(NewFolder(), "tile.tif")
        Using image As New Bitmap(100, 100)
            Using g As Graphics = Graphics.FromImage(image)
                g.Clear(Color.Red)
            End Using
            image.Save(tile, Imaging.ImageFormat.Tiff)
        End Using
        ' 1 m cells, the upper-left one centred on (1000.5, 1999.5).
        File.WriteAllLines(Path.ChangeExtension(tile, ".ttw"), {"1", "0", "0", "-1", "1000.5", "1999.5"})
        Using form As New Form With {.ClientSize = New Size(400, 400)}
            Dim map As New Map With {.Dock = DockStyle.Fill}
            form.Controls.Add(map)
            form.Show()
            map.Extent = New Envelope(900, 1800, 1300, 2200)
            map.MapLayers.Add(New RasterLayer({tile}, Nothing))
            map.RotationAngle = 180
            Using shot As New Bitmap(400, 400)
                map.DrawToBitmap(shot, New Rectangle(0, 0, 400, 400))
                Assert.Equal(Color.Red.ToArgb(), shot.GetPixel(250, 150).ToArgb())
                Assert.NotEqual(Color.Red.ToArgb(), shot.GetPixel(150, 250).ToArgb())
            End Using
        End Using
    End Sub
End Class
