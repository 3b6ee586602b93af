' Measures the straight-line distance from a fixed GPS start point to the current GPS position,
' and draws it on a map. All state is shared, so only one measurement exists at a time. Initialize
' must supply the map, label and connection before Start or Stop is called. Start projects the
' current fix into the map's spatial reference, fixes it as the start point, and adds a layer with
' a start marker and a line. Each GpsChanged event then rebuilds the line to the new position and
' writes its length to the label until Stop removes the layer.
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.Gps
Imports ESRI.ArcGIS.Mobile.WinForms

Namespace NORMENIA
Public Class GpsDistanceMeasure
  Shared _isOn As Boolean
  Shared _map As Map
  Shared _disGPS As Label
  Private Shared WithEvents _gpsConnection As GpsConnection
  Shared _startPoint As Coordinate
  Shared _layer As MapGraphicLayer
  ''' <summary>
  ''' This same Polyline instance is the geometry of the line graphic added in Start, so GpsChanged
  ''' redraws the line by clearing and refilling it rather than by creating a new graphic.
  ''' </summary>
  Shared _currentLine As New Polyline
  Shared ReadOnly _lock As New Object

  Public Shared Sub Initialize(ByVal map As Map, ByVal measureLabel As Label, ByVal gpsConnection As GpsConnection)

    _map = map
    _disGPS = measureLabel
    _gpsConnection = gpsConnection

  End Sub

  Public Shared Sub Start()
    ' Stopping first removes any layer and line left from an earlier measurement, so calling Start
    ' twice does not stack layers.
    [Stop]()
    If _gpsConnection Is Nothing Then Return

    Dim currentPoint As New Coordinate(_gpsConnection.Longitude, _gpsConnection.Latitude)
    'must be projected into Map SR
    If currentPoint.IsEmpty Then Return
    Dim projectedPoint As Coordinate = _map.SpatialReference.FromWgs84(currentPoint)
    If projectedPoint.IsEmpty Then Return

    ' Let's add the MapGraphicLayer
    _layer = New MapGraphicLayer("Distance Measure")
    _map.MapGraphicLayers.Add(_layer)

    _startPoint = projectedPoint

    ' Draw the location symbol on the GPS location
    _layer.Graphics.Add(New MapGraphic() With {.Geometry = New ESRI.ArcGIS.Mobile.Geometries.Point(_startPoint), .Symbol = New SimpleMarkerSymbol(Color.Black, 2, Color.Red, 10, SimpleMarkerStyle.Circle)})
    ' Draw the line symbol on the GPS location
    _layer.Graphics.Add(New MapGraphic() With {.Geometry = _currentLine, .Symbol = New LineSymbol(Color.Red, 2)})

    ' The flag is raised only after the layer and start point are ready, so GpsChanged never draws
    ' against a half-built measurement.
    SyncLock _lock
      _isOn = True
    End SyncLock
  End Sub
  Public Shared Sub [Stop]()
    SyncLock _lock
      _isOn = False
      If _layer IsNot Nothing Then
        _layer.Graphics.Clear()
        Dim removeResult As Boolean = _map.MapGraphicLayers.Remove(_layer)
      End If
      _startPoint = Nothing
      _currentLine.Clear()
    End SyncLock
    _disGPS.Text = ""
  End Sub
  Private Shared Sub GpsChanged() Handles _gpsConnection.GpsChanged
    ' This is an unlocked early exit; the flag is checked again inside the lock because Stop may
    ' clear it in between.
    If Not _isOn Then Return

    'must be projected into Map SR
    Dim text As String = ""
    Try
      SyncLock _lock
        If Not _isOn Then Return
        _currentLine.Clear()
        Dim currentPoint As New Coordinate(_gpsConnection.Longitude, _gpsConnection.Latitude)
        Dim projectedPoint As Coordinate = _map.SpatialReference.FromWgs84(currentPoint)
        If projectedPoint Is Nothing Then Return
        'draw line and calculate distance between start and current point
        _currentLine.AddCoordinate(_startPoint)
        _currentLine.AddCoordinate(projectedPoint)
        text = String.Format("Distance: {0} meters", Math.Round(_currentLine.Length, 1))
      End SyncLock
    Finally
     Dim result As Object
     ' Runs in Finally, so the label is written on its own thread even after the early Returns
     ' inside the lock; in that case text is still empty and the label is blanked.
     result = _disGPS.Invoke(Sub() _disGPS.Text = text)
    End Try

  End Sub
End Class
End Namespace
