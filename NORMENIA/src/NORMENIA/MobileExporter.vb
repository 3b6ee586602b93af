' Exports the feature sources of an ArcGIS Mobile cache as shapefiles or as GPX text files,
' depending on the export type fixed at construction. The public entry points choose the sources
' and pass each one to ExportLayerToFolder, which calls either the shapefile writer or the GPX
' writer; ExportMachineToFolder goes straight to the GPX track writer. GPX output is gathered as
' XML text fragments from the track, track point and waypoint helpers. Each projected vertex is
' converted to decimal degrees through the cache's spatial reference and ToCoordinate, and the
' fragments are written between GPX_header and Gpx_Tail. The caller's progress bar advances during
' long loops, and Application.DoEvents lets the form repaint meanwhile.
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports MapWinGIS
Imports System.IO

Namespace NORMENIA
''' <summary>
''' Holds one cache and one export type for its whole lifetime. Every export method reads both
''' fields, so switching format or cache needs a new instance.
''' </summary>
Public Class MobileExporter

    ''' <summary>
    ''' Supplies every FeatureSource that gets exported and the spatial reference used for shapefile
    ''' projections. It is never Nothing after construction, because the constructor rejects a null
    ''' cache.
    ''' </summary>
    Private m_mobileCache As MobileCache
    ''' <summary>
    ''' Read only by ExportLayerToFolder to choose the writer. Any value other than Shapefile or GPX
    ''' makes that method write nothing.
    ''' </summary>
    Private m_exportType As ExportType

#Region " Public class constructs "

    ''' <summary>
    '''    Constructor
    ''' </summary>
    ''' <param name="mobileCache"> The MobileCache instance from which to export data </param>
    Public Sub New(ByVal mobileCache As MobileCache, ByVal exportType As ExportType)
        ' The cache is checked here so that later loops over its FeatureSources cannot fail on a
        ' null reference. The export type is stored without any check.
        If mobileCache Is Nothing Then
            Throw New System.ArgumentNullException("mobileCache")
        End If

        m_mobileCache = mobileCache
        m_exportType = exportType
    End Sub

    ''' <summary>
    '''    Exports the selected feature layers in the MobileCache to the
    '''    the specified directory.
    ''' </summary>
    ''' <param name="folderPath">Path to the directory in which to save exported layers</param>
    Public Sub ExportLayersToFolder(ByVal folderPath As String, ByVal WayPt As Boolean, ByVal TrackL As Boolean, ByVal Starttime As String, ByVal Pb1 As ProgressBar)

        ' Only sources whose upper-cased name is one of the four listed names are exported, so
        ' "Hotspots" and "HOTSPOTS" both match. Any other source is skipped and produces no
        ' output.
        For Each fl As FeatureSource In m_mobileCache.FeatureSources
            If fl.Name.ToUpper = "HOTSPOTS" Or fl.Name.ToUpper = "LOTS" Or fl.Name.ToUpper = "PUMPSTATION" Or fl.Name.ToUpper = "MAN" Then
                ExportLayerToFolder(folderPath, fl, WayPt, TrackL, Starttime, Pb1)
            End If
        Next

    End Sub

    Public Sub ExportMachineToFolder(ByVal folderPath As String, ByVal WayPt As Boolean, ByVal TrackL As Boolean, ByVal StartTime As String, ByVal Pb1 As ProgressBar)
        ' Every source is passed on, whatever the export type. ExportGpxTrack writes a file only
        ' for a point source named HOTSPOTS, so all other sources produce nothing here.
        For Each fl As FeatureSource In m_mobileCache.FeatureSources
            ExportGpxTrack(folderPath, fl, WayPt, TrackL, StartTime, Pb1)
        Next
    End Sub

    ''' <summary>
    '''    Exports a feature layer in the MobileCache to the
    '''    the specified directory.
    ''' </summary>
    ''' <param name="folderPath">Path to the directory in which to save exported layer</param>
    Public Sub ExportLayerToFolder(ByVal folderPath As String, ByVal featureSource As FeatureSource, ByVal WayPt As Boolean, ByVal TrackL As Boolean, ByVal Starttime As String, ByVal Pb1 As ProgressBar)

        ' The shapefile branch ignores the GPX flags, the start time and the progress bar; those
        ' matter only to the GPX branch.
        If m_exportType = ExportType.Shapefile Then
            ExportArcViewShp(folderPath, featureSource)
        ElseIf m_exportType = ExportType.GPX Then
            ExportGpx(folderPath, featureSource, WayPt, TrackL, Starttime, Pb1)
        End If

    End Sub

#End Region

#Region " Private method implementations "

    ''' <summary>
    ''' Builds a shapefile through MapWinGIS. It creates and opens the file, takes the projection
    ''' from the cache's coordinate system string, adds fields, then adds one shape per row together
    ''' with its attribute values.
    ''' </summary>
    Private Sub ExportShp(ByVal folderPath As String, ByVal fsource As FeatureSource)
        Dim featureTable As FeatureDataTable

        featureTable = fsource.GetDataTable(Nothing, ESRI.ArcGIS.Mobile.FeatureCaching.EditState.PersistedUnchanged, Nothing)

        Dim shpFile As Shapefile = New Shapefile
        Dim ShapefilePath As String = Path.Combine(folderPath, fsource.Name & ".shp")
        Dim ShpType As MapWinGIS.ShpfileType = GetShpType(fsource.GeometryType)

        ' CreateNew is followed by Open on the same path. Editing starts only after that, so
        ' fields and shapes are added to the opened file.
        Dim success As Boolean = shpFile.CreateNew(ShapefilePath, ShpType)

        shpFile.Open(ShapefilePath, Nothing)

        ' The projection is imported from the cache's spatial reference, so every exported layer
        ' shares the cache's coordinate system and no reprojection takes place.
        success = shpFile.GeoProjection.ImportFromESRI(Me.m_mobileCache.SpatialReference.CoordinateSystemString)

        ' The FID, geometry and GlobalID columns are left out of the fields, because the geometry
        ' is stored in the shape itself.
        Dim deleteColumns As List(Of Integer) = New List(Of Integer) From {featureTable.FidColumnIndex, featureTable.GeometryColumnIndex, featureTable.GlobalIdColumnIndex}

        ' Editing mode is switched on before CreateSchema, since both EditAddField and
        ' EditAddShape are called while it is on.
        success = shpFile.StartEditingShapes(True, Nothing)

        CreateSchema(fsource, shpFile, deleteColumns)

        ' A table whose only columns were all skipped would leave the shapefile with no attribute
        ' fields. One integer field named DEFAULT is added so there is always at least one.
        If shpFile.NumFields = 0 Then
            shpFile.EditAddField("DEFAULT", MapWinGIS.FieldType.INTEGER_FIELD, 0, 20)
        End If

        For Each featureRow As FeatureDataRow In featureTable.Rows
            Dim shape As Shape = New Shape
            ' The row geometry is handed over as an ESRI shape buffer, which the MapWinGIS shape
            ' reads directly; no coordinate conversion happens here.
            success = shape.ImportFromBinary(featureRow.Geometry.ExportToEsriShape)

            Dim shapeIndex As Integer = shpFile.EditAddShape(shape)

            For i As Integer = 0 To featureTable.Columns.Count - 1

                ' The skipped indices are the same ones CreateSchema left out, so each remaining
                ' column has a matching field.
                If deleteColumns.Contains(i) Then Continue For
                Dim fieldName As String = featureTable.Columns(i).ColumnName
                Dim val As Object = featureRow(i)

                ' NumShapes - 1 is the index of the shape just added, the same value as
                ' shapeIndex. The field index is found by exact column name and is -1 when no
                ' field carries that name.
                Dim success2 As Boolean = shpFile.EditCellValue(GetColumnIndex(shpFile, fieldName), shpFile.NumShapes - 1, val)

            Next
        Next

        ' A failed save is reported in a message box with the library's error text. The method
        ' then stops editing and closes the file regardless.
        If Not shpFile.Save(Nothing) Then
            MsgBox(shpFile.ErrorMsg(shpFile.LastErrorCode))
        End If

        success = shpFile.StopEditingShapes(True, True, Nothing)
        shpFile.StopEditingTable(True, Nothing)
        success = shpFile.Close()
    End Sub

    ''' <summary>
    ''' Writes a shapefile through the ArcView shapefile component. It opens a new file of the
    ''' source's geometry type and builds the fields, then for each row adds vertices, sets field
    ''' values and commits the record with CreateShape.
    ''' </summary>
    Private Sub ExportArcViewShp(ByVal folderPath As String, ByVal fsource As FeatureSource)
        Dim featureTable As FeatureDataTable = fsource.GetDataTable(Nothing, ESRI.ArcGIS.Mobile.FeatureCaching.EditState.PersistedUnchanged, Nothing)

        ' An empty table produces no file at all, not even an empty shapefile.
        If featureTable.Rows.Count > 0 Then
            Dim shpFile As New ArcViewShapeFileDLL.ShapeFiles
            Dim ShapefilePath As String = Path.Combine(folderPath, fsource.Name & ".shp")

            ' Only Point, Polyline and Polygon sources open a file here; other geometry types
            ' leave OpenShape uncalled.
            Select Case fsource.GeometryType
                Case ESRI.ArcGIS.Mobile.Geometries.GeometryType.Point
                    shpFile.OpenShape(ShapefilePath, ArcViewShapeFileDLL.ShapeFiles.eNew.shpCreate, ArcViewShapeFileDLL.ShapeFiles.eShapeType.shpPoint)
                Case ESRI.ArcGIS.Mobile.Geometries.GeometryType.Polyline
                    shpFile.OpenShape(ShapefilePath, ArcViewShapeFileDLL.ShapeFiles.eNew.shpCreate, ArcViewShapeFileDLL.ShapeFiles.eShapeType.shpPolyLine)
                Case ESRI.ArcGIS.Mobile.Geometries.GeometryType.Polygon
                    shpFile.OpenShape(ShapefilePath, ArcViewShapeFileDLL.ShapeFiles.eNew.shpCreate, ArcViewShapeFileDLL.ShapeFiles.eShapeType.shpPolygon)
            End Select

            ' The FID, geometry and GlobalID columns are kept out of both the schema and the value
            ' loops; the geometry is written as vertices instead.
            Dim deleteColumns As List(Of Integer) = New List(Of Integer) From {featureTable.FidColumnIndex, featureTable.GeometryColumnIndex, featureTable.GlobalIdColumnIndex}

            CreateSchema(fsource, shpFile, deleteColumns)

            ' If no column produced a field, a ten-character DEFAULT field is created so the
            ' attribute table has at least one column.
            If shpFile.ShapeFields.Count = 0 Then
                Dim defaultField As ArcViewShapeFileDLL.ShapeField = shpFile.ShapeFields.CreateField("DEFAULT", ArcViewShapeFileDLL.ShapeFiles.eFieldType.eFieldCharacter, 10, Nothing)
            End If

            Dim shapeData As New ArrayList
            Dim xValues As New ArrayList
            Dim yValues As New ArrayList
            Dim fieldNames As New ArrayList

            ' ShapeFields is read here from index 1 to Count. The names are upper-cased so that
            ' the membership checks below ignore case differences between column names and field
            ' names.
            For i As Integer = 1 To shpFile.ShapeFields.Count
                fieldNames.Add(shpFile.ShapeFields(i).FieldName.ToUpper)
            Next

            Select Case fsource.GeometryType
                ' Point and Multipoint rows are both cast to Point, and only the first coordinate
                ' of the first part is written, so each row yields exactly one vertex.
                Case ESRI.ArcGIS.Mobile.Geometries.GeometryType.Point, ESRI.ArcGIS.Mobile.Geometries.GeometryType.Multipoint
                    For Each featureRow As FeatureDataRow In featureTable.Rows
                        Dim pt As ESRI.ArcGIS.Mobile.Geometries.Point = CType(featureRow.Geometry, ESRI.ArcGIS.Mobile.Geometries.Point)
                        ' A point with no parts, or with an empty first part, is skipped entirely:
                        ' no vertex, no field values and no CreateShape call. The record count can
                        ' therefore be lower than the row count.
                        If pt.Parts.Count = 0 OrElse pt.Parts(0).Count = 0 Then
                            Continue For
                        End If
                        Dim coord As Coordinate = pt.Parts(0).Item(0)
                        shpFile.Vertices.AddVertice(coord.X, coord.Y)
                        For i As Integer = 0 To featureTable.Columns.Count - 1
                            If deleteColumns.Contains(i) Then Continue For
                            Dim fieldName As String = featureTable.Columns(i).ColumnName
                            Dim val As Object = featureRow(i)
                            ' Only columns that became fields are assigned. A DBNull value is not
                            ' written, so that field is left untouched for this record.
                            If fieldNames.IndexOf(fieldName.ToUpper) > -1 Then
                                If Not IsDBNull(val) Then
                                    shpFile.ShapeFields(fieldName).Value = val
                                End If
                            End If
                        Next
                        ' CreateShape is called once per row, after that row's vertex and field
                        ' values are in place.
                        shpFile.CreateShape()
                    Next

                Case Else
                    For Each featureRow As FeatureDataRow In featureTable.Rows
                        ' GetShapeCoordinates returns a two-item list, X values first and Y values
                        ' second, with all parts of the geometry joined into one run of vertices.
                        ' For example, a polyline with parts of 3 and 2 vertices gives 5
                        ' AddVertice calls for a single record.
                        shapeData = GetShapeCoordinates(fsource, featureRow)
                        xValues = CType(shapeData(0), ArrayList)
                        yValues = CType(shapeData(1), ArrayList)
                        For j As Integer = 0 To xValues.Count - 1
                            shpFile.Vertices.AddVertice(CDbl(xValues(j)), CDbl(yValues(j)))
                        Next
                        For i As Integer = 0 To featureTable.Columns.Count - 1
                            If deleteColumns.Contains(i) Then Continue For
                            Dim fieldName As String = featureTable.Columns(i).ColumnName
                            Dim val As Object = featureRow(i)
                            If fieldNames.IndexOf(fieldName.ToUpper) > -1 Then
                                If Not IsDBNull(val) Then
                                    shpFile.ShapeFields(fieldName).Value = val
                                End If
                            End If
                        Next
                        shpFile.CreateShape()
                    Next
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Builds the GPX body for one source and writes it to a dated file. Polyline sources become
    ''' one track per feature, and polygon sources write no file. A point source named HOTSPOTS
    ''' becomes track points only when TrackL is set; other point sources become waypoints only when
    ''' WayPt is set. In every other case the list stays empty, yet the file is still written with a
    ''' header and tail.
    ''' </summary>
    Private Sub ExportGpx(ByVal folderPath As String, ByVal fsource As FeatureSource, ByVal WayPt As Boolean, ByVal TrackL As Boolean, ByVal Starttime As String,
                          ByVal Pb1 As ProgressBar)
        Dim V_data As New List(Of String)
        Dim outFileName As String
        If fsource.GeometryType = ESRI.ArcGIS.Mobile.Geometries.GeometryType.Polyline Then
            V_data = FeaturesToGpx_Polylline(fsource)
        ElseIf fsource.GeometryType = ESRI.ArcGIS.Mobile.Geometries.GeometryType.Polygon Then
            Exit Sub
        Else
            If fsource.GeometryType = ESRI.ArcGIS.Mobile.Geometries.GeometryType.Point Then
                If fsource.Name.ToUpper = "HOTSPOTS" Then
                    If TrackL = True Then
                        V_data = FeaturesToGpx_TrackPoints(fsource, Starttime, Pb1)
                    End If
                Else
                    If WayPt = True Then
                        V_data = FeaturesToGpx_Point(fsource)
                    End If
                End If
            End If
        End If
        ' The date format already ends with an underscore and another one is appended. The name is
        ' therefore yyyyMMdd, two underscores, the upper-cased source name, the machine id from
        ' settings and a trailing underscore before ".gpx". File.CreateText overwrites, so
        ' exporting the same source again on the same day replaces the earlier file.
        outFileName = Path.Combine(folderPath, Now.ToString("yyyyMMdd_") & "_" & fsource.Name.ToUpper & "_" & Global.Support.SettingsModule.Settings.IdMAchine & "_.gpx")
        Using writer As StreamWriter = File.CreateText(outFileName)
            writer.WriteLine(GPX_header())
            For Each line As String In V_data
                writer.WriteLine(line)
            Next
            writer.WriteLine(Gpx_Tail())
        End Using
    End Sub

    ''' <summary>
    ''' Writes the HOTSPOTS track file, named after the source, while the progress bar counts the
    ''' written lines. Polyline sources pass through doing nothing and polygon sources return at
    ''' once, so only a point source named HOTSPOTS produces output.
    ''' </summary>
    Private Sub ExportGpxTrack(ByVal folderPath As String, ByVal fsource As FeatureSource, ByVal WayPt As Boolean, ByVal TrackL As Boolean, ByVal cTime As String,
                               ByRef Pb1 As ProgressBar)
        Try
            Pb1.Visible = True
            Dim V_data As New List(Of String)
            Dim outFileName As String
            If fsource.GeometryType = ESRI.ArcGIS.Mobile.Geometries.GeometryType.Polyline Then
            ElseIf fsource.GeometryType = ESRI.ArcGIS.Mobile.Geometries.GeometryType.Polygon Then
                Exit Sub
            Else
                If fsource.GeometryType = ESRI.ArcGIS.Mobile.Geometries.GeometryType.Point Then
                    If fsource.Name.ToUpper = "HOTSPOTS" Then
                        If TrackL = True Then
                            V_data = FeaturesToGpx_TrackPoints(fsource, cTime, Pb1)
                        End If

                        ' The file is created inside the HOTSPOTS branch whether or not TrackL is
                        ' set. With TrackL off, V_data is empty and the file holds only the header
                        ' and tail. The name keeps the source's own casing and carries no date.
                        outFileName = Path.Combine(folderPath, fsource.Name & "_.gpx")
                        Pb1.Value = 0
                        ' With Maximum equal to the line count, one step per line fills the bar
                        ' exactly. The check before each step keeps Value from going past Maximum,
                        ' which ProgressBar rejects with an exception.
                        Pb1.Maximum = V_data.Count
                        Using writer As StreamWriter = File.CreateText(outFileName)
                            writer.WriteLine(GPX_header())
                            For Each line As String In V_data
                                If Pb1.Value < Pb1.Maximum Then Pb1.Value += 1
                                Application.DoEvents()
                                writer.WriteLine(line)
                            Next
                            writer.WriteLine(Gpx_Tail())
                        End Using
                    End If
                End If
            End If
        Catch ex As Exception
            ' On any failure the bar is hidden and reset, then the exception is rethrown unchanged
            ' so the caller still sees the original error.
            Pb1.Visible = False
            Pb1.Value = 0
            Throw
        End Try
    End Sub

#End Region


#Region " Private helper methods  "

    ''' <summary>
    ''' Turns every polyline feature into its own GPX track named after the layer. Each vertex of
    ''' each part is converted to decimal degrees one at a time. Each track point name is derived
    ''' from the current clock time, so the names reflect export time rather than capture time.
    ''' </summary>
    Private Function FeaturesToGpx_Polylline(ByVal fsource As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureSource) As List(Of String)

        Dim V_data As New List(Of String)

        Dim projCoordinates As New List(Of ESRI.ArcGIS.Mobile.Geometries.Coordinate)
        Dim proPoints As IList(Of String)
        Dim layerName As String

        For Each Row As FeatureDataRow In fsource.GetDataTable(Nothing, ESRI.ArcGIS.Mobile.FeatureCaching.EditState.PersistedUnchanged, Nothing).Rows
            layerName = fsource.Name
            V_data.Add(CreateNewGroup(RemoveSpaceinString(layerName)))

            Dim ply As ESRI.ArcGIS.Mobile.Geometries.Polyline = CType(Row.Geometry, ESRI.ArcGIS.Mobile.Geometries.Polyline)
            For ring As Integer = 0 To ply.PartCount - 1
                For Each coord As ESRI.ArcGIS.Mobile.Geometries.Coordinate In ply.Parts(ring)
                    ' The list is cleared and refilled with a single coordinate, so each call
                    ' converts only the current vertex and ToCoordinate reads a single result
                    ' entry.
                    projCoordinates.Clear()
                    projCoordinates.Add(coord)
                    proPoints = fsource.MobileCache.SpatialReference.ToDecimalDegree(8, projCoordinates)
                    coord = ToCoordinate(proPoints)
                    ' ToCoordinate leaves latitude in Y and longitude in X, which is why Y is
                    ' passed first as lat. An elevation of 0 gives an empty ele element.
                    V_data.Add(CreateTrackPt(coord.Y, coord.X, 0, Now.ToString("HHmmss")))
                Next
            Next
            ' Each feature opened its own track through CreateNewGroup. This closes that segment
            ' and track so the fragments stay balanced.
            V_data.Add(CreateGroupTail())
        Next
        Return V_data

    End Function

    ''' <summary>
    ''' Follows the same steps as the polyline export, applied to every ring of each polygon. Each
    ''' feature becomes one track whose points run through all rings in order, with no break between
    ''' rings.
    ''' </summary>
    Private Function FeaturesToGpx_Polygon(ByVal fsource As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureSource) As List(Of String)
        Dim V_data As New List(Of String)

        Dim projCoordinates As New List(Of ESRI.ArcGIS.Mobile.Geometries.Coordinate)
        Dim proPoints As IList(Of String)
        Dim layerName As String

        For Each Row As FeatureDataRow In fsource.GetDataTable(Nothing, ESRI.ArcGIS.Mobile.FeatureCaching.EditState.PersistedUnchanged, Nothing).Rows
            layerName = fsource.Name
            V_data.Add(CreateNewGroup(RemoveSpaceinString(layerName)))

            Dim pol As ESRI.ArcGIS.Mobile.Geometries.Polygon = CType(Row.Geometry, ESRI.ArcGIS.Mobile.Geometries.Polygon)
            For ring As Integer = 0 To pol.PartCount - 1
                For Each coord As ESRI.ArcGIS.Mobile.Geometries.Coordinate In pol.Parts(ring)
                    projCoordinates.Clear()
                    projCoordinates.Add(coord)
                    proPoints = fsource.MobileCache.SpatialReference.ToDecimalDegree(8, projCoordinates)
                    coord = ToCoordinate(proPoints)
                    V_data.Add(CreateTrackPt(coord.Y, coord.X, 0, Now.ToString("HHmmss")))
                Next
            Next
            V_data.Add(CreateGroupTail())
        Next
        Return V_data
    End Function

    ''' <summary>
    ''' Collects a feature's vertices as two parallel lists, X and Y, wrapped in a two-item
    ''' ArrayList in that order. All parts or rings are appended into the same pair. A row of any
    ''' other geometry type, such as Point, returns an empty list.
    ''' </summary>
    Private Function GetShapeCoordinates(ByVal fsource As FeatureSource, ByVal featureRow As FeatureDataRow) As ArrayList
        Dim result As New ArrayList
        Dim xValues As New ArrayList
        Dim yValues As New ArrayList
        Dim rows As New ArrayList
        ' The list holds just this one row, so the loop runs once and the result has exactly two
        ' items for polygons and polylines.
        rows.Add(featureRow)
        Dim currentRow As FeatureDataRow

        For i As Integer = 0 To rows.Count - 1
            currentRow = CType(rows(i), FeatureDataRow)
            Select Case fsource.GeometryType
                Case ESRI.ArcGIS.Mobile.Geometries.GeometryType.Polygon
                    Dim pol As ESRI.ArcGIS.Mobile.Geometries.Polygon = CType(currentRow.Geometry, ESRI.ArcGIS.Mobile.Geometries.Polygon)
                    xValues.Clear()
                    yValues.Clear()
                    For ring As Integer = 0 To pol.PartCount - 1
                        For Each coord As ESRI.ArcGIS.Mobile.Geometries.Coordinate In pol.Parts(ring)
                            xValues.Add(coord.X)
                            yValues.Add(coord.Y)
                        Next
                    Next
                    result.Add(xValues)
                    result.Add(yValues)
                Case ESRI.ArcGIS.Mobile.Geometries.GeometryType.Polyline
                    Dim ply As ESRI.ArcGIS.Mobile.Geometries.Polyline = CType(currentRow.Geometry, ESRI.ArcGIS.Mobile.Geometries.Polyline)
                    xValues.Clear()
                    yValues.Clear()
                    For ring As Integer = 0 To ply.PartCount - 1
                        For Each coord As ESRI.ArcGIS.Mobile.Geometries.Coordinate In ply.Parts(ring)
                            xValues.Add(coord.X)
                            yValues.Add(coord.Y)
                        Next
                    Next
                    result.Add(xValues)
                    result.Add(yValues)
            End Select
        Next
        Return result
    End Function

    ''' <summary>
    ''' Builds one GPX track from the point rows whose PHOTONUM value is greater than startTime. A
    ''' first pass scans every row to select the matches. A second pass converts each selected point
    ''' to decimal degrees and writes a track point named from its PHOTONUM value.
    ''' </summary>
    Private Function FeaturesToGpx_TrackPoints(ByVal fsource As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureSource, ByVal startTime As String, ByVal Pb1 As ProgressBar) As List(Of String)
        Dim V_data As New List(Of String)
        Dim proPoints As IList(Of String)
        Dim selectedRows As ArrayList
        Dim dataRow As FeatureDataRow
        Dim projCoordinates As List(Of ESRI.ArcGIS.Mobile.Geometries.Coordinate)
        Dim layerName As String = fsource.Name

        V_data.Add(CreateNewGroup(RemoveSpaceinString(layerName)))
        selectedRows = New ArrayList
        Try
            ' The number of rows is not known in advance, so the bar runs from 0 to 1000 and wraps
            ' back to 0 during the scan. It shows activity rather than a percentage.
            Pb1.Maximum = 1000
            Pb1.Value = 0
            Pb1.Visible = True
            Pb1.Invalidate()
            For Each Row As FeatureDataRow In fsource.GetDataTable(Nothing, ESRI.ArcGIS.Mobile.FeatureCaching.EditState.PersistedUnchanged, Nothing).Rows
                ' A row is considered only when the source has a PHOTONUM column and the value is
                ' not DBNull. The comparison with startTime is late-bound, so its outcome depends
                ' on the column's data type.
                If Not Row.FeatureSource.Columns.IndexOf("PHOTONUM") < 0 Then
                    If Not IsDBNull(Row("PHOTONUM")) Then
                        If Row("PHOTONUM") > startTime Then
                            selectedRows.Add(Row)
                        End If
                    End If
                End If
                If Pb1.Value < Pb1.Maximum Then
                    Pb1.Value += 1
                Else
                    Pb1.Value = 0
                End If
                Application.DoEvents()
            Next
        Catch ex As Exception
            Throw
        End Try

        ' The selected rows are reversed, so track points are written in the opposite order to the
        ' table's rows.
        selectedRows.Reverse()
        projCoordinates = New List(Of ESRI.ArcGIS.Mobile.Geometries.Coordinate)
        Pb1.Maximum = selectedRows.Count
        Pb1.Value = 0
        Pb1.Invalidate()
        For i As Integer = 0 To selectedRows.Count - 1
            dataRow = CType(selectedRows(i), FeatureDataRow)
            Dim pt As ESRI.ArcGIS.Mobile.Geometries.Point = CType(dataRow.Geometry, ESRI.ArcGIS.Mobile.Geometries.Point)
            projCoordinates.Clear()
            ' A point with no coordinate gets no track point and no progress step.
            If pt.Parts.Count = 0 OrElse pt.Parts(0).Count = 0 Then
                Continue For
            End If
            Dim coord As Coordinate = pt.Parts(0).Item(0)
            projCoordinates.Add(coord)
            proPoints = fsource.MobileCache.SpatialReference.ToDecimalDegree(8, projCoordinates)
            coord = ToCoordinate(proPoints)
            ' Selected rows already passed the same column and DBNull checks during the scan, so
            ' their PHOTONUM text becomes the track point name. Gpx_Wptxt_1 then reduces it to
            ' HHmmss, or to the current time when it is not a date.
            If fsource.Columns.IndexOf("PHOTONUM") >= 0 Then
                If Not IsDBNull(dataRow("PHOTONUM")) Then
                    V_data.Add(CreateTrackPt(coord.Y, coord.X, 0, CStr(dataRow("PHOTONUM"))))
                Else
                    V_data.Add(CreateTrackPt(coord.Y, coord.X, 0, ""))
                End If
            Else
                V_data.Add(CreateTrackPt(coord.Y, coord.X, 0, ""))
            End If
            If Pb1.Value < Pb1.Maximum Then
                Pb1.Value += 1
            End If
            Application.DoEvents()
        Next
        V_data.Add(CreateGroupTail())
        Return V_data
    End Function

    ''' <summary>
    ''' Parses the text returned by ToDecimalDegree into a Coordinate. Each entry is split on
    ''' spaces, the first two tokens are kept, and the last character of each token is read as a
    ''' hemisphere letter.
    ''' </summary>
    Private Function ToCoordinate(ByVal coordinateStrings As IList(Of String)) As ESRI.ArcGIS.Mobile.Geometries.Coordinate
        Dim returnResult As New ESRI.ArcGIS.Mobile.Geometries.Coordinate
        Dim tCoord() As String
        Dim ty, tx As String
        ty = ""
        tx = ""
        ' Callers convert one coordinate at a time, so one entry is expected; if there are
        ' several, only the last is kept. An entry with fewer than two space-separated tokens
        ' makes tCoord(1) throw.
        For Each item As String In coordinateStrings
            tCoord = Split(item, " ", -1)
            tx = tCoord(0)
            ty = tCoord(1)
        Next
        ty = Replace(ty, ",", ".", 1, -1, CompareMethod.Binary)
        tx = Replace(tx, ",", ".", 1, -1, CompareMethod.Binary)
        ' Example: the entry "12,5N 98,25E" gives tx "12.5N" and ty "98.25E". The letters N and E
        ' are removed and neither causes negation, so X becomes 98.25 and Y becomes 12.5.
        Dim yHem As String = ty.Substring(ty.Length - 1).ToUpper
        Dim xHem As String = tx.Substring(tx.Length - 1).ToUpper
        ty = ty.Substring(0, ty.Length - 1)
        tx = tx.Substring(0, tx.Length - 1)
        ' Both tokens have had their last character dropped and commas turned into dots, because
        ' Val reads only a dot as the decimal separator and stops at the first character it cannot
        ' parse. The first token ends up in Y and the second in X, each negated when its dropped
        ' letter is S or W; callers pass Y as latitude and X as longitude.
        returnResult.X = Val(ty)
        If yHem = "S" OrElse yHem = "W" Then returnResult.X = -returnResult.X
        returnResult.Y = Val(tx)
        If xHem = "S" OrElse xHem = "W" Then returnResult.Y = -returnResult.Y
        Return returnResult
    End Function

    ''' <summary>
    ''' Converts text to Double whatever the machine's decimal separator is. (1/2).ToString formats
    ''' 0.5 in the current culture, so character 1 is that culture's separator. Spaces and
    ''' non-breaking spaces (Chr(160)) are removed, then whichever of dot or comma is not the
    ''' separator is turned into it. Example: under a comma culture, "1 234.5" becomes "1234,5",
    ''' which converts to 1234.5.
    ''' </summary>
    Private Function Val_new(ByVal value As String) As Double
        Try
            Dim sep As String = (1 / 2).ToString
            sep = sep.Substring(1, 1)
            value = Replace(value, " ", "", 1, -1, CompareMethod.Binary)
            value = Replace(value, Chr(160), "", 1, -1, CompareMethod.Binary)
            Dim tmp As Double = 0
            If sep = "," Then
                tmp = Convert.ToDouble(Replace(value, ".", ",", 1, -1, CompareMethod.Binary))
                Return tmp
            End If
            If sep = "." Then
                tmp = Convert.ToDouble(Replace(value, ",", ".", 1, -1, CompareMethod.Binary))
                Return tmp
            End If
        Catch ex As Exception
            ' A conversion failure shows the offending text in a message box. The function then
            ' ends without a Return and yields 0, as it also does when the separator is neither a
            ' dot nor a comma.
            Dim Res As MsgBoxResult = MsgBox(value)
        End Try

    End Function

    ''' <summary>
    ''' Keeps only numeric characters, dots and commas, in their original order, so "12.5 m" gives
    ''' "12.5". Text containing none of them gives "0" rather than an empty string.
    ''' </summary>
    Private Function Get_valueinString(ByVal text As String) As String
        Dim tList As New ArrayList
        For i As Integer = 0 To text.Length - 1
            If Char.IsNumber(text(i)) Then
                tList.Add(text(i))
            ElseIf text(i) = "." Then
                tList.Add(text(i))
            ElseIf text(i) = "," Then
                tList.Add(text(i))
            End If
        Next
        Dim ts As String = ""
        For i As Integer = 0 To tList.Count - 1
            ts = ts & tList(i).ToString
        Next
        If ts.Length > 0 Then
            Return ts
        Else
            Return "0"
        End If

    End Function

    ''' <summary>
    ''' Turns every point feature into a GPX waypoint. Rows without geometry, or whose point has no
    ''' coordinate, are skipped. The rest are converted to decimal degrees and labelled with the
    ''' description and photo number.
    ''' </summary>
    Private Function FeaturesToGpx_Point(ByVal fsource As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureSource) As List(Of String)
        Dim V_data As New List(Of String)

        Dim projCoordinates As New List(Of ESRI.ArcGIS.Mobile.Geometries.Coordinate)
        Dim proPoints As IList(Of String)
        Dim Name As String
        Dim desc As String
        For Each Row As FeatureDataRow In fsource.GetDataTable(Nothing, ESRI.ArcGIS.Mobile.FeatureCaching.EditState.PersistedUnchanged, Nothing).Rows
            If Row.Geometry IsNot Nothing Then
                Dim pt As ESRI.ArcGIS.Mobile.Geometries.Point = CType(Row.Geometry, ESRI.ArcGIS.Mobile.Geometries.Point)
                Dim coord As Coordinate
                If pt.Parts.Count = 0 OrElse pt.Parts(0).Count = 0 Then
                    Continue For
                Else
                    coord = pt.Parts(0).Item(0)
                    ' The source must have a DESCRIPTION column, since DataRow's indexer throws
                    ' for an unknown column name. A DBNull description leaves both labels empty.
                    If Not IsDBNull(Row("DESCRIPTION")) Then
                        desc = CStr(Row("DESCRIPTION"))
                        Name = CStr(Row("DESCRIPTION"))
                    Else
                        desc = ""
                        Name = ""
                    End If
                    ' A non-null PHOTONUM replaces only Name, so desc keeps the description text
                    ' while Name carries the photo number.
                    If Row.FeatureSource.Columns.IndexOf("PHOTONUM") >= 0 Then
                        If Not IsDBNull(Row("PHOTONUM")) Then
                            Name = CStr(Row("PHOTONUM"))
                        End If
                    End If
                    Dim cmt As String = ""
                    projCoordinates.Clear()
                    projCoordinates.Add(coord)
                    proPoints = fsource.MobileCache.SpatialReference.ToDecimalDegree(8, projCoordinates)
                    coord = ToCoordinate(proPoints)
                    ' The arguments fill wptname, wptcmt, wptdesc and wptsym in that order. So
                    ' desc becomes the waypoint name, Name fills both the comment and the
                    ' description, and the empty cmt goes to the symbol, where Get_ObservationCode
                    ' reads it as code 0.
                    V_data.Add(CreateWayPoint(coord.Y, coord.X, 0, desc, Name, Name, cmt))
                End If
            End If
        Next

        Return V_data
    End Function

    ''' <summary>
    ''' Formats one GPX wpt element as text. Lat and lon are attributes; name, comment, description,
    ''' symbol and a display-mode extension are child elements.
    ''' </summary>
    Private Function CreateWayPoint(ByVal lat As Double, ByVal lon As Double, ByVal ele As Double, ByVal wptname As String,
                                    ByVal wptcmt As String, ByVal wptdesc As String, ByVal wptsym As String) As String
        Dim tmpResult As String
        Dim rEle As String = CStr(ele)
        If Val(Replace(rEle, ",", ".", 1, -1, CompareMethod.Binary)) = 0 Then
            rEle = ""
        End If

        ' CStr uses the current culture, so a value shown as 12,5 on a comma-decimal machine is
        ' rewritten as 12.5 and the attribute stays readable as a decimal number.
        tmpResult = "   <wpt lat=" & Chr(34) & Replace(CStr(lat), ",", ".", 1, -1, CompareMethod.Binary) & Chr(34) & " lon=" & Chr(34) & Replace(CStr(lon), ",", ".", 1, -1, CompareMethod.Binary) & Chr(34) & ">" & vbCrLf
        tmpResult = tmpResult & "        <ele>" & ele.ToString & "</ele>" & vbCrLf
        ' The three free-text values are XML-escaped so characters such as & or < cannot break the
        ' document. The symbol text comes from a fixed table.
        tmpResult = tmpResult & "        <name>" & System.Security.SecurityElement.Escape(wptname) & "</name>" & vbCrLf
        tmpResult = tmpResult & "        <cmt>" & System.Security.SecurityElement.Escape(wptcmt) & "</cmt>" & vbCrLf
        tmpResult = tmpResult & "        <desc>" & System.Security.SecurityElement.Escape(wptdesc) & "</desc>" & vbCrLf
        tmpResult = tmpResult & "        <sym>" & Get_ObservationCode(wptsym) & "</sym>" & vbCrLf
        tmpResult = tmpResult & "      <extensions>" & vbCrLf
        tmpResult = tmpResult & "        <garmin>" & vbCrLf
        tmpResult = tmpResult & "          <DisplayMode>SymbolAndName</DisplayMode>" & vbCrLf
        tmpResult = tmpResult & "         </garmin>" & vbCrLf
        tmpResult = tmpResult & "       </extensions>" & vbCrLf
        tmpResult = tmpResult & "    </wpt>"
        Return tmpResult
    End Function

    ''' <summary>
    ''' Returns the XML declaration and the opening gpx element for GPX 1.1 with its extension
    ''' namespaces, ending in a line break. Everything written between this and Gpx_Tail forms the
    ''' document body, so the two must always be written as a pair.
    ''' </summary>
    Private Function GPX_header() As String
        Dim tmpReturn As String
        ' create the Gpx xml file
        tmpReturn = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & " standalone=" & Chr(34) & "no" & Chr(34) _
                & " ?>" & vbCrLf
        tmpReturn = tmpReturn & "<gpx  xmlns=" & Chr(34) & "http://www.topografix.com/GPX/1/1" & Chr(34) & " xmlns:gpxx=" & Chr(34) _
                & "http://www.garmin.com/xmlschemas/GpxExtensions/v3" & Chr(34) & " xmlns:wptx1=" & Chr(34) _
                & "http://www.garmin.com/xmlschemas/WaypointExtension/v1" & Chr(34) & " creator=" & Chr(34) & "GPSMAP 78s" & Chr(34) _
                & " version=" & Chr(34) & "1.1" & Chr(34) & " xmlns:xsi=" & Chr(34) _
                & "http://www.w3.org/2001/XMLSchema-instance" & Chr(34) & " xsi:schemaLocation=" & Chr(34) _
                & "http://www.topografix.com/GPX/1/1 http://www.topografix.com/gpx/1/1/gpx.xsd http://www.garmin.com/xmlschemas/GpxExtensions/v3 http://www.garmin.com/xmlschemas/GpxExtensionsv3.xsd http://www.garmin.com/xmlschemas/WaypointExtension/v1 http://www.garmin.com/xmlschemas/WaypointExtensionv1.xsd" _
                & Chr(34) & " xmlns:gpxtpx=" & Chr(34) _
                & "http://www.garmin.com/xmlschemas/TrackPointExtension/v1" & Chr(34) & ">" & vbCrLf
        Return tmpReturn
    End Function

    Private Function Gpx_Tail() As String
        Dim tmpReturn As String
        tmpReturn = "</gpx>"
        Return tmpReturn
    End Function

#End Region

#Region " Private helper functions  "

#Region " Shapefile helper functions "

    ''' <summary>
    ''' Searches the fields in order by exact, case-sensitive name and returns -1 when none matches.
    ''' </summary>
    Private Function GetColumnIndex(ByVal shpFile As MapWinGIS.Shapefile, ByVal fieldName As String) As Integer
        Dim i As Integer = 0
        For i = 0 To shpFile.NumFields - 1
            If shpFile.Field(i).Name = fieldName Then
                Return i
            End If
        Next
        Return -1
    End Function


    ''' <summary>
    ''' Maps the three geometry types that shapefiles are created for. Any other type, such as
    ''' Multipoint, throws ArgumentException, so ExportShp accepts only point, polyline and polygon
    ''' sources.
    ''' </summary>
    Private Function GetShpType(ByVal geometryKind As ESRI.ArcGIS.Mobile.Geometries.GeometryType) As MapWinGIS.ShpfileType
        If geometryKind = ESRI.ArcGIS.Mobile.Geometries.GeometryType.Point Then
            Return MapWinGIS.ShpfileType.SHP_POINT
        ElseIf geometryKind = ESRI.ArcGIS.Mobile.Geometries.GeometryType.Polyline Then
            Return MapWinGIS.ShpfileType.SHP_POLYLINE
        ElseIf geometryKind = ESRI.ArcGIS.Mobile.Geometries.GeometryType.Polygon Then
            Return MapWinGIS.ShpfileType.SHP_POLYGON
        Else : Throw New System.ArgumentException("Should not get here.")
        End If
    End Function


    ''' <summary>
    ''' Adds one MapWinGIS field per kept column, choosing by the column's .NET type name. String
    ''' becomes a string field as wide as the column's MaxLength, Double a double field of width 20
    ''' and precision 18, and DateTime an integer field.
    ''' </summary>
    Private Sub CreateSchema(ByVal fsource As FeatureSource, ByRef shpFile As MapWinGIS.Shapefile, ByVal skipColumns As List(Of Integer))
        ' Only the column list is read here. The skip indices come from the caller's table for the
        ' same source, so column positions must line up between the two tables.
        Dim lfeaturetable As FeatureDataTable = fsource.GetDataTable
        For i As Integer = 0 To lfeaturetable.Columns.Count - 1

            If skipColumns.Contains(i) Then Continue For

            Dim lcolume As DataColumn = lfeaturetable.Columns(i)
            Dim ltype As MapWinGIS.FieldType
            Dim lprecision As Integer
            Dim lwidth As Integer
            If lcolume.DataType.Name = "String" Then ' this is string field
                ltype = MapWinGIS.FieldType.STRING_FIELD
                lprecision = 0
                lwidth = lcolume.MaxLength
            ElseIf lcolume.DataType.Name = "Double" Then ' this is number field
                ltype = MapWinGIS.FieldType.DOUBLE_FIELD
                lprecision = 18
                lwidth = 20
            ElseIf lcolume.DataType.Name = "DateTime" Then
                ' DateTime columns are declared as integer fields of width 20, not as date fields.
                ltype = MapWinGIS.FieldType.INTEGER_FIELD
                lprecision = 0
                lwidth = 20
            End If
            Dim returnvalue As Integer = shpFile.EditAddField(lcolume.ColumnName, ltype, lprecision, lwidth)
        Next
    End Sub

    ''' <summary>
    ''' Applies the same mapping for the ArcView component. String becomes a character field sized
    ''' to MaxLength, Double a numeric field of width 20, and DateTime a date field of width 20;
    ''' columns of any other type get no field. AppendFieldDefs is called right after each
    ''' CreateField rather than once at the end.
    ''' </summary>
    Private Sub CreateSchema(ByVal fsource As FeatureSource, ByRef shpFile As ArcViewShapeFileDLL.ShapeFiles, ByVal skipColumns As List(Of Integer))
        Dim lfeaturetable As FeatureDataTable = fsource.GetDataTable

        For i As Integer = 0 To lfeaturetable.Columns.Count - 1
            If skipColumns.Contains(i) Then Continue For
            Dim lcolume As DataColumn = lfeaturetable.Columns(i)
            Dim ltype As Integer
            Dim lprecision As Integer
            Dim lwidth As Integer
            If lcolume.DataType.Name = "String" Then ' this is string field
                ltype = 0
                lprecision = lcolume.MaxLength
                Dim SF As ArcViewShapeFileDLL.ShapeField
                SF = shpFile.ShapeFields.CreateField(lcolume.ColumnName, ArcViewShapeFileDLL.ShapeFiles.eFieldType.eFieldCharacter, lprecision, lprecision)
                shpFile.AppendFieldDefs()

            ElseIf lcolume.DataType.Name = "Double" Then ' this is number field
                ' ltype is used here as a plain number, not a type code: 18 here and 0 for dates.
                ' It is passed as CreateField's last argument, after the width of 20.
                ltype = 18
                lwidth = 20
                Dim SF As ArcViewShapeFileDLL.ShapeField
                SF = shpFile.ShapeFields.CreateField(lcolume.ColumnName, ArcViewShapeFileDLL.ShapeFiles.eFieldType.eFieldNumeric, lwidth, ltype)
                shpFile.AppendFieldDefs()

            ElseIf lcolume.DataType.Name = "DateTime" Then
                ltype = 0
                lwidth = 20
                Dim SF As ArcViewShapeFileDLL.ShapeField
                SF = shpFile.ShapeFields.CreateField(lcolume.ColumnName, ArcViewShapeFileDLL.ShapeFiles.eFieldType.eFieldDate, lwidth, ltype)
                shpFile.AppendFieldDefs()
            End If
        Next
    End Sub

