' Imports geometry from a file database into the feature sources of MobileCache1.
' ImportGeometryLayer first reads a metadata table to get the geometry type and spatial reference,
' and checks that reference against the cache. It then reads the geometry rows and branches on the
' type. Point rows are gathered into one list and saved once by SavePointFeatures. Polyline and
' polygon rows are saved one at a time by SavePolylineFeature or SavePolygonFeature. The
' LoadProgress bar is shared state: it is shown, filled row by row and reset while the import
' runs.
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.Geometries
Imports Support

Namespace NORMENIA
    Partial Public Class Frm_NORMENIA
        Inherits Form

#Region "Load FDB"

        ''' <summary>
        ''' Returns True only when the geometry type is recognised and every row has been processed.
        ''' It returns False when either query yields no table, the spatial reference is empty or
        ''' differs, the type is unknown, or an exception is caught.
        ''' </summary>
        Private Function ImportGeometryLayer(ByVal PathOfFDB As String) As Boolean

            ' The first query reads metadata through QueryDataTable. A Nothing table means that
            ' query failed, so no later step runs.
            Dim SqlQuery As String = ResourceStrings.GetString(42886)
            Dim ListTable As DataTable = QueryDataTable(SqlQuery, PathOfFDB)

            If ListTable Is Nothing Then
                Return False
            End If

            Dim Value_NameFDB As String = ""
            Dim Type_Of_Geometry As String = ResourceStrings.GetString(42468)
            Dim Spatial_Reference_Of_Route As String = ""

            ' Each row overwrites both values, so the last row wins. With zero rows the type keeps
            ' its default and the spatial reference stays empty, which makes the method return
            ' False further down.
            For Each Row As DataRow In ListTable.Rows

                Type_Of_Geometry = CType(Row(ResourceStrings.GetString(43072)), String)
                Spatial_Reference_Of_Route = CType(Row(ResourceStrings.GetString(43099)), String)

            Next

            '=================================================================================================
            'Check Spatial_Reference
            '=================================================================================================
            Dim Factory_Code_Of_SpatialRef As Integer = Me.MobileCache1.SpatialReference.FactoryCode

            ' A factory code of 0 gets a fallback. If the coordinate system name, upper-cased,
            ' contains the resource text, the code is treated as 2953.
            If Factory_Code_Of_SpatialRef = 0 Then
                If Me.MobileCache1.SpatialReference.CoordinateSystemName.ToUpper.Contains(ResourceStrings.GetString(41672)) = True Then
                    Factory_Code_Of_SpatialRef = 2953
                End If
            End If

            ' The layer's value is text and is converted to a number for this comparison. An
            ' empty value returns False before the comparison.
            If Spatial_Reference_Of_Route = "" Then
                Return False
            End If

            ' A mismatch is accepted when the cache code is 2953, and the import goes on. Any
            ' other mismatch shows both codes to the user and returns False before the cache is
            ' touched.
            If Factory_Code_Of_SpatialRef <> Spatial_Reference_Of_Route Then
                If Factory_Code_Of_SpatialRef = 2953 Then
                Else
                    Dim msg As String = ResourceStrings.GetString(74984) & Factory_Code_Of_SpatialRef & ResourceStrings.GetString(75035) _
                        & Spatial_Reference_Of_Route & ResourceStrings.GetString(17622) & ResourceStrings.GetString(22007)

                    msg = msg & ResourceStrings.GetString(75132)

                    Dim a_msgbox As MsgBoxResult = MsgBox(msg, vbInformation, SettingsModule.Settings.NORMENIA_Version)

                    Return False
                End If
            End If

            '=========================================================================================================================

            SqlQuery = ResourceStrings.GetString(43114)
            ' The second query fetches the geometry rows themselves. Each row carries its shape as
            ' a byte array in one column.
            ListTable = QueryDataTable(SqlQuery, PathOfFDB)

            If ListTable Is Nothing Then
                Return False
            End If

            Type_Of_Geometry = Type_Of_Geometry.ToUpper()
            Dim ListOfBulkPoint As New List(Of Coordinate)

            ' The bar's maximum is set to the row count. Every branch guards its increment, so
            ' Value never goes past Maximum. The Finally block hides the bar and resets it on
            ' every way out.
            LoadProgress.Visible = True
            LoadProgress.Maximum = ListTable.Rows.Count
            LoadProgress.Value = 0

            Try

                ' The upper-cased type picks the branch. Two different labels both lead to the
                ' polyline handling.
                Select Case Type_Of_Geometry

                    Case ResourceStrings.GetString(43159)

                        Dim Value_NazmFdb_For_Values As String = ""

                        ' Points are only collected inside this loop. One SavePointFeatures call
                        ' after the loop writes them all, so a failure partway through saves no
                        ' points.
                        For Each Row As DataRow In ListTable.Rows

                            '================================================================================================
                            'Create Layer_Route
                            '================================================================================================
                            Dim ValueOfRow As Byte() = CType(Row(ResourceStrings.GetString(43170)), Byte())

                            Dim Point_For_Point_Map As New ESRI.ArcGIS.Mobile.Geometries.Point
                            ' Decodes the Esri shape bytes of this row into a point.
                            Point_For_Point_Map.ImportFromEsriShape(ValueOfRow)

                            Dim Coord_x As Double = Point_For_Point_Map.Coordinate.X
                            Dim Coord_y As Double = Point_For_Point_Map.Coordinate.Y

                            Dim WayPoint_For_Map As New Coordinate
                            WayPoint_For_Map.X = Point_For_Point_Map.Coordinate.X
                            WayPoint_For_Map.Y = Point_For_Point_Map.Coordinate.X


                            ' The name is taken from the first row where it is not null. Later
                            ' rows never overwrite it. The line and polygon branches differ: they
                            ' update it on every row.
                            If Value_NameFDB = "" Then
                                If IsDBNull(Row(ResourceStrings.GetString(17861))) = False Then
                                    Value_NameFDB = Row(ResourceStrings.GetString(17861))
                                End If
                            End If

                            ListOfBulkPoint.Add(New Coordinate(Coord_x, Coord_y))

                            ' Errors raised while reading the description or adding the buffer
                            ' feature are swallowed. A bad row therefore does not stop the point
                            ' import.
                            Try
                                '================================================================================================
                                'Check Description
                                '================================================================================================
                                If SettingsModule.Settings.BigWaypoint = True Then
                                    ' The description column is optional. When it is missing or
                                    ' null, the value from an earlier row carries over, and only
                                    ' the final value reaches SavePointFeatures.
                                    If (ListTable.Columns.IndexOf(ResourceStrings.GetString(43195)) > -1) Then
                                        If IsDBNull(Row(ResourceStrings.GetString(43195))) = False Then
                                            Value_NazmFdb_For_Values = Row(ResourceStrings.GetString(43195))
                                        End If
                                    End If

                                    AddBufferFeature(New Coordinate(Coord_x, Coord_y), Value_NazmFdb_For_Values)
                                End If
                            Catch ex As Exception

                            End Try

                            If Me.LoadProgress.Value < Me.LoadProgress.Maximum Then
                                Me.LoadProgress.Value += 1
                            End If

                        Next

                        ' Every collected coordinate gets the same name. Every one also gets
                        ' whichever description was read last.
                        SavePointFeatures(ListOfBulkPoint, Value_NameFDB, Value_NazmFdb_For_Values)

                    Case ResourceStrings.GetString(43206), ResourceStrings.GetString(43215)

                        ' Each polyline row is written straight away through its own
                        ' SavePolylineFeature call.
                        For Each Row As DataRow In ListTable.Rows

                            '================================================================================================
                            'Create Layer_Route
                            '================================================================================================
                            Dim ValueOfRow As Byte() = CType(Row(ResourceStrings.GetString(43170)), Byte())

                            Dim MapGeometry As New Polyline
                            MapGeometry.ImportFromEsriShape(ValueOfRow)

                            Dim Polyline_For_Map As New Polyline
                            For i As Integer = 0 To MapGeometry.PartCount - 1

                                For Each Coord As Coordinate In MapGeometry.Parts(i)
                                    Polyline_For_Map.AddCoordinate(Coord)
                                Next
                            Next

                            ' If the name column is null, the previous row's name is kept. If the
                            ' lookup throws, the error is ignored and the previous name is kept
                            ' too.
                            Try
                                If IsDBNull(Row(ResourceStrings.GetString(17861))) = False Then
                                    Value_NameFDB = Row(ResourceStrings.GetString(17861))
                                End If
                            Catch ex As Exception

                            End Try

                            Polyline_For_Map.ImportFromEsriShape(ValueOfRow)
                            ' The raw bytes are passed on, and SavePolylineFeature decodes them
                            ' itself. Its own Try means a row that fails to save does not reach
                            ' the outer Catch.
                            SavePolylineFeature(ValueOfRow, Value_NameFDB)

                            If Me.LoadProgress.Value < Me.LoadProgress.Maximum Then
                                Me.LoadProgress.Value += 1
                            End If

                        Next


                    ' Polygon rows are handled like polylines: one save per row, with the same
                    ' rule for carrying the name forward.
                    Case ResourceStrings.GetString(43232)


                        For Each Row As DataRow In ListTable.Rows

                            '================================================================================================
                            'Create Layer_Route
                            '================================================================================================
                            Dim ValueOfRow As Byte() = CType(Row(ResourceStrings.GetString(43170)), Byte())

                            Try
                                If IsDBNull(Row(ResourceStrings.GetString(17861))) = False Then
                                    Value_NameFDB = Row(ResourceStrings.GetString(17861))
                                End If
                            Catch ex As Exception

                            End Try

                            Dim MapPolygon As New Polygon
                            MapPolygon.ImportFromEsriShape(ValueOfRow)

                            ' SavePolygonFeature has no Try of its own. A failure here goes to the
                            ' outer Catch and ends the import, but polygons saved on earlier rows
                            ' stay in the cache.
                            SavePolygonFeature(ValueOfRow, Value_NameFDB)

                            If Me.LoadProgress.Value < Me.LoadProgress.Maximum Then
                                Me.LoadProgress.Value += 1
                            End If

                        Next

                    ' For an unknown type, the language setting picks which message text to show.
                    ' Exit Function then returns the default False, and the Finally block still
                    ' resets the progress bar.
                    Case Else
                        If SettingsModule.Settings.UseFrench = True Then
                            MsgBox(ResourceStrings.GetString(75179), vbInformation, SettingsModule.Settings.NORMENIA_Version)
                        Else

                            Dim a_msgbox As MsgBoxResult = MsgBox(ResourceStrings.GetString(75262), vbInformation, SettingsModule.Settings.NORMENIA_Version)

                        End If
                        Exit Function

                End Select

                ' This line is reached only after one of the three known branches has run through
                ' all its rows.
                Return True

            Catch ex As Exception
                ' Any exception not caught inside a branch is shown to the user and gives False.
                ' For the point branch this means nothing was saved, because the single save call
                ' comes after the loop.
                Dim a_msgbox As MsgBoxResult = MsgBox(ex.Message, vbInformation, SettingsModule.Settings.NORMENIA_Version)

                Return False
            Finally
                ' This runs on every exit, including Exit Function and the Return statements
                ' inside the Try.
                LoadProgress.Visible = False
                LoadProgress.Value = 0

            End Try


        End Function

        'Load FDB
#End Region

#Region "Add_WayPoint to Project"

        ''' <summary>
        ''' Writes one feature row per coordinate into the point feature source. Rows are added
        ''' first, then geometry and attributes are set. The name and description columns are filled
        ''' only if the feature source has them. A single SaveInFeatureSource call commits every
        ''' row, and an empty list adds nothing.
        ''' </summary>
        Private Sub SavePointFeatures(ByVal ListOfBulkPoint As List(Of Coordinate), ByVal LayerName_FromFDB As String, ByVal Value_NazmFdb_For_Values As String)

            Dim FeatureDataTable1 As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataTable = _
                Me.MobileCache1.FeatureSources(ResourceStrings.GetString(18472)).GetDataTable

            For Each coord As Coordinate In ListOfBulkPoint

                Dim Row_of_FDT1 As FeatureDataRow = FeatureDataTable1.NewRow
                ' The row joins the table before its geometry and attributes are set. Those values
                ' are assigned afterwards, while it is already in Rows.
                FeatureDataTable1.Rows.Add(Row_of_FDT1)

                Dim MapGeometry_Point As New ESRI.ArcGIS.Mobile.Geometries.Point(coord)
                Row_of_FDT1.Geometry = MapGeometry_Point

                If FeatureDataTable1.FeatureSource.Columns.IndexOf(ResourceStrings.GetString(42718)) > -1 Then
                    Row_of_FDT1(ResourceStrings.GetString(42718)) = LayerName_FromFDB

                End If

                If FeatureDataTable1.FeatureSource.Columns.IndexOf(ResourceStrings.GetString(17876)) > -1 Then
                    Row_of_FDT1(ResourceStrings.GetString(17876)) = Value_NazmFdb_For_Values
                End If

            Next

            ' The returned count is stored in a local that nothing reads, so the caller has no way
            ' to learn how many rows were written.
            Dim a_nb As Integer = FeatureDataTable1.SaveInFeatureSource

        End Sub

        ''' <summary>
        ''' Adds one polygon row per call, built from the shape bytes, and saves at once. Exceptions
        ''' are not caught here, so they go back to ImportGeometryLayer.
        ''' </summary>
        Private Sub SavePolygonFeature(ByVal ValueOfRow As Byte(), ByVal LayerName_FromFDB As String)

            Dim FeatureDataTable1 As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataTable = _
            Me.MobileCache1.FeatureSources(ResourceStrings.GetString(40082)).GetDataTable


            '----------------------------------------------------------------------------------------------------------
            'Create a row
            Dim Row_of_FDT1 As FeatureDataRow = FeatureDataTable1.NewRow
            FeatureDataTable1.Rows.Add(Row_of_FDT1)

            Dim MapGeometry_Polygon As New ESRI.ArcGIS.Mobile.Geometries.Polygon

            ' Decoding happens after the row is added, so a decode failure leaves the new row in
            ' the table without saving it.
            MapGeometry_Polygon.ImportFromEsriShape(ValueOfRow)

            If FeatureDataTable1.FeatureSource.Columns.IndexOf(ResourceStrings.GetString(42718)) > -1 Then
                Row_of_FDT1(ResourceStrings.GetString(42718)) = LayerName_FromFDB
            End If
            Row_of_FDT1.Geometry = MapGeometry_Polygon

            Dim a_nb As Integer = FeatureDataTable1.SaveInFeatureSource

        End Sub

        'Add_Line
        Private Sub SavePolylineFeature(ByVal ValueOfRow As Byte(), ByVal LayerName_FromFDB As String)

            ' Adds and saves one polyline row per call. This differs from the polygon save: every
            ' exception is swallowed, so the caller goes on and can still return True.
            Dim FeatureDataTable1 As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataTable = _
                Me.MobileCache1.FeatureSources(ResourceStrings.GetString(19230)).GetDataTable()

            '----------------------------------------------------------------------------------------------------------
            'Create a row
            Dim Row_of_FDT1 As FeatureDataRow = FeatureDataTable1.NewRow

            Try
                FeatureDataTable1.Rows.Add(Row_of_FDT1)

                Dim MapGeometry_Line As New ESRI.ArcGIS.Mobile.Geometries.Polyline


                MapGeometry_Line.ImportFromEsriShape(ValueOfRow)
                Row_of_FDT1.Geometry = MapGeometry_Line

                If FeatureDataTable1.FeatureSource.Columns.IndexOf(ResourceStrings.GetString(42718)) > -1 Then
                    Row_of_FDT1(ResourceStrings.GetString(42718)) = LayerName_FromFDB
                End If

                Dim a_nb As Integer = FeatureDataTable1.SaveInFeatureSource
                ' Once the row is written to the feature source, AcceptChanges marks the in-memory
                ' table as unchanged.
                FeatureDataTable1.AcceptChanges()

            Catch ex As Exception

            Finally
                ' After each row, success or failure, the locals are cleared and a full garbage
                ' collection is forced. This runs once per polyline, so it repeats for every line
                ' imported.
                FeatureDataTable1 = Nothing
                Row_of_FDT1 = Nothing
                System.GC.Collect()
            End Try

        End Sub

#End Region

    End Class


End Namespace
