Imports System.Data.SQLite
Imports System.IO
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.Geometries
Imports NetTopologySuite.IO.Esri
Imports NORMENIA
Imports Xunit
Imports Nts = NetTopologySuite.Geometries

''' <summary>
''' Import data (behind its licence check) and export data in archive mode, on a project from the
''' template opened in the main window.
''' </summary>
Public Class ImportExportTests
    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    ''' <summary>
    ''' Starts the main window and opens a new project from the template the way
    ''' Frm_NORMENIA.OpenProject does once its licence check has passed.
    ''' </summary>
    Private Shared Function MainWindowWithProject() As Frm_NORMENIA
        Dim project As String = NewProject(lastOpen:=True)
        Dim main As New Frm_NORMENIA
        main.Show()
        OpenProjectBehindLicenceCheck(main, project)
        Return main
    End Function

    ''' <summary>
    ''' What Frm_NORMENIA.OnImportDataClick does after NewVerifValvobexLicence has passed.
    ''' </summary>
    Private Shared Function ImportWindow(main As Frm_NORMENIA) As FrmImportData
        Dim fi As New FrmImportData(main.MobileCache1)
        fi._projectOpened = (main.Map1.MapLayers.Count <= 0)
        fi.Show()
        Return fi
    End Function

    Private Shared Function Coordinates(main As Frm_NORMENIA, source As String) As List(Of String)
        Return main.MobileCache1.FeatureSources(source).GetDataTable().Rows.Cast(Of FeatureDataRow)() _
            .Select(Function(r) String.Join(";", r.Geometry.Parts.SelectMany(Function(p) p).Select(Function(c) String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.00} {1:0.00}", c.X, c.Y)))).ToList()
    End Function

    Private Shared Function WriteShapefile(folder As String, name As String, type As ShapeType, wkt As String, geometries As Nts.Geometry()) As String
        Dim shp As String = Path.Combine(folder, name & ".shp")
        Dim options As New Shapefiles.Writers.ShapefileWriterOptions(type, New Dbf.Fields.DbfCharacterField("NOM", 20)) With {.Projection = wkt}
        Using writer = Shapefile.OpenWrite(shp, options)
            For Each geometry As Nts.Geometry In geometries
                writer.Geometry = geometry
                writer.Fields(0).Value = name
                writer.Write()
            Next
        End Using
        Return shp
    End Function

    <Fact>
    Public Sub ShapefilesOfTheBatchListLandInTheProjectWithTheirCoordinates()
        Dim main As Frm_NORMENIA = MainWindowWithProject()
        Try
            Dim folder As String = NewFolder()
            Dim wkt As String = main.MobileCache1.SpatialReference.CoordinateSystemString
            Dim factory As New Nts.GeometryFactory()
            Dim ring = New Nts.Coordinate() {New Nts.Coordinate(700000, 6600000), New Nts.Coordinate(700000, 6600100), New Nts.Coordinate(700100, 6600100), New Nts.Coordinate(700000, 6600000)}
            Dim files As String() = {
                WriteShapefile(folder, "bornes", ShapeType.Point, wkt, {factory.CreatePoint(New Nts.Coordinate(651234.5, 6862345.25)), factory.CreatePoint(New Nts.Coordinate(652000, 6863000))}),
                WriteShapefile(folder, "chemins", ShapeType.PolyLine, wkt, {factory.CreateMultiLineString({factory.CreateLineString({New Nts.Coordinate(640000, 6850000), New Nts.Coordinate(640500, 6850250)})})}),
                WriteShapefile(folder, "parcelles", ShapeType.Polygon, wkt, {factory.CreateMultiPolygon({factory.CreatePolygon(ring)})})}
            Using fi As FrmImportData = ImportWindow(main)
                ' The user picks the batch tab: with no remembered file, Load stops (IsSHPCreate of
                ' an empty path) before it selects that tab.
                fi.TabControl1.SelectedIndex = 2
                ' The rows that ButaddSHP adds for the files picked.
                For Each file As String In files
                    Dim row As Integer = fi.GrdShpToImp.Rows.Add().Index
                    fi.GrdShpToImp(row, 1) = file
                    fi.GrdShpToImp(row, 2) = "Reservoir"
                Next
                Dim messages As List(Of String) = AnswerDialogsDuring(Sub() fi.btnImport.PerformClick())
                Assert.Equal({"Opération terminée."}, messages)
            End Using

            Dim points As List(Of String) = Coordinates(main, colFSObjet)
            Assert.Contains("651234.50 6862345.25", points)
            Assert.Contains("652000.00 6863000.00", points)
            Assert.Contains("700000.00 6600000.00;700000.00 6600100.00;700100.00 6600100.00;700000.00 6600000.00", points)
            Assert.Contains("640000.00 6850000.00;640500.00 6850250.00", Coordinates(main, colFSObjetShapeFile))
        Finally
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ShapefilesAddedOneAtATimeAreAllListed()
        Dim main As Frm_NORMENIA = MainWindowWithProject()
        Try
            Dim folder As String = NewFolder()
            Dim wkt As String = main.MobileCache1.SpatialReference.CoordinateSystemString
            Dim factory As New Nts.GeometryFactory()
            Dim files As String() = {
                WriteShapefile(folder, "bornes", ShapeType.Point, wkt, {factory.CreatePoint(New Nts.Coordinate(651234.5, 6862345.25))}),
                WriteShapefile(folder, "reperes", ShapeType.Point, wkt, {factory.CreatePoint(New Nts.Coordinate(652000, 6863000))})}
            Using fi As FrmImportData = ImportWindow(main)
                fi.TabControl1.SelectedIndex = 2
                ' Each file is picked in the file dialog of its own click on ButaddSHP.
                For Each file As String In files
                    AnswerDialogsDuring(Sub() fi.ButaddSHP.PerformClick(),
                                        Sub(dialog)
                                            Dim fileDialog As Object = dialog.GetType().GetField("owner", Flags).GetValue(dialog)
                                            CType(GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(fileDialog), ComboBox).Text = file
                                            CType(GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(fileDialog), Button).PerformClick()
                                        End Sub)
                Next
                Assert.Equal(3, fi.GrdShpToImp.Rows.Count)
                Assert.Equal(files, {CStr(fi.GrdShpToImp(1, 1)), CStr(fi.GrdShpToImp(2, 1))})
            End Using
        Finally
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub GpxExportOfALineWritesItsPointsWithTheirHemispheres()
        Dim project As String = NewProject()
        Dim folder As String = NewFolder()
        Using cache As New MobileCache(project)
            cache.Open()
            Dim table As FeatureDataTable = cache.FeatureSources("Traces").GetDataTable()
            Dim row As FeatureDataRow = table.NewRow()
            table.Rows.Add(row)
            row.Geometry = New Polyline(New CoordinateCollection({New Coordinate(650000, 6860000), New Coordinate(650100, 6860000)}))
            table.SaveInFeatureSource()
            Using bar As New ProgressBar
                Dim exporter As New MobileExporter(cache, MobileExporter.ExportType.GPX)
                exporter.ExportLayerToFolder(folder, cache.FeatureSources("Traces"), True, True, "", bar)
            End Using
        End Using

        ' Near Paris: north latitude, east longitude.
        Dim gpx As XDocument = XDocument.Load(Directory.GetFiles(folder, "*.gpx").Single())
        Dim points = gpx.Descendants(XName.Get("trkpt", "http://www.topografix.com/GPX/1/1")).ToList()
        Assert.Equal(2, points.Count)
        For Each point As XElement In points
            Assert.InRange(Double.Parse(point.Attribute("lat").Value, Globalization.CultureInfo.InvariantCulture), 48, 49)
            Assert.InRange(Double.Parse(point.Attribute("lon").Value, Globalization.CultureInfo.InvariantCulture), 2, 3)
        Next
    End Sub

    ''' <summary>
    ''' A DXF file as the import reads it: an SQLite file whose spatialrefsystem names the geometry
    ''' and the projection, and whose all_spatial rows hold Esri point shapes in column 2.
    ''' </summary>
    Private Shared Function WriteDxf(projection As Integer, points As Double()()) As String
        Dim path As String = IO.Path.Combine(NewFolder(), "import.dxf")
        Using connection As New SQLiteConnection("Data Source=" & path)
            connection.Open()
            Using command As New SQLiteCommand("CREATE TABLE spatialrefsystem (CODEPROJ TEXT, NAME TEXT, FACTORY INTEGER, WKT TEXT);" &
                                               "CREATE TABLE all_spatial (ID INTEGER, TypeA TEXT, SHAPE BLOB, CODE TEXT);" &
                                               "INSERT INTO spatialrefsystem VALUES (@code, 'Point', 1, '');" &
                                               "INSERT INTO all_spatial VALUES (0, 'GEOM_TABLE', NULL, NULL);", connection)
                command.Parameters.AddWithValue("@code", projection.ToString())
                command.ExecuteNonQuery()
            End Using
            For Each point As Double() In points
                Dim shape As New MemoryStream()
                Using writer As New BinaryWriter(shape)
                    writer.Write(1)
                    writer.Write(point(0))
                    writer.Write(point(1))
                End Using
                Using command As New SQLiteCommand("INSERT INTO all_spatial VALUES (1, 'POINT', @shape, NULL)", connection)
                    command.Parameters.AddWithValue("@shape", shape.ToArray())
                    command.ExecuteNonQuery()
                End Using
            Next
        End Using
        Return path
    End Function

    <Fact>
    Public Sub DxfFileLandsInTheProjectWithItsCoordinates()
        Dim main As Frm_NORMENIA = MainWindowWithProject()
        Try
            Dim dxf As String = WriteDxf(2154, {New Double() {655555.5, 6855555.75}, New Double() {656000, 6856000}})
            Using fi As FrmImportData = ImportWindow(main)
                fi.TabControl1.SelectedIndex = 0
                fi.lblFileName.Text = dxf
                AnswerDialogsDuring(Sub() fi.btnImport.PerformClick())
            End Using
            Dim points As List(Of String) = Coordinates(main, colFSObjet)
            Assert.Contains("655555.50 6855555.75", points)
            Assert.Contains("656000.00 6856000.00", points)
        Finally
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DxfFileOfAnotherProjectionIsRefused()
        Dim main As Frm_NORMENIA = MainWindowWithProject()
        Try
            Dim dxf As String = WriteDxf(27572, {New Double() {600000, 2400000}})
            Dim messages As List(Of String)
            Using fi As FrmImportData = ImportWindow(main)
                fi.TabControl1.SelectedIndex = 0
                fi.lblFileName.Text = dxf
                messages = AnswerDialogsDuring(Sub() fi.btnImport.PerformClick())
            End Using
            Assert.Equal({"La projection du projet (2154) n'est pas la même que celle des données importées (27572)." & Chr(10) & "Impossible de continuer."}, messages)
            Assert.Empty(Coordinates(main, colFSObjet))
        Finally
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ArchiveExportMovesTheArchivesWithTheSensorAndHeadDataFiles()
        Dim archives As String = NewFolder()
        Dim destination As String = NewFolder()
        File.WriteAllText(Path.Combine(archives, "20260101_VE1.clon"), "archive")
        Directory.CreateDirectory(Path.Combine(archives, "HData"))
        File.WriteAllText(Path.Combine(archives, "HData", "tete.hpr"), "head")
        Directory.CreateDirectory(Path.Combine(archives, "DataSen"))
        File.WriteAllText(Path.Combine(archives, "DataSen", "capteur.txt"), "sensor")
        With Support.SettingsModule.Settings
            .ArchDir = archives
            .dataExportFolder = destination
            .dataExportType = "ARCHIVE"
            .ExpHeadData = True
            .UseAccelerometer = True
        End With
        Dim main As Frm_NORMENIA = MainWindowWithProject()
        Try
            Using fe As New FrmExportData(main.MobileCache1)
                fe.Show()
                Assert.True(fe.RadFromArchive.Checked)
                fe.ChkWaypoint.Checked = False
                AnswerDialogsDuring(Sub() fe.btnExport.PerformClick())
            End Using
            Assert.Equal({"20260101_VE1.clon", "capteur.txt", "tete.hpr"}, Directory.GetFiles(destination).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
            Assert.Empty(Directory.GetFiles(archives, "*.clon"))
        Finally
            main.Close()
            Support.SettingsModule.Settings.UseAccelerometer = False
        End Try
    End Sub

    <Fact>
    Public Sub OperatorCodesAreImportedWithoutTheirQuotes()
        Support.SettingsModule.Settings.PathProjet = NewFolder()
        Dim json As String = Path.Combine(Support.SettingsModule.Settings.PathProjet, "GSF_NAV_Current_CodeUtil.json")
        File.WriteAllText(json, "{" & vbCrLf & "  ""Codes"": [" & vbCrLf & "    ""12""," & vbCrLf & "    ""34""" & vbCrLf & "  ]," & vbCrLf &
                          "  ""Noms"": [" & vbCrLf & "    ""Martin""," & vbCrLf & "    ""Durand""" & vbCrLf & "  ]" & vbCrLf & "}")
        Using stats As New FrmStatHData
            Assert.True(stats.ImportRegexRecords(json))
        End Using
        Dim rows As DataTable = VALVOBEX.SQLiteEditor.ExecuteQuery(Path.Combine(Support.SettingsModule.Settings.PathProjet, ViewPoints.TPDA_DB),
            "SELECT ROULEUR, NomUtil FROM CodeUtil ORDER BY NumUtil", "ExtData", Support.SystemHelper.ConfigFileName)
        Assert.Equal({"12 Martin", "34 Durand"}, rows.Rows.Cast(Of DataRow)().Select(Function(r) r(0) & " " & r(1)))
    End Sub
End Class
