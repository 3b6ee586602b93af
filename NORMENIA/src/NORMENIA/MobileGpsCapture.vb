' Keeps a rolling GPS trail on a map and saves it as line features, and provides a timer-driven
' base for periodic GPS capture. MobileGPSTrail subscribes to a connection's GpsChanged event and
' moves each event onto the caller form's thread. It projects the fix into map units and keeps the
' points newest first in a linked list, drawn as one magenta polyline and trimmed from the oldest
' end to a maximum length. When trace saving is enabled, the trail is periodically written to the
' "Gps Trail" feature source and restarted from its newest point, and Dispose writes out whatever
' remains. MobileGpsCapture leaves OnTick, OnStartCapture and OnStopCapture to subclasses and
' calls OnTick on each timer tick, but only while the GPS is active with a valid fix.
Namespace NORMENIA
Public Class MobileGPSTrail
  Implements IDisposable
  Private _gpsConnection As ESRI.ArcGIS.Mobile.Gps.GpsConnection
  Private WithEvents _map As ESRI.ArcGIS.Mobile.WinForms.Map
  Private WithEvents _mapGraphicLayer As ESRI.ArcGIS.Mobile.WinForms.MapGraphicLayer
  Private _mobileCache As ESRI.ArcGIS.Mobile.FeatureCaching.MobileCache
  ''' <summary>
  ''' The newest coordinate is at the head (First). The tail holds the oldest point, which is what
  ''' AddFirstPoint drops when the trail grows too long.
  ''' </summary>
  Private _coordinateCollection As New LinkedList(Of ESRI.ArcGIS.Mobile.Geometries.Coordinate)
  Private _maxLength As Integer
  ''' <summary>
  ''' Counts GpsChanged calls since the last save; once it reaches 10000, the trail is written to
  ''' the cache if trace saving is on.
  ''' </summary>
  Private _counter As Integer = 1
  ''' <summary>
  ''' The minimum distance, in map units, that the fix must move from the head point before a new
  ''' trail point is stored.
  ''' </summary>
  Private _distanceBetweenPoints As Object
  Private _mapGraphic As ESRI.ArcGIS.Mobile.WinForms.MapGraphic
  Private _polyline As New ESRI.ArcGIS.Mobile.Geometries.Polyline
  Private _distanceBetweenPointsSolidBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Transparent)
  Private _callerForm As System.Windows.Forms.Form
  Private _disposed As Boolean
  Public Sub New(ByVal map As ESRI.ArcGIS.Mobile.WinForms.Map, ByVal mobileCache As ESRI.ArcGIS.Mobile.FeatureCaching.MobileCache, ByVal serialPortConnection As ESRI.ArcGIS.Mobile.Gps.GpsConnection, ByVal callerForm As System.Windows.Forms.Form)
    ' The configured width is clamped: values below 2 become 2, and values above 10 fall back to
    ' 4, so 1 draws at 2, 7 at 7 and 12 at 4.
    Dim Lsng_Trail_Width As Single = Settings.trailWidth
    If Lsng_Trail_Width < 2 Then Lsng_Trail_Width = 2
    If Lsng_Trail_Width > 10 Then Lsng_Trail_Width = 4
    _callerForm = callerForm
    _mobileCache = mobileCache
    _gpsConnection = serialPortConnection
    ' Without a connection, no handler, layer or graphic is created and _map stays unset, so the
    ' trail draws nothing and Dispose skips the layer cleanup.
    If _gpsConnection Is Nothing Then Return
    AddHandler _gpsConnection.GpsChanged, AddressOf GpsChanged
    ' Create the MapGraphic and add it.
    _map = map
    _mapGraphicLayer = New ESRI.ArcGIS.Mobile.WinForms.MapGraphicLayer("GpsTrailGraphicLayer")
    _map.MapGraphicLayers.Add(_mapGraphicLayer)
    ' Initialize a new ESRI.ArcGIS.Mobile.WinForms.MapGraphic.
    _mapGraphic = New ESRI.ArcGIS.Mobile.WinForms.MapGraphic()
    _mapGraphic.Symbol = New ESRI.ArcGIS.Mobile.FeatureCaching.LineSymbol(System.Drawing.Color.Magenta, Lsng_Trail_Width)
    _mapGraphicLayer.Graphics.Add(_mapGraphic)
    _maxLength = Settings.gpsTrailMaxLength
    _distanceBetweenPoints = Settings.gpsTrailPointsDistance
  End Sub
  Public Property [MaxLength]() As Object
    Get
      Return _maxLength
    End Get
    Set(ByVal value As Object)
      _maxLength = value
    End Set
  End Property
  Public Property [DistanceBetweenPoints]() As Object
    Get
      Return _distanceBetweenPoints
    End Get
    Set(ByVal value As Object)
      _distanceBetweenPoints = value
    End Set
  End Property
  Public Delegate Sub GpsChangedHandler(ByVal sender As Object, ByVal e As EventArgs)
  Private Sub GpsChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ' Make sure that the map is still valid.
    If _map Is Nothing Then Return

    ' The counter is incremented before the thread check, so an event that arrives off the UI
    ' thread and is re-invoked counts twice toward the 10000 threshold.
    _counter += 1

    ' Make sure that the event is being raised from the correct thread.
    If _callerForm.InvokeRequired Then
      ' Invoke blocks until the UI-thread call finishes; that nested call repeats the _map check
      ' and the counter increment, then takes the Else branch.
      _callerForm.Invoke(New GpsChangedHandler(AddressOf GpsChanged), sender, e)
    Else
      Try
        If _gpsConnection Is Nothing Then Return
        ' Reading the fix status may throw; any such failure, like an invalid fix, simply skips
        ' this update.
        If _gpsConnection.FixStatus = ESRI.ArcGIS.Mobile.Gps.GpsFixStatus.Invalid Then Return
      Catch ex As Exception
        Return
      End Try

      Try
        ' WGS84 coordinates.
        ' Proceed and find the projected GPS location in map units.
        Dim latLongPoint As ESRI.ArcGIS.Mobile.Geometries.Coordinate = _map.SpatialReference.FromGps(_gpsConnection.Longitude, _gpsConnection.Latitude)
        ' The first point.
        ' Add the new point at the start of the list.
        If _coordinateCollection.Count = 0 Then
          AddFirstPoint(latLongPoint)
        Else
          ' The latest point entered into the list so far.
          Dim latestAddedPointInList As ESRI.ArcGIS.Mobile.Geometries.Coordinate = _coordinateCollection.First.Value
          ' Show only points that are at least a minimum distance apart.
          If latLongPoint.Distance(latestAddedPointInList) > _distanceBetweenPoints Then
            ' Add the new point at the start of the list.
            AddFirstPoint(latLongPoint)
          Else
            ' Update the coordinate at the start of the list (that
            ' corresponds to the current map graphic).
            UpdateGraphicAtPoint(latLongPoint)
          End If
        End If

        If Settings.AddTracetoMap = True Then
          If _counter >= 10000 Then
            If _coordinateCollection.Count > 1 Then
              ' Add the Coordinate collection as a shape file feature to a feature data table.
              Dim GpsTrailPolyline As New ESRI.ArcGIS.Mobile.Geometries.Polyline(New ESRI.ArcGIS.Mobile.Geometries.CoordinateCollection(_coordinateCollection))

              Dim Lint_Result As Boolean = AddToCache(GpsTrailPolyline, Settings.TransfertColor)
              ' The list is reset to its newest point only after a successful save, so the next
              ' segment continues from where the saved one ends. On failure the points are kept
              ' and the counter stays above 10000, so the save is retried on the next event.
              If Lint_Result Then
                Dim FirstPoint = _coordinateCollection.First.Value
                _coordinateCollection.Clear()
                AddFirstPoint(FirstPoint)
                _map.Refresh()

                _counter = 0
              End If
            End If
          End If
        End If
      Catch ex As Exception
        ' Errors from projecting, drawing or saving are traced and this event is dropped, so later
        ' updates still run.
        System.Diagnostics.Trace.WriteLine(ex.ToString())
      End Try
    End If
  End Sub
  ''' <summary>
  ''' Writes the polyline as a new row in the "Gps Trail" feature source. Returns True only when
  ''' both the save and AcceptChanges complete; any exception returns False and leaves the caller's
  ''' points untouched.
  ''' </summary>
  Private Function AddToCache(ByVal thePolyline As ESRI.ArcGIS.Mobile.Geometries.Polyline, ByVal line_color As String) As Boolean
    Dim ft As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataTable = _mobileCache.FeatureSources("Gps Trail").GetDataTable()
    Dim gpsTrailRow As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataRow = ft.NewRow()
    Try

      ft.Rows.Add(gpsTrailRow)
      gpsTrailRow.Geometry = thePolyline
      If ft.FeatureSource.Columns.IndexOf("LINE_COLOR") > 0 Then
        gpsTrailRow("LINE_COLOR") = line_color
      End If
      Dim insertResult As Integer = ft.SaveInFeatureSource()
      ft.AcceptChanges()
      Return (True)
    Catch ex As Exception
      Return (False)
    Finally
      ft = Nothing
      gpsTrailRow = Nothing
      GC.Collect()
    End Try
  End Function

  ''' <summary>
  ''' Draws the trail with the given point prepended to a copy of the list, so the line's head
  ''' follows the live position without storing it; the stored list changes only in AddFirstPoint.
  ''' </summary>
  Private Sub UpdateGraphicAtPoint(ByVal coordinateInMapProjection As ESRI.ArcGIS.Mobile.Geometries.Coordinate)

    Dim updatedCoordinates As New LinkedList(Of ESRI.ArcGIS.Mobile.Geometries.Coordinate)(_coordinateCollection)
    Dim ADDEDSECONDNODE As LinkedListNode(Of ESRI.ArcGIS.Mobile.Geometries.Coordinate) = updatedCoordinates.AddFirst(coordinateInMapProjection)
    Dim updatedPolyline As New ESRI.ArcGIS.Mobile.Geometries.Polyline(New ESRI.ArcGIS.Mobile.Geometries.CoordinateCollection(updatedCoordinates))
    ' Update.
    _polyline = updatedPolyline
    _mapGraphic.Geometry = _polyline
  End Sub
  Private Sub AddFirstPoint(ByVal coordinateInMapProjection As ESRI.ArcGIS.Mobile.Geometries.Coordinate)
    _coordinateCollection.AddFirst(coordinateInMapProjection)
    Dim updatedPolyline As New ESRI.ArcGIS.Mobile.Geometries.Polyline(New ESRI.ArcGIS.Mobile.Geometries.CoordinateCollection(_coordinateCollection))
    ' Drops points from the oldest end until the line fits within _maxLength. Example:
    ' newest-first points with segments of 60 and 50 and a limit of 100 give a length of 110, so
    ' the last point is removed and a line of length 60 remains.
    Do Until updatedPolyline.Length <= _maxLength OrElse _coordinateCollection.Count <= 0
      _coordinateCollection.RemoveLast()
      updatedPolyline = New ESRI.ArcGIS.Mobile.Geometries.Polyline(New ESRI.ArcGIS.Mobile.Geometries.CoordinateCollection(_coordinateCollection))
    Loop
    _polyline = updatedPolyline
    _mapGraphic.Geometry = _polyline
  End Sub
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    ' A second call returns here, so the remaining trail is not saved twice.
    If _disposed Then Return
    If disposing Then
        If _gpsConnection IsNot Nothing Then
          RemoveHandler _gpsConnection.GpsChanged, AddressOf GpsChanged
        End If
        If _mapGraphicLayer IsNot Nothing Then
          ' Remove and dispose the layer.
          Dim removeResult As Boolean = _map.MapGraphicLayers.Remove(_mapGraphicLayer)
          _mapGraphicLayer.Dispose()
          ' Whatever trail is left is saved before the list is cleared; the save result is not
          ' checked, so the points are discarded either way.
          If _coordinateCollection.Count > 1 Then
            Dim GpsTrailPolyline As New ESRI.ArcGIS.Mobile.Geometries.Polyline(New ESRI.ArcGIS.Mobile.Geometries.CoordinateCollection(_coordinateCollection))

            Dim Lint_Result As Boolean = AddToCache(GpsTrailPolyline, Settings.TransfertColor)

            _coordinateCollection.Clear()
            _map.Refresh()
            _counter = 0
          End If
        End If
        ' Reset the MapGraphic.
        _mapGraphic = New ESRI.ArcGIS.Mobile.WinForms.MapGraphic()
        _map = Nothing
        _mobileCache = Nothing
        _distanceBetweenPointsSolidBrush.Dispose()
      End If
      _gpsConnection = Nothing
      GC.Collect()
    _disposed = True
  End Sub
  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
End Class
''' <summary>
''' Abstract base that runs a timer every CaptureInterval seconds and forwards ticks to OnTick;
''' subclasses supply the capture work through the three MustOverride hooks.
''' </summary>
Public MustInherit Class MobileGpsCapture
  Private WithEvents _timer As New Timer
  Protected _mobileGPS As MobileGPS
  Private _isCapturing As Boolean
  Private _captureInterval As Integer
  Private _paused As Boolean = False
  Public Sub New(ByVal mobileGPS As MobileGPS, Optional ByVal captureInterval As Integer = 5)
    If mobileGPS Is Nothing Then
      Throw New ArgumentNullException("mobileGPS")
    End If
    If captureInterval < 1 Then
      Throw New ArgumentException("CaptureInterval < 1 is not supported.")
    End If
    _mobileGPS = mobileGPS
    _captureInterval = captureInterval
    ' Sets the timer interval only; the timer is not started here because capturing is still off.
    CaptureIntervalChanged()
  End Sub
  Public MustOverride Sub OnTick()
  Public MustOverride Sub OnStartCapture()
  Public MustOverride Sub OnStopCapture()
  Public ReadOnly Property IsCapturing() As Boolean
    Get
      Return _isCapturing
    End Get
  End Property
  Public Property [CaptureInterval]() As Integer
    Get
      Return _captureInterval
    End Get
    Set(ByVal value As Integer)
      If value < 1 Then
        Throw New ArgumentException("CaptureInterval < 1 is not supported.")
      End If
      _captureInterval = value
      CaptureIntervalChanged()
    End Set
  End Property
  Private Sub CaptureIntervalChanged()
    _timer.Stop()
    ' internally the GPS interval is milliseconds
    _timer.Interval = _captureInterval * 1000
    ' Restarts only while capturing and not paused, so changing the interval never starts the timer by itself.
    If _isCapturing AndAlso Not _paused Then
      _timer.Start()
    End If
  End Sub
  Public Sub StartCapture()
    _timer.Start()
    ' The flag is set before OnStartCapture, so the hook already sees IsCapturing as True;
    ' StopCapture likewise clears it before OnStopCapture.
    _isCapturing = True
    OnStartCapture()
  End Sub
  Public Sub StopCapture()
    _timer.Stop()
    _isCapturing = False
    OnStopCapture()
  End Sub
  Public ReadOnly Property Paused() As Object
    Get
      Return _paused
    End Get
  End Property
  ''' <summary>
  ''' Pausing stops the timer but leaves IsCapturing set, so a CaptureInterval change made while
  ''' paused keeps the timer stopped until ResumeCapture.
  ''' </summary>
  Public Sub PauseCapture()
    _timer.Stop()
    _paused = True
  End Sub
  Public Sub ResumeCapture()
    _timer.Start()
    _paused = False
  End Sub
  Private Sub TimerTick(ByVal sender As Object, ByVal e As EventArgs) Handles _timer.Tick
    ' Ticks are skipped while the GPS is inactive or lacks a valid fix; Or evaluates both
    ' properties on every tick.
    If Not _mobileGPS.IsActive Or Not _mobileGPS.IsFixValid Then Return
    OnTick()
  End Sub
End Class
End Namespace
