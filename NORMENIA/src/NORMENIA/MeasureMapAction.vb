Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.WinForms

Namespace NORMENIA
''' <summary>
''' Measures a distance with the mouse: each tap adds a vertex, and the length of the line through
''' the taps is drawn on the map. A double-click clears the line for a new measure.
''' </summary>
Public Class MeasureMapAction
    Inherits MapAction

    Private _coordinates As New CoordinateCollection
    Private _solidBrush As New SolidBrush(Color.Red)
    Private _pen As New Pen(Color.Red)
    Private _Wp_GPSSymbolHeight As Single = Support.SettingsModule.Settings.CaractereAff
    Private _stringDrawFont As New Font("Arial", _Wp_GPSSymbolHeight, FontStyle.Bold)
    Private _xOffset As Single = 30
    Private _yoffset As Single = 100

    Protected Overrides Sub OnMapMouseDown(ByVal e As ESRI.ArcGIS.Mobile.MapMouseEventArgs)
        Dim g As Boolean = Map.Focus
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

    Protected Overrides Sub OnMapDoubleClick(ByVal e As System.EventArgs)
        MyBase.OnMapDoubleClick(e)
        _coordinates.Clear()
        ActionInProgress = False
        Try
            Map.Invalidate()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub _map_MapPaint(sender As Object, e As ESRI.ArcGIS.Mobile.WinForms.MapPaintEventArgs)

        ' Nothing is drawn before the first tap.
        If _coordinates Is Nothing OrElse _coordinates.Count = 0 Then Exit Sub

        For Each coordinate As Coordinate In _coordinates
            e.MapSurface.DrawPoint(_pen, _solidBrush, 6, coordinate)
        Next
        e.MapSurface.DrawPolyline(_pen, _coordinates)

        ' The length is in map units, taken as meters (as in GpsDistanceMeasure), rounded to one
        ' decimal, e.g. 12.345 becomes 12.3.
        Dim polyline As New Polyline(_coordinates)
        Dim distance As Double = Math.Round(polyline.Length, 1)
        Dim MrText As String = distance.ToString + " m"
        With e.Graphics
            ' A white box sized to the measured text keeps the label readable over the map, placed
            ' _yoffset plus 50 pixels above the bottom edge.
            .FillRectangle(Brushes.White, New RectangleF(New PointF(_xOffset, Map.Height - _yoffset - 50), .MeasureString(MrText, _stringDrawFont)))
            .DrawString(MrText, _stringDrawFont, _solidBrush, _xOffset, Map.Height - _yoffset - 50)
        End With

    End Sub

    Protected Overrides Sub OnActiveChanged(ByVal active As Boolean)
        If active Then
            AddHandler Map.MapPaint, AddressOf Me._map_MapPaint
        Else
            ' The handler lives only while the tool is active; repainting after removal erases the
            ' measure.
            RemoveHandler Map.MapPaint, AddressOf Me._map_MapPaint
            Try
                Map.Invalidate()
            Catch ex As Exception

            End Try
        End If
        MyBase.OnActiveChanged(active)

    End Sub

End Class
End Namespace
