Imports System.IO
Imports ESRI.ArcGIS.Mobile.Geometries
Imports NORMENIA
Imports NPOI.HSSF.UserModel
Imports Xunit

''' <summary>
''' Jobs of the main window on a project opened behind the licence check: closing, the length check,
''' the buffer options, the GPS position window and the volume follow-up. Where a job needs a fix,
''' the GPS is fed NMEA through a pseudo-terminal that the serial GPS stand-in reads as port COM3.
''' </summary>
Public Class MainWindowJobsTests
    Implements IDisposable

    Private _feed As NmeaFeed

    Public Sub Dispose() Implements IDisposable.Dispose
        If _feed IsNot Nothing Then _feed.Dispose()
    End Sub

    ''' <summary>Opens a new project with its GPS on and a fix at 48°30'00" N, 2°21'07.2" E.</summary>
    Private Function OpenProjectWithFix(main As Frm_NORMENIA) As MobileGPS
        _feed = New NmeaFeed(2.352, 48.5)
        OpenProjectBehindLicenceCheck(main, NewProject(lastOpen:=True))
        Dim gps As MobileGPS = main._valvobexMobileMap.MobileGPS
        CloseDialogsDuring(Sub() gps.ActivateGPS())
        Assert.True(WaitFor(Function() gps.IsFixValid, 20), "fix")
        Return gps
    End Function

    ''' <summary>
    ''' Runs the action while a timer hands the first window of type T that it opens to answer and
    ''' closes every other window it opens; returns the titles of those. The timer doesn't tick
    ''' while answer runs: a message box that answer raises is closed by CloseDialogsDuring there.
    ''' </summary>
    Private Shared Function AnswerDuring(Of T As Form)(answer As Action(Of T), action As Action) As List(Of String)
        Dim closed As New List(Of String)
        Dim answered As Boolean = False
        Dim before As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If before.Contains(form) OrElse form.IsDisposed Then Continue For
                                           If TypeOf form Is T Then
                                               If answered Then Continue For
                                               answered = True
                                               answer(CType(form, T))
                                           Else
                                               closed.Add(form.Text)
                                               form.Close()
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Assert.True(answered, GetType(T).Name)
        Return closed
    End Function

    <Fact>
    Public Sub ClosingWritesTheMapCentreAndCopiesTheArchivesToTheCard()
        Dim project As String = NewProject(lastOpen:=True)
        With Support.SettingsModule.Settings
            .ArchDir = NewFolder()
            .DirMicroSD = NewFolder()
            .UseMicroSD = True
        End With
        IO.File.WriteAllText(Path.Combine(Support.SettingsModule.Settings.ArchDir, "2026_VE1.gsf"), "archive")
        IO.File.WriteAllText(Path.Combine(Support.SettingsModule.Settings.ArchDir, "notes.txt"), "other")
        Dim main As New Frm_NORMENIA
        main.Show()
        OpenProjectBehindLicenceCheck(main, project)
        ' Two waypoints 10 km apart, so the view below lies inside the project's full extent.
        Dim waypoints As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataTable = main.MobileCache1.FeatureSources("VALVOBEX_Tables").GetDataTable()
        For Each corner As Coordinate In {New Coordinate(647000, 6857000), New Coordinate(657000, 6867000)}
            Dim row As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataRow = waypoints.NewRow()
            row.Geometry = New ESRI.ArcGIS.Mobile.Geometries.Point(corner)
            waypoints.Rows.Add(row)
        Next
        waypoints.SaveInFeatureSource()
        main.Map1.Extent = New Envelope(New Coordinate(652000.126, 6862000.444), 800, 600)

        CloseDialogsDuring(Sub() main.Close())

        Assert.Equal(New String() {"2026_VE1.gsf"}, Directory.GetFiles(Support.SettingsModule.Settings.DirMicroSD).Select(Function(f) Path.GetFileName(f)).ToArray())
        Dim position As String = Path.Combine(project, "LastPosition")
        Assert.True(IO.File.Exists(position), "LastPosition")
        Assert.Equal(New String() {652000.13.ToString, 6862000.44.ToString}, IO.File.ReadAllLines(position))
    End Sub

    ''' <summary>
    ''' A localisation file in the Wi-Fi import folder whose import fails stays there, whole, for
    ''' the next pass.
    ''' </summary>
    <Fact>
    Public Sub WifiLocalisationFileThatFailsToImportIsKept()
        Support.SettingsModule.Settings.PathProjet = NewFolder()
        Support.SettingsModule.Settings.UseArchAuto = True
        Dim inbox As String = Path.Combine(Support.SettingsModule.Settings.PathProjet, Support.SettingsModule.Settings.ImportWifi)
        Directory.CreateDirectory(inbox)
        Dim localisation As String = Path.Combine(inbox, "tbl_map_localisa.csv")
        Execute(localisation, "CREATE TABLE tbl_map_localisation (id TEXT)")
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            ' The import folder is processed on the 8th tick.
            CloseDialogsDuring(Sub()
                                   For tick As Integer = 1 To 8
                                       CallPrivate(main, "OnArchiveTick")
                                   Next
                               End Sub)
        Finally
            main.Close()
            Support.SettingsModule.Settings.UseArchAuto = False
        End Try
        Assert.True(IO.File.Exists(localisation))
    End Sub

    <Fact>
    Public Sub LengthCheckWritesItsValuesAndRefusesAnEmptyOne()
        Support.SettingsModule.Settings.ArchDir = NewFolder()
        Dim sheet As String = Path.Combine(Support.SettingsModule.Settings.ArchDir, "Verifications_longitudinale.xls")
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            Dim fix As Coordinate = OpenProjectWithFix(main).GetCoordinate
            Dim writtenWhenEmpty As Boolean = True
            Dim messages As List(Of String) = Nothing
            AnswerDuring(Of FrmVerifLong)(
                Sub(check)
                    check.ChkTextEnc.Checked = True
                    check.TxtMesure.Text = "1250"
                    messages = CloseDialogsDuring(Sub() check.btnEnregistrer.PerformClick())
                    writtenWhenEmpty = IO.File.Exists(sheet)
                    check.TxtMMachine.Text = "1248"
                    check.btnEnregistrer.PerformClick()
                    check.Close()
                End Sub, Sub() CallPrivate(main, "VerifyGpsPosition"))

            Assert.False(writtenWhenEmpty, "saved without the machine value")
            Assert.Equal(New String() {Support.SettingsModule.Settings.NORMENIA_Version}, messages.ToArray())
            Using stream As New FileStream(sheet, FileMode.Open, FileAccess.Read)
                Dim row As NPOI.SS.UserModel.IRow = New HSSFWorkbook(stream).GetSheetAt(0).GetRow(0)
                Assert.Equal("VIRTUEL", row.GetCell(1).StringCellValue)
                Assert.Equal("1248", row.GetCell(2).StringCellValue)
                Assert.Equal("1250", row.GetCell(3).StringCellValue)
                Assert.Equal(fix.X, row.GetCell(5).NumericCellValue, 3)
                Assert.Equal(fix.Y, row.GetCell(6).NumericCellValue, 3)
            End Using
        Finally
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NumpadTypesIntoTheBoxItWasLastOpenedFor()
        Support.SettingsModule.Settings.PathProjet = NewFolder()
        Using check As New FrmVerifLong
            check.Show()
            Try
                check.ButtextMMach.PerformClick()
                check.ButTextMR.PerformClick()
                Dim pad As frmOnScreenNumpad = Application.OpenForms.OfType(Of frmOnScreenNumpad)().Single(Function(f) Not f.IsDisposed)
                pad.btn1.PerformClick()
                Assert.Equal("", check.TxtMMachine.Text)
                Assert.Equal("1", check.TxtMesure.Text)
            Finally
                Support.OnScreenNumpadHelper.DisposeNumpad()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub BufferOptionsAreSavedAndDrawnAroundTheFix()
        With Support.SettingsModule.Settings
            .Buffer1 = 10
            .defaultBufferSize = 5
        End With
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            Dim gps As MobileGPS = OpenProjectWithFix(main)
            AnswerDuring(Of FrmBufferSetting)(
                Sub(options)
                    options.Param1Plus.PerformClick()
                    options.ButBuffer1.PerformClick()
                End Sub, Sub() CallPrivate(main, "ButOptionBuffer_Click"))

            Support.SettingsModule.Settings.Reload()
            Assert.Equal(11, Support.SettingsModule.Settings.Buffer1)
            Assert.Equal(11, Support.SettingsModule.Settings.defaultBufferSize)
            Assert.Equal(11.0, gps.BufferRadius)
            ' The next position draws the circle of that radius around the fix.
            Dim circles As IEnumerable(Of Polygon) = main.Map1.MapGraphicLayers.OfType(Of ESRI.ArcGIS.Mobile.WinForms.MapGraphicLayer)() _
                .SelectMany(Function(l) l.Graphics).Select(Function(g) g.Geometry).OfType(Of Polygon)()
            _feed.Latitude = 48.5001
            WaitFor(Function() circles.Any(), 10)
            Dim circle As Envelope = circles.Single().Extent
            Assert.Equal(22.0, circle.Width, 1)
            Assert.Equal(gps.GetCoordinate.Y, circle.Center.Y, 1)
        Finally
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub GpsPositionWindowShowsTheFixInDegreesMinutesSeconds()
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            OpenProjectWithFix(main)
            Dim shown As String() = Nothing
            AnswerDuring(Of FrmPosition)(
                Sub(position)
                    shown = {position.LabPosiX.Text, position.LabPosiY.Text}
                    position.ButQuit.PerformClick()
                End Sub, Sub() CallPrivate(main, "ButPosition_Click"))
            Assert.Equal(New String() {"Lat: 48 30 0.000N", "Long: 2 21 7.200E"}, shown)
        Finally
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub VolumeFollowUpSavesTheAddedRowAndTheDifference()
        Dim project As String = NewProject(lastOpen:=True)
        Support.SettingsModule.Settings.OperateurEnCours = "Martin"
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            Dim difference As String = Nothing
            AnswerDuring(Of FrmSuiviVolume)(
                Sub(volume)
                    volume.TxtVolumeEstim.Text = "150"
                    volume.ButAddVol.PerformClick()
                    Dim row As Integer = volume.GrdSuivieVol.Rows.Count - 1
                    volume.GrdSuivieVol.Item(row, "Effectué") = "Oui"
                    volume.GrdSuivieVol.Item(row, "Remarque") = "RAS"
                    volume.GrdSuivieVol.Item(row, "Vol (m3)") = 120.0
                    volume.btnEnregistrer.PerformClick()
                    difference = volume.LabDiff.Text
                    volume.Close()
                End Sub, Sub() CallPrivate(main, "OpenVolumeMonitor"))
            Assert.Equal("-30", difference)
            Assert.True(IO.File.Exists(Path.Combine(project, "Suivie.grdxml")), "Suivie.grdxml")

            ' Opened again, the window reads the row and the estimate back.
            Dim operators As String = Nothing
            AnswerDuring(Of FrmSuiviVolume)(
                Sub(volume)
                    operators = CStr(volume.GrdSuivieVol.Item(volume.GrdSuivieVol.Rows.Count - 1, "Opérateur"))
                    difference = volume.LabVolumeTotal.Text & " " & volume.LabDiff.Text
                    volume.Close()
                End Sub, Sub() CallPrivate(main, "OpenVolumeMonitor"))
            Assert.Equal("Martin", operators)
            Assert.Equal("120 -30", difference)
        Finally
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub VolumeFollowUpRefusesARowWithoutItsState()
        Dim project As String = NewProject(lastOpen:=True)
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            Dim refused As List(Of String) = Nothing
            AnswerDuring(Of FrmSuiviVolume)(
                Sub(volume)
                    volume.ButAddVol.PerformClick()
                    volume.GrdSuivieVol.Item(volume.GrdSuivieVol.Rows.Count - 1, "Remarque") = "RAS"
                    refused = CloseDialogsDuring(Sub() volume.btnEnregistrer.PerformClick())
                    volume.Close()
                End Sub, Sub() CallPrivate(main, "OpenVolumeMonitor"))
            Assert.Equal(1, refused.Count)
            Assert.False(IO.File.Exists(Path.Combine(project, "Suivie.grdxml")), "Suivie.grdxml")
        Finally
            main.Close()
        End Try
    End Sub
End Class
