Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports NORMENIA
Imports Xunit

''' <summary>
''' The camera panel and the geotagged photo, on a project opened behind the licence check, with the
''' GPS fed NMEA through a pseudo-terminal that the serial GPS stand-in reads as port COM3.
''' </summary>
Public Class PhotoTests

    <DllImport("libc", SetLastError:=True)> Private Shared Function posix_openpt(flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function grantpt(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function unlockpt(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function ptsname(fd As Integer) As IntPtr
    End Function
    <DllImport("libc")> Private Shared Function write(fd As Integer, buffer As Byte(), count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Shared Function close(fd As Integer) As Integer
    End Function

    ''' <summary>A GGA sentence with its checksum.</summary>
    Private Shared Function Gga(latitude As String, longitude As String) As Byte()
        Dim body As String = "GPGGA,120000.00," & latitude & "," & longitude & ",1,08,0.9,35.0,M,47.0,M,,"
        Dim sum As Integer = 0
        For Each c As Char In body
            sum = sum Xor AscW(c)
        Next
        Return Text.Encoding.ASCII.GetBytes("$" & body & "*" & sum.ToString("X2") & vbCrLf)
    End Function

    Private Shared Sub CallPrivate(main As Frm_NORMENIA, method As String)
        GetType(Frm_NORMENIA).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, New Object() {Nothing, EventArgs.Empty})
    End Sub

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
        Dim projects As String = NewFolder()
        With Support.SettingsModule.Settings
            .PathProjet = projects
            .LastOpen = "Parcelle"
            .CollectData = True
            .port = ""
            .baudrate = "4800"
            .WptsDef = "Arbre;Borne"
            .LastDescript = "Borne"
        End With
        Dim template As String = Path.Combine(Path.GetDirectoryName(GetType(Frm_NORMENIA).Assembly.Location), "MapFiles", "Lambert 93")
        Dim project As String = Path.Combine(projects, "Parcelle")
        Directory.CreateDirectory(project)
        For Each file As String In Directory.GetFiles(template)
            IO.File.Copy(file, Path.Combine(project, Path.GetFileName(file)))
        Next

        ' The fix: 48°30'00" N (a whole number of minutes), 2°21'07.2" E.
        Dim master As Integer = posix_openpt(&H102) ' O_RDWR | O_NOCTTY
        Assert.True(master >= 0 AndAlso grantpt(master) = 0 AndAlso unlockpt(master) = 0, "pseudo-terminal")
        Dim slave As String = Marshal.PtrToStringAnsi(ptsname(master))
        Process.Start("stty", "-F " & slave & " raw -echo").WaitForExit()
        Environment.SetEnvironmentVariable("ZYLGPS_COM3", slave)
        Dim sentence As Byte() = Gga("4830.0000,N", "00221.1200,E")

        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            ' As Frm_NORMENIA.OpenProject does once its licence check has passed.
            main.Map1.MapLayers.Clear()
            main.MobileCache1.StoragePath = project
            main.MobileCache1.Open()
            main.Map1.MapLayers.Add(main.MobileCache1)
            main._valvobexMobileMap = New ValvobexMobileMap(main.MobileCache1, main.Map1, main, main.Timer1)
            Dim gps As MobileGPS = main._valvobexMobileMap.MobileGPS
            CloseDialogsDuring(Sub() gps.ActivateGPS())
            Dim until As Date = Date.Now.AddSeconds(20)
            While gps.Connection.FixStatus = ESRI.ArcGIS.Mobile.Gps.GpsFixStatus.Invalid AndAlso Date.Now < until
                write(master, sentence, New IntPtr(sentence.Length))
                For i As Integer = 1 To 10
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                Next
            End While
            Assert.Equal(48.5, gps.Connection.Latitude, 6)

            ' ButCam opens the camera panel, which starts the listed camera.
            Assert.Equal(1, main.CameraSelector.Items.Count)
            CallPrivate(main, "ToggleSidePanel")
            Assert.False(main.SpCont.Panel2Collapsed, "camera panel")
            Assert.True(main.VideoPlay.IsRunning, "camera")

            ' ButTakePhoto: the photo is shown (closed), then the waypoint dialog is answered with
            ' the remembered description.
            Dim before As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
            Using answer As New Timer With {.Interval = 100}
                AddHandler answer.Tick, Sub()
                                            For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                                If before.Contains(form) Then Continue For
                                                If TypeOf form Is FrmSetWaypoint Then CType(form, FrmSetWaypoint).btnAjouter.PerformClick() Else form.Close()
                                            Next
                                        End Sub
                answer.Start()
                CallPrivate(main, "OnCapturePhotoClick")
            End Using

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
        Finally
            main.Close()
            close(master)
            Environment.SetEnvironmentVariable("ZYLGPS_COM3", Nothing)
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