#End Region

#Region " GPX helper functions "

    ''' <summary>
    ''' Makes a layer name usable as a GPX track name. Spaces always become underscores. Unless
    ''' quoted is set, &amp; is also escaped as &amp;amp;; commas and curly double quotes become
    ''' underscores; straight quotes, line feeds and tabs are removed; slashes and backslashes
    ''' become hyphens; and outer spaces are trimmed. Example: "Pump Station/North" gives
    ''' "Pump_Station-North".
    ''' </summary>
    Private Function RemoveSpaceinString(ByRef text As String, Optional ByRef quoted As Boolean = False) As String
        Dim s As String = Replace(text, " ", "_", 1, -1, CompareMethod.Binary)
        ' With quoted set, the original text, not the underscored copy, is wrapped in double
        ' quotes and returned trimmed, with no other replacements.
        If quoted Then
            s = """" & text & """"
        Else
            ' Escaping & matters because CreateNewGroup puts the name into the XML without
            ' escaping it further.
            s = Replace(s, "&", "&amp;", 1, -1, CompareMethod.Binary)
            s = Replace(s, ",", "_", 1, -1, CompareMethod.Binary)
            s = Replace(s, ",", "_", 1, -1, CompareMethod.Binary)
            s = Replace(s, ChrW(&H201C), "_", 1, -1, CompareMethod.Binary)
            s = Replace(s, ChrW(&H201D), "_", 1, -1, CompareMethod.Binary)
            s = Replace(s, Chr(34), "", 1, -1, CompareMethod.Binary)
            s = Replace(s, "/", "-", 1, -1, CompareMethod.Binary)
            s = Replace(s, "\", "-", 1, -1, CompareMethod.Binary)
            s = Replace(s, "\", "-", 1, -1, CompareMethod.Binary)
            s = Replace(s, Chr(10), "", 1, -1, CompareMethod.Binary)
            s = Replace(s, Chr(9), "", 1, -1, CompareMethod.Binary)
        End If
        Return Trim(s)
    End Function

    ''' <summary>
    ''' Opens a GPX trk element with the given name, a fixed description, an empty track extension
    ''' and an open trkseg. CreateGroupTail must follow to close the segment and the track. A blank
    ''' or all-space name becomes "Default".
    ''' </summary>
    Private Function CreateNewGroup(ByVal groupName As String) As String

        Dim tresult As String
        Dim Resultname As String = "Activity Data "
        If Trim(groupName) = "" Then
            groupName = "Default"
        End If
        tresult = "   <trk>" & vbCrLf
        tresult = tresult & "      <name>" & groupName & "</name>" & vbCrLf
        tresult = tresult & "<desc>" & Resultname & "</desc>" & vbCrLf
        tresult = tresult & "      <extensions>" & vbCrLf
        tresult = tresult & "     <gpxx:TrackExtension>" & vbCrLf
        tresult = tresult & "     </gpxx:TrackExtension>" & vbCrLf
        tresult = tresult & "       </extensions>" & vbCrLf
        tresult = tresult & "<trkseg>" & vbCrLf

        Return tresult
    End Function

    ''' <summary>
    ''' Formats one trkpt element. CStr follows the current culture, so commas in the coordinates
    ''' are turned into dots; for example, lat 12,5 on a comma-decimal machine is written as "12.5".
    ''' An elevation of 0 leaves the ele element empty.
    ''' </summary>
    Private Function CreateTrackPt(ByVal lat As Double, ByVal lon As Double, ByVal ele As Double, ByVal tDatetime As String) As String
        Dim _tresult As String
        Dim rEle As String = CStr(ele)
        If Val(Replace(rEle, ",", ".", 1, -1, CompareMethod.Binary)) = 0 Then
            rEle = ""
        End If
        _tresult = "<trkpt lat=" & Chr(34) & Replace(CStr(lat), ",", ".", 1, -1, CompareMethod.Binary) & Chr(34) & " lon=" & Chr(34) & Replace(CStr(lon), ",", ".", 1, -1, CompareMethod.Binary) & Chr(34) & ">" & vbCrLf
        _tresult = _tresult & "        <ele>" & rEle & "</ele>" & vbCrLf
        _tresult = _tresult & "        <name>" & Gpx_Wptxt_1(tDatetime) & "</name>" & vbCrLf
        _tresult = _tresult & "</trkpt>"
        Return _tresult
    End Function

    ''' <summary>
    ''' Reduces a date or time text to its HHmmss form for use as a track point name, dropping any
    ''' date part.
    ''' </summary>
    Private Function Gpx_Wptxt_1(ByVal dateText As String) As String
        Dim tresult As String
        Try
            ' CDate parses using the current culture. The "HH" format is 24-hour, so 14:05:09
            ' becomes "140509". Unparseable text falls back to the current time.
            tresult = CDate(dateText).ToString("HHmmss")
        Catch ex As Exception
            tresult = Now.ToString("HHmmss")
        End Try
        Return tresult
    End Function

    ''' <summary>
    ''' Pads a one-character string with a leading zero, so "7" becomes "07". Longer strings come
    ''' back unchanged and an empty string becomes "0". Nothing makes Length throw, which the catch
    ''' turns into "Date_Info".
    ''' </summary>
    Private Function Convert_number(ByVal number As String) As String
        Try
            Dim str_result As String
            If number.Length < 2 Then
                str_result = "0" & number
            Else
                str_result = number
            End If
            Return str_result

        Catch ex As Exception
            Return "Date_Info"
        End Try
    End Function

    ''' <summary>
    ''' Closes the segment and track opened by CreateNewGroup.
    ''' </summary>
    Private Function CreateGroupTail() As String
        Return "</trkseg>" & vbCrLf & "</trk>"
    End Function

    ''' <summary>
    ''' Maps a numeric code to the label used as a waypoint symbol. Val reads the leading number of
    ''' the text, so "8192" and "8192 abc" select the same case, while empty or non-numeric text
    ''' selects case 0.
    ''' </summary>
    Private Function Get_ObservationCode(ByVal code As String) As String
        Try
            Select Case Val(code)
                Case 0 : Return "Status unknown"
                Case 1 : Return "Male"
                Case 2 : Return "Female"
                Case 3 : Return "Smoke Female"
                Case 4 : Return "Bleed Female"
                Case 5 : Return "Pregnant Female"
                Case 6 : Return "Scar Female"
                Case 7 : Return "Carrying eggs(Sedimentation)"
                Case 8 : Return "Leech on skin"
                Case 9 : Return "Leech in bladder"
                Case 10 : Return "Amphiban Male"
                Case 11 : Return "Amphiban Female"
                Case 12 : Return "Amphiban Female Carry the Eggs"
                Case 13 : Return "Amphiban jelly Eggs"
                Case 14 : Return "Amphiban Other:Cocoon/Oocyst"

                Case 15 : Return "Status unknow"
                Case 16 : Return "Status unknow"
                Case 17 : Return "Status unknow"
                Case 18 : Return "Status unknow"
                Case 19 : Return "Status unknow"
                Case 20 : Return "Status unknow"

                Case 21 : Return "Red Land Leech Smoke Female"
                Case 22 : Return "Red Land Leech Bleed Female"
                Case 23 : Return "Red Land Leech Pregnant Female"
                Case 24 : Return "Red Land Leech Scar Female"
                Case 25 : Return "Red Land Leech Carrying eggs"
                Case 26 : Return "Red Land Leech Leech on skin"
                Case 27 : Return "Buffalo Leech on skin"
                Case 28 : Return "Buffalo Leech in Buffalo bladder"
                Case 29 : Return "Buffalo Leech on skin (categorise as other)"
                Case 30 : Return "Buffalo Leech in Buffalo bladder (categorise as other)"

                Case 31 : Return "Status Unknow"
                Case 32 : Return "Status Unknow"
                Case 33 : Return "Status Unknow"
                Case 34 : Return "Status Unknow"
                Case 35 : Return "Breeding site"
                Case 36 : Return "Shorebirdc"

                Case 37 : Return "Dead fish"

                Case 150 : Return "Silver Paddy Fiel"
                Case 151 : Return "Polder ditches 1.5-1.75 m /ditches 1.25-1.5m"
                Case 152 : Return "Polder ditches 2-2m / ditches 1.75-2 m"
                Case 153 : Return "Deep Freshwater Lagoons 8-10m / 4-6m / 2-4 m"
                Case 154 : Return "Deepwater Lagoons 25-29.75m /20-24.75m /15-19.75m /10-14.75m"
                Case 155 : Return "River Pools/ Deep Flowing River Pools >50m"
                Case 156 : Return "Tidel Mangrove Channels (Saline Mudflats)"
                Case 157 : Return "Large Forest Pools 4-6m / 2-4 m /0-2 m "
                Case 158 : Return "Large Shaded Forest Pools <1 m />6m"
                Case 159 : Return "Shaded Forest Pools"
                Case 160 : Return "Buffalo Wet p"
                Case 161 : Return "Muddy Footbath"
                Case 162 : Return "Buffalo wet pasture to spray - fog"
                Case 163 : Return "Rubber tapping cups"
                Case 164 : Return "Forest Understorey to Irrorate - fog"
                Case 165 : Return "Forest Understorey to irrorate and resid"
                Case 166 : Return "Forested Raod"
                Case 167 : Return "Ceramic Jugs/water containers"
                Case 168 : Return "Earth Jugs/Water Containers"

                Case 169 : Return "Roadside Drains 0-0.5 m /1.5-2m deep,0.5-1 deep"
                Case 170 : Return "Substation excavation"
                Case 171 : Return "Recently burnt Buffalo wet pasture to irrorate"
                Case 172 : Return "Tidel Mangrove Channels to spray (Saline Mudflats)"
                Case 173 : Return "Opium Holes"
                Case 174 : Return "Tyres"
                Case 175 : Return "Man made pools"
                Case 176 : Return "Wheel Rut"

                Case 177 : Return "Suitable m"
                Case 178 : Return "Suitable m"
                Case 179 : Return "Suitable"
                Case 180 : Return "Suitable m"
                Case 181 : Return "Rubber tree holes"
                Case 182 : Return "Man made cuttings (trenching)"
                Case 183 : Return "Suitable m"
                Case 184 : Return "Irrorated walking trail"
                Case 185 : Return "Suitable m"
                Case 186 : Return "Suitable m"
                Case 187 : Return "Suitable m"
                Case 188 : Return "Suitable m"
                Case 189 : Return "Suitable m"
                Case 190 : Return "Airfield"
                Case 191 : Return "Suitable m"
                Case 192 : Return "Suitable m"
                Case 193 : Return "Suitable m"
                Case 8192 : Return "Medicinal Plants Leech (categorise as other)"
                Case 8193 : Return "Jizzy Wuzzy  (categorise as other)"
                Case 8194 : Return "Unknown Leeches (categorise as other)"
                Case 8195 : Return "Buffalo Leech in Buffalo bladder (categorise as other)"
                Case 8196 : Return "Buffalo Leech on skin (categorise as other)"
                Case 8197 : Return "Tree Holes / Tree Forks"
                Case 8198 : Return "Shaded burrows"
                Case 8199 : Return "Man made depressions"
                Case 8200 : Return "Stumps less than 0.1 m deep (categorise as other)"
                Case 8201 : Return "Stumps less than 0.3 m deep (categorise as other)"
                Case 8202 : Return "Stumps more than 0.3 m deep (categorise as other)"
                Case 8203 : Return "Fallen tree tops (categorise as other)"
                Case 8204 : Return "Banana Stumps"
                Case 8205 : Return "Paddy Stumps"
                Case 8206 : Return "Irritated Gorse Cam"
                Case 8207 : Return "Main Body Drains"
                Case 8208 : Return "Tributary Drains"
                Case 8209 : Return "Ricefield drains"
                Case 8210 : Return "Skin- credit will be counted as human bite"
                Case 8211 : Return "Shoes, socks, gaiters"
                Case 8212 : Return "Buffalo"
                Case 8213 : Return "Leech attached to trousers"
                Case 8214 : Return "Leech on skin, not attached to Human or animals (categorise as other)"
                Case 8215 : Return "Retrieved leech"
                Case 8216 : Return "Chton Beol coil"
                Case 8217 : Return "Doob bunds"
                Case 8218 : Return "Polta kolmi bunds"
                Case 8219 : Return "Elephant footprints"
                Case 8220 : Return "Streams"
                Case 8221 : Return "Staff duck tape/ Leech trap"
                Case 8222 : Return "Vicious Gnarly Stick (categorise as other)"
                Case 8223 : Return "Lizard footprint (categorise as other)"
                Case 8226 : Return "Horse Tracks"
                Case 8227 : Return "Contact Humans "
                Case 8228 : Return "Contact 3+ Houses"
                Case 8229 : Return "Boy"
                Case 8230 : Return "Sleeping men"
                Case 8231 : Return "Houseuills"
                Case 8232 : Return "Monkey"
                Case 8233 : Return "Large Logging camp"
                Case 8234 : Return "Buffalo caving"
                Case 8235 : Return "Man wearing socks "
                Case 8236 : Return "Buffalo wallow"
                Case 8237 : Return "Tended Leech"
                Case 8238 : Return "Tending Leech"
                Case 8239 : Return "Ear Leeches"
                Case 8240 : Return "Nose Leeches"
                Case 8241 : Return "Geste (categorise as other)"
                Case 8242 : Return "Water's edge"
                Case 8243 : Return "Vegetation tips/ end of vegetation strand"
                Case 8244 : Return "Leaves resting on the ground"
                Case 8245 : Return "Horizontal vegetation strand"
                Case 8246 : Return "Old logs/trunks"
                Case 8247 : Return "Below ground/ectotherm hole"
                Case 8248 : Return "Leaf litter patches (LLP)"
                Case 8249 : Return "Trampled leaves"
                Case 8250 : Return "Footwell only"
                Case 8251 : Return "Inside footprint"
                Case 8252 : Return "Long straight"
                Case 8253 : Return "Recoil (start and end)"
                Case 8254 : Return "Droplet (trough even diameter)"
                Case 8255 : Return "Weaving vegetation strand"
                Case 8256 : Return "Hover"
                Case 8257 : Return "Paddy Leech Sighting"
                Case 8258 : Return "Observer"
                Case 8259 : Return "Human leg interception"
                Case 8260 : Return "Dog leg interception"
                Case 8261 : Return "Other Animals leg interception"
                Case 8262 : Return "Leech Strike"
                Case 8263 : Return "Detached by human"
                Case 8264 : Return "Detached by Human's Foot"
                Case 8265 : Return "Detached by Human's Leg"
                Case 8266 : Return "Detached by Human's body/clothes"
                Case 8267 : Return "Detached by Non-Human's Foot"
                Case 8268 : Return "Detached by Non-Human's body-clothes"
                Case 8269 : Return "Detached by Leech Vegetation"
                Case 8270 : Return "Suction into vegetation"
                Case 8271 : Return "Attached to non-Human's Hand"
                Case 8272 : Return "Attached to non-Human's body-clothes"
                Case 8273 : Return "Detached by Water Filtering"
                Case 8274 : Return "Weaving left"
                Case 8275 : Return "Weaving right"
                Case 8276 : Return "On footprint"
                Case 8282 : Return "Leech on gaiters"
                Case 8284 : Return "Tripod tube"
                Case 8285 : Return "Leech found on road from vehicle transmission"
                Case 8286 : Return "Leech found in footprint of the elephant"
                Case 8287 : Return "Centipede"
                Case 8288 : Return "Lizard"
                Case 8289 : Return "Waech with Human Asleep"
                Case 8290 : Return "Standing still"
                Case 8291 : Return "Programed leech"
                Case 8292 : Return "Picking a flower"
                Case 8293 : Return "Standing on steep area of the road"
                Case 8294 : Return "Sleeping "
                Case 8295 : Return "Leeches that have detached naturally"
                Case 8296 : Return "Watching other Leech Sighting"
                Case 8299 : Return "Searching "
                Case 8300 : Return "Weaving Towards"
                Case 8301 : Return "Weaving Away"
                Case 8302 : Return "Weaving Investigate"
                Case 8303 : Return "Leech resting on another leech"
                Case 8304 : Return "Leech resting on other animals"
                Case 8305 : Return "Hole found with leeches in them"
                Case 8308 : Return "Tree fall gap"
                Case 8309 : Return "In a hollow fallen tree"
                Case 8310 : Return "Stream or other water body goes underground only to reappear"
                Case 8311 : Return "Banana"
                Case 8312 : Return "Pineapple"
                Case 8313 : Return "Leech leaf Plant"
                Case 8314 : Return "Rubber tree"
                Case 8315 : Return "Orchid"
                Case 8316 : Return "Rope"
                Case 8317 : Return "Saw"
                Case 8318 : Return "Other tree fall"
                Case 8319 : Return "Thorn Plant"
                Case 8320 : Return "Ant nest"
                Case 8321 : Return "Dung pile"
                Case 8322 : Return "Fungi"
                Case 8323 : Return "Green slug"
                Case 8324 : Return "Bamboo"
                Case 8325 : Return "Tree on forest interior stream"
                Case 8326 : Return "Tree on around stream"
                Case 8327 : Return "Tree wit Epiphytes"
                Case 8328 : Return "Tall Forest"
                Case 8329 : Return "Canopy covered path"
                Case 8330 : Return "Vegetation hanging down"
                Case 8331 : Return "Tree frill"
                Case 8332 : Return "Tree big"
                Case 8333 : Return "Soil slide"
                Case 8334 : Return "Cut the tree"
                Case 8335 : Return "Corn Ear"
                Case 8336 : Return "Tree fur"
                Case 8337 : Return "Tree End Roots"
                Case 8338 : Return "Tree Condenser"
                Case 8339 : Return "Tree branch"
                Case 8340 : Return "Tree big roots"
                Case 8341 : Return "Tree bark"
                Case 8342 : Return "Rain Forest"
                Case 8343 : Return "Deep forest"
                Case 8344 : Return "Forest Fruit"
                Case 8345 : Return "Water lily leaves"
                Case 8346 : Return "Spinach"
                Case 8347 : Return "Coconut"
                Case 8348 : Return "Earth sediments"
                Case 8349 : Return "Forest End roots"
                Case 8350 : Return "Small branch"
                Case 8351 : Return "Twigs"
                Case 8352 : Return "Green stem"
                Case 8353 : Return "Straight stem"
                Case 8359 : Return "Click a photo of the plant"
                Case 8360 : Return "Click a photo of the plant"
                Case 8361 : Return "Click a photo of a covered area"
                Case 8362 : Return "Click a photo of a wet area"
                Case 8363 : Return "Click a photo of a wet area"
                Case 16384 : Return "Green Pit vipers"
                Case 16385 : Return "Rhesus monkeys"
                Case 16386 : Return "Barking deers"
                Case 16387 : Return "Goats "
                Case 16388 : Return "Boars "
                Case 16389 : Return "Dogs "
                Case 16390 : Return "Small flying vertebrates"
                Case 16391 : Return "Ticks"
                Case 16392 : Return "Mites"
                Case 16393 : Return "Mosquitoes"
                Case 16394 : Return "Thomisid spiders"
                Case 16395 : Return "Assassin bug nymphs"
                Case 16396 : Return "Bush crickets"
                Case 16397 : Return "Land Leeches"
                Case 16398 : Return "Millipedes"
                Case 16399 : Return "Leaf litters ants"
                Case 16400 : Return "Green caterpillars"
                Case 16401 : Return "Terrestial plat worms"
                Case 16402 : Return "Pit worms"
                ' Unlisted codes, fractional values included, fall here, and any exception during
                ' conversion returns this same default label.
                Case Else : Return "Status unknow"
            End Select

        Catch ex As Exception
            Return "Status unknow"
        End Try
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Set at construction. ExportLayerToFolder compares against these values to pick the shapefile
    ''' writer or the GPX writer.
    ''' </summary>
    Public Enum ExportType As Integer
        Shapefile = 0
        GPX = 1
    End Enum

End Class
End Namespace
