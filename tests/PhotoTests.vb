Imports System.IO
Imports System.Reflection
Imports NORMENIA
Imports Xunit

''' <summary>
''' The camera panel and the geotagged photo, on a project opened behind the licence check, with the
''' GPS fed NMEA through a pseudo-terminal that the serial GPS stand-in reads as port COM3.
''' </summary>
Public Class PhotoTests

    ''' <summary>EXIF degrees, minutes and seconds (three rationals) as signed degrees.</summary>
    Private Shared Function ExifDegrees(photo As Image, tag As Integer, refTag As Integer) As Double
        Dim v As Byte() = photo.GetPropertyItem(tag).Value
        Dim value As Double = 0
        For i As Integer = 0 To 2
            value += BitConverter.ToUInt32(v, i * 8) / BitConverter.ToUInt32(v, i * 8 + 4) / 60 ^ i
        Next
        Dim hemisphere As Char = ChrW(photo.GetPropertyItem(refTag).Value(0))
        Return If(hemisphere = "S"c OrElse hemisphere = "W"c, -value, value)
    End Function

    <Fact>
    Public Sub PhotoFromTheCameraPanelIsGeotaggedAndKeptAsAWaypoint()
        Dim project As String = NewProject(lastOpen:=True)
        Dim projects As String = Support.SettingsModule.Settings.PathProjet
        With Support.SettingsModule.Settings
            .CollectData = True
            .WptsDef = "Arbre;Borne"
            .LastDescript = "Borne"
        End With

        ' The fix: 48°30'00" N (a whole number of minutes), 2°21'07.2" E.
        Dim feed As New NmeaFeed(2.352, 48.5)
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            OpenProjectBehindLicenceCheck(main, project)
            Dim gps As MobileGPS = main._valvobexMobileMap.MobileGPS
            CloseDialogsDuring(Sub() gps.ActivateGPS())
            WaitFor(Function() gps.Connection.FixStatus <> ESRI.ArcGIS.Mobile.Gps.GpsFixStatus.Invalid, 20)
            Assert.Equal(48.5, gps.Connection.Latitude, 6)

            ' ButCam opens the camera panel, which starts the listed camera.
            Assert.Equal(1, main.CameraSelector.Items.Count)
            CallPrivate(main, "ToggleSidePanel")
            Assert.False(main.SpCont.Panel2Collapsed, "camera panel")
            Assert.True(main.VideoPlay.IsRunning, "camera")

            ' ButTakePhoto: the photo is shown (closed), then the waypoint dialog is answered with
            ' the remembered description.
            AnswerDialogsDuring(Sub() CallPrivate(main, "OnCapturePhotoClick"),
                                Sub(form)
                                    If TypeOf form Is FrmSetWaypoint Then CType(form, FrmSetWaypoint).btnAjouter.PerformClick()
                                End Sub)

            Dim photoPath As String = Path.Combine(projects, "Parcelle_Photos23", "SG_Ph_.jpg")
            Assert.True(IO.File.Exists(photoPath), "photo")
            Using photo As Image = Image.FromFile(photoPath)
                Assert.InRange(ExifDegrees(photo, 2, 1), 48.5 - 1 / 3600, 48.5 + 1 / 3600)
                Assert.InRange(ExifDegrees(photo, 4, 3), 2.352 - 1 / 3600, 2.352 + 1 / 3600)
            End Using

            Dim waypoints As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataTable = main.MobileCache1.FeatureSources("VALVOBEX_Tables").GetDataTable()
            Assert.Equal(1, waypoints.Rows.Count)
            Dim waypoint As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataRow = CType(waypoints.Rows(0), ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataRow)
            Assert.Equal("Borne", waypoint("refext"))
            Dim fix As ESRI.ArcGIS.Mobile.Geometries.Coordinate = gps.GetCoordinate
            Dim place As ESRI.ArcGIS.Mobile.Geometries.Coordinate = CType(waypoint.Geometry, ESRI.ArcGIS.Mobile.Geometries.Point).Coordinate
            Assert.Equal(fix.X, place.X, 3)
            Assert.Equal(fix.Y, place.Y, 3)
            Assert.Equal(fix.Y, CDbl(waypoint("Lati")), 3)
            Assert.Equal(fix.X, CDbl(waypoint("Longi")), 3)
        Finally
            main.Close()
            feed.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub WholeDegreesAreWrittenAsDegreesMinutesSeconds()
        ' A value with no decimal part (no decimal separator in its text), in degrees and minutes.
        Dim args As Object() = {45.0, 0UI, 0UI, 0.0}
        GetType(Frm_NORMENIA).GetMethod("ToDegreesMinutesSeconds", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, args)
        Assert.Equal(New Object() {45UI, 0UI, 0.0}, args.Skip(1).ToArray())
    End Sub
End Class
