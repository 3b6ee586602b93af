' Lets the user click vertices on the map and shows the area they enclose in hectares. Each mouse
' press appends its coordinate to a shared collection and repaints. The paint handler puts a
' marker image at the first vertex, closes a copy of the vertices into a polygon, and prints its
' area near the lower-left corner. It then draws the outline. A double-click clears the vertices
' and ends the measurement, and the map handlers stay attached only while the action is active.
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.WinForms

Namespace NORMENIA
Public Class MeasureAreaMapAction
    Inherits MapAction

    Private _aoiPolygon As Geometries.Polygon
    Private _coordinates As New CoordinateCollection
    Private _currentCoordinate As Coordinate
    Private _solidBrush As New SolidBrush(Color.Red)
    Private _pen As New Pen(Color.Red)
    Private _Wp_GPSSymbolHeight As Single = Support.SettingsModule.Settings.CaractereAff
    Private _stringDrawFont As New Font("Arial", _Wp_GPSSymbolHeight, FontStyle.Bold)
    Private _xOffset As Single = 30
    Private _yoffset As Single = 100
    Private _solidBrushtr As New SolidBrush(Color.Transparent)

    Protected Overrides Sub OnMapMouseDown(ByVal e As ESRI.ArcGIS.Mobile.MapMouseEventArgs)
        Dim g As Boolean = Map.Focus
        ' Presses without a map coordinate are ignored, so no null vertex enters the collection.
        If e.MapCoordinate Is Nothing Then Exit Sub
        ActionInProgress = True
        _coordinates.Add(e.MapCoordinate)
        Try

            Map.Invalidate()
        Catch ex As Exception

        End Try


    End Sub

    Protected Overrides Sub OnMapMouseUp(e As ESRI.ArcGIS.Mobile.MapMouseEventArgs)
        MyBase.OnMapMouseUp(e)
    End Sub


    Private Sub _map_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnMapKeyDown(e)
        If e.KeyValue <> Keys.C AndAlso e.KeyValue <> Keys.F AndAlso e.KeyValue <> Keys.I AndAlso e.KeyValue <> Keys.K AndAlso e.KeyValue <> Keys.L AndAlso e.KeyValue <> Keys.M Then Exit Sub
        Try
            Map.Invalidate()
        Catch ex As Exception

        End Try

    End Sub
    Private Sub map_keyup(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue <> Keys.C AndAlso e.KeyValue <> Keys.F AndAlso e.KeyValue <> Keys.I AndAlso e.KeyValue <> Keys.K AndAlso e.KeyValue <> Keys.L AndAlso e.KeyValue <> Keys.M Then Exit Sub
    End Sub

    Private Sub _map_MapMouseDoubleClick(sender As Object, e As MapMouseEventArgs)
        ' Emptying the vertices makes the next paint draw nothing, which wipes the overlay.
        _coordinates.Clear()
        Try
            Map.Invalidate()
        Catch ex As Exception

        End Try

        ActionInProgress = False

        Try
            Map.Invalidate()
        Catch ex As Exception

        End Try

    End Sub


    Private Sub _map_MapPaint(sender As Object, e As ESRI.ArcGIS.Mobile.WinForms.MapPaintEventArgs)

        If _coordinates Is Nothing OrElse _coordinates.Count = 0 Then Exit Sub

        ' The offset works with the half-scale drawing below: a quarter of the image width is half
        ' its drawn width, which roughly centres the marker horizontally on the first vertex.
        Dim PosMap As System.Drawing.Point = e.MapSurface.Map.ToClient(_coordinates.Item(0))
        PosMap.Offset(CInt(-Support.Resources2.Wp_GPS.Width / 4 - 3), CInt(-Support.Resources2.Wp_GPS.Height / 2 - 5))

        e.Graphics.TranslateTransform(PosMap.X, PosMap.Y)
        e.Graphics.ScaleTransform(0.5, 0.5)
        e.Graphics.DrawImage(Support.Resources2.Wp_GPS, New System.Drawing.Point(0, 0))
        ' Reset so the text and outline drawn next are not shifted or scaled.
        e.Graphics.ResetTransform()


        ' The closing vertex goes into a clone, because adding it to the stored collection would
        ' append another copy on every repaint; clicks A, B, C become A, B, C, A here.
        Dim myCoordinates As CoordinateCollection = _coordinates.Clone
        myCoordinates.Add(myCoordinates.Item(0))
        Dim polygon As New Geometries.Polygon(myCoordinates)
        ' For a metre-based map, 12345 square metres become 1.2345 ha, which rounds to 1.2 ha.
        Dim area As Double = SpatialReferences.Unit.FromSquareUnitToSquareUnit(polygon.Area, Me.Map.SpatialReference.Unit, ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Hectare)
        Dim toleranza As Integer = 1
        If toleranza < 0 Then toleranza = 0
        area = Math.Round(area, toleranza)
        Dim MrText As String = area.ToString + " ha"
        With e.Graphics
            ' The white box is sized by MeasureString at the same point as the text: 30 px from
            ' the left and 150 px above the bottom.
            .FillRectangle(Brushes.White, New RectangleF(New PointF(_xOffset, Map.Height - _yoffset - 50), .MeasureString(MrText, _stringDrawFont)))
            .DrawString(MrText, _stringDrawFont, _solidBrush, _xOffset, Map.Height - _yoffset - 50)
        End With

        e.MapSurface.DrawPolyline(_pen, myCoordinates)

    End Sub


    ''' <summary>
    ''' While inactive, the action neither draws nor reacts to keys or double-clicks. The vertex
    ''' collection is kept, so it reappears on reactivation.
    ''' </summary>
    Protected Overrides Sub OnActiveChanged(ByVal active As Boolean)
        If active Then
            AddHandler Map.KeyUp, AddressOf Me.map_keyup
            AddHandler Map.KeyDown, AddressOf Me._map_keydown
            AddHandler Map.MapPaint, AddressOf Me._map_MapPaint
            AddHandler Map.MapMouseDoubleClick, AddressOf Me._map_MapMouseDoubleClick

        Else
            RemoveHandler Map.KeyUp, AddressOf Me.map_keyup
            RemoveHandler Map.KeyDown, AddressOf Me._map_keydown
            RemoveHandler Map.MapPaint, AddressOf Me._map_MapPaint
            RemoveHandler Map.MapMouseDoubleClick, AddressOf Me._map_MapMouseDoubleClick
            Try
                Map.Invalidate()
            Catch ex As Exception

            End Try

        End If
        MyBase.OnActiveChanged(active)

    End Sub

End Class
End Namespace
