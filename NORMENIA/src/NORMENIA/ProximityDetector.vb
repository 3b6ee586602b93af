' Watches GPS fixes and, while started, highlights polyline and polygon features near the current
' position on an ArcGIS Mobile map. Initialize must supply the map and spatial reference, Start
' must be called, and Connection must be set before any fix is processed. Each fix is projected
' and used to query every line or polygon source with a search circle. The hits and their buffers
' are swapped into a shared list under a write lock, and the map's paint handler draws that list
' under a read lock. A hit can also trigger a periodic beep and a map rescale from a proximity
' field, and optional graphics show the search and machine radii.
Imports System.Threading
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Mobile

Namespace NORMENIA

  ''' <summary>
  ''' All state is Shared, so there is one detector per application domain.
  ''' </summary>
  Public Class ProximityDetector
    Private Delegate Sub LabelTextSetter(ByVal value As String)
    ''' <summary>
    ''' Win32 PlaySound from winmm through its ANSI entry point; the caller ignores the return
    ''' value.
    ''' </summary>
    Private Declare Function PlaySound Lib "winmm.dll" Alias "PlaySoundA" (ByVal lpszName As String, ByVal hModule As IntPtr, ByVal dwFlags As Integer) As Integer
    ''' <summary>
    ''' Flag values for PlaySound; this class combines only SND_NODEFAULT and SND_ASYNC for sound,
    ''' and SND_APPLICATION also serves as the fill alpha in the paint handler.
    ''' </summary>
    Private Const SND_APPLICATION As Integer = 128
    Private Const SND_ALIAS As Integer = 65536
    Private Const SND_ALIAS_ID As Integer = 1114112
    Private Const SND_ASYNC As Integer = 1
    Private Const SND_FILENAME As Integer = 131072
    Private Const SND_LOOP As Integer = 8
    Private Const SND_MEMORY As Integer = 4
    Private Const SND_NODEFAULT As Integer = 2
    Private Const SND_NOSTOP As Integer = 16
    Private Const SND_NOWAIT As Integer = 8192
    Private Const SND_PURGE As Integer = 64
    Private Const SND_RESOURCE As Integer = 262148
    Private Const SND_SYNC As Integer = 0

    ''' <summary>
    ''' Guards _listOfGeometries between the GPS handler, which replaces it, and the paint handler,
    ''' which enumerates it.
    ''' </summary>
    Private Shared _lock As New ReaderWriterLockSlim
    Private Shared WithEvents _map As WinForms.Map
    Private Shared _spatialReference As SpatialReferences.SpatialReference
    ''' <summary>
    ''' Set by Start and cleared by Stop; fixes that arrive while it is false are ignored.
    ''' </summary>
    Private Shared _isStarted As Boolean = False
    Public Shared Property ListOfFeatureSources As List(Of FeatureCaching.FeatureSource)
    Public Shared Property SearchRadius() As Double = 20
    Public Shared Property HighlighColor() As Color = Color.Aqua
    Public Shared Property ValueLabel() As Label
    Private Shared NStatus As Integer = 0
    Private Shared _showBuffer As Boolean = False
    ''' <summary>
    ''' Fid of the last feature whose proximity value was applied; -1 means none yet.
    ''' </summary>
    Private Shared _lastFeatureId As Integer = -1


    ''' <summary>
    ''' True with the proximityShowBuffer setting on creates the layer once but adds a new outline
    ''' graphic on every assignment. False, or the setting off, removes the layer and drops the
    ''' reference so that a later true recreates it.
    ''' </summary>
    Public Shared Property ShowBuffer() As Boolean
      Get
        Return _showBuffer
      End Get
      Set(ByVal value As Boolean)
        If _map IsNot Nothing Then
          If value = True And My.Settings.proximityShowBuffer Then
            If _mapGraphicLayer Is Nothing Then
              _mapGraphicLayer = New WinForms.MapGraphicLayer("UA")
              _map.MapGraphicLayers.Add(_mapGraphicLayer)
            End If

            _pointBufferGraphic = New WinForms.MapGraphic()
            _pointBufferGraphic.Symbol = New FeatureCaching.SimpleFillSymbol(Color.Transparent, Color.Black, 2)
            _mapGraphicLayer.Graphics.Add(_pointBufferGraphic)
          ElseIf value = False Or My.Settings.proximityShowBuffer = False Then
            Dim test = _map.MapGraphicLayers.Remove(_mapGraphicLayer)
            _mapGraphicLayer = Nothing
          End If
        End If
        ' The flag is true only if both the value and the setting are true, matching when the
        ' graphic above is created.
        If value And My.Settings.proximityShowBuffer Then
          _showBuffer = True
        Else
          _showBuffer = False
        End If
      End Set
    End Property
    Private Shared _showMachineBuffer As Boolean
    ''' <summary>
    ''' Only a false-to-true change creates a layer and graphic, and true-to-false removes the
    ''' layer. The fill is the inverse of HighlighColor at alpha 100, so Aqua (0,255,255) gives red
    ''' (255,0,0).
    ''' </summary>
    Public Shared Property ShowMachineBuffer() As Boolean
      Get
        Return _showMachineBuffer
      End Get
      Set(ByVal value As Boolean)
        If _map IsNot Nothing Then
          If value = True And _showMachineBuffer = False Then
            _mapGraphicLayerMachine = New WinForms.MapGraphicLayer("Machine")
            _map.MapGraphicLayers.Add(_mapGraphicLayerMachine)

            _pointBufferGraphicMachine = New WinForms.MapGraphic()
            _pointBufferGraphicMachine.Symbol = New FeatureCaching.SimpleFillSymbol(Color.FromArgb(100, 255 - HighlighColor.R, 255 - HighlighColor.G, 255 - HighlighColor.B), Color.Black, 3)
            _mapGraphicLayerMachine.Graphics.Add(_pointBufferGraphicMachine)
          ElseIf value = False And _showMachineBuffer = True Then
            Dim test = _map.MapGraphicLayers.Remove(_mapGraphicLayerMachine)
          End If
        End If
        _showMachineBuffer = value
      End Set
    End Property
    Public Shared Property MachineBufferRadius() As Double = 2
    Private Shared WithEvents _mapGraphicLayer As WinForms.MapGraphicLayer
    Private Shared WithEvents _mapGraphicLayerMachine As WinForms.MapGraphicLayer
    Private Shared _lastWgseEnvelope As New Geometries.Envelope
    Private Shared _pointBufferGraphic As WinForms.MapGraphic
    Private Shared _pointBufferGraphicMachine As WinForms.MapGraphic
    Private Shared _pointBufferPolygon As New ESRI.ArcGIS.Mobile.Geometries.Polygon
    Private Shared _solidBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Transparent)
    Private Shared _lastPosition As Geometries.Coordinate

    Private Shared _cursorx4 As Integer = 0
    Private Shared _cursorx4New As Integer = 0
    ''' <summary>
    ''' Takes the map from the layer's Map property and keeps the spatial reference used to project
    ''' GPS coordinates; the layer itself is not stored.
    ''' </summary>
    Public Shared Sub Initialize(ByVal mapGraphicLayer As WinForms.MapGraphicLayer, ByVal spatialReference As SpatialReferences.SpatialReference)
      _map = mapGraphicLayer.Map
      _spatialReference = spatialReference
    End Sub

    ''' <summary>
    ''' Resets the buffer layer to only the latest buffer graphic, dropping extra graphics added by
    ''' repeated ShowBuffer assignments.
    ''' </summary>
    Public Shared Sub Start()
      _isStarted = True
      If _mapGraphicLayer IsNot Nothing AndAlso _pointBufferGraphic IsNot Nothing Then
        _mapGraphicLayer.Graphics.Clear()
        _mapGraphicLayer.Graphics.Add(_pointBufferGraphic)
      End If
    End Sub

    ''' <summary>
    ''' The highlight list keeps its last contents until another fix is processed.
    ''' </summary>
    Public Shared Sub [Stop]()
      _isStarted = False
      If _mapGraphicLayer IsNot Nothing Then
        _mapGraphicLayer.Graphics.Clear()
      End If
    End Sub

    Private Shared WithEvents _gpsConnection As ESRI.ArcGIS.Mobile.Gps.GpsConnection
    Public Shared Property Connection() As ESRI.ArcGIS.Mobile.Gps.GpsConnection
      Set(ByVal value As ESRI.ArcGIS.Mobile.Gps.GpsConnection)
        _gpsConnection = value
      End Set
      Get
        Return _gpsConnection
      End Get
    End Property
    ''' <summary>
    ''' Scales the feature buffer width; read from settings once, when the class initializes.
    ''' </summary>
    Public Shared Property Multiplier As Integer = My.Settings.proximityLineBufferMultiplier
#Region "keep"
    ''' <summary>
    ''' Each hit's buffer followed by the hit itself, replaced as a whole under _lock.
    ''' </summary>
    Private Shared _listOfGeometries As New List(Of Geometries.IGeometry)
#End Region

    ''' <summary>
    ''' Longitude is X and latitude is Y; the coordinate is converted from WGS84 into the map's
    ''' spatial reference before the search.
    ''' </summary>
    Private Shared Sub _gpsConnection_GpsChanged() Handles _gpsConnection.GpsChanged
      If Not _isStarted OrElse _spatialReference Is Nothing Then
        Exit Sub
      End If

      Dim coordinate As New ESRI.ArcGIS.Mobile.Geometries.Coordinate(_gpsConnection.Longitude, _gpsConnection.Latitude)
      PorxityProcessCurrentPosition(_spatialReference.FromWgs84(coordinate))
    End Sub

    ''' <summary>
    ''' Builds the new list locally so that a paint never sees a half-filled list. Search errors are
    ''' swallowed and the swap still runs, so a failure partway through shows only the hits found
    ''' before it.
    ''' </summary>
    Private Shared Sub PorxityProcessCurrentPosition(ByVal currentPosition As Geometries.Coordinate)
      Dim listOfGeometries As New List(Of Geometries.IGeometry)
      Try
        _lastPosition = currentPosition
        ' Exit Sub leaves the whole method, so when there are no sources the previous highlights
        ' and buffer graphics stay as they were.
        If (IsNothing(ListOfFeatureSources)) OrElse (ListOfFeatureSources.Count = 0) Then
          Exit Sub
        End If

        Dim bPlaySound As Boolean = False
        Dim pointFeatures As New List(Of WinForms.MapGraphic)
        _cursorx4New += 1
        Dim strFieldProximite As String = My.Settings.FieldProximite

        Dim functionPoint As New Geometries.Point(currentPosition)
        If Not functionPoint.IsValid Then
          Exit Sub
        End If

        ' SearchRadius is in projected map units; with 20, the query finds features that come
        ' within 20 units of the fix.
        Dim searchCircle As Geometries.Polygon = New Geometries.Point(currentPosition).BufferGeometry(SearchRadius)

        For Each ofs As FeatureCaching.FeatureSource In ListOfFeatureSources
          If ofs Is Nothing Then
            Continue For
          End If

          ' Point sources are skipped; only lines and polygons are searched.
          If ((ofs.GeometryType <> Geometries.GeometryType.Polyline) And (ofs.GeometryType <> Geometries.GeometryType.Polygon)) Then
            Continue For
          End If

          Dim qf As New FeatureCaching.QueryFilter(searchCircle, Geometries.GeometricRelationshipType.Intersect, "")
          For Each fdr As FeatureCaching.FeatureDataRow In ofs.GetDataTable(qf).Rows
            Try
              ' ToMap turns a screen distance into a map distance, so the buffer keeps a fixed
              ' on-screen width of 5 × Multiplier; with Multiplier 2 it stays 10 at any zoom.
              listOfGeometries.Add(fdr.Geometry.BufferGeometry(_map.ToMap(5 * Multiplier)))
              listOfGeometries.Add(fdr.Geometry)
            Catch ex As Exception
            End Try
            ' Acts as a first-hit flag: only the first feature found in a fix advances the beep
            ' counter and reads the proximity field.
            If bPlaySound = False Then
              If My.Settings.UseBeep = True Then
                ' With FreqBeep 3, the counter goes 1, 2, 3, beeps on the fourth qualifying fix,
                ' resets to 0 and is then incremented to 1, so later beeps come every third fix.
                If _cursorx4 = CInt(My.Settings.FreqBeep) Then
                  Try
                    Dim soundFilePath As String = Application.StartupPath & "\Resources\longbeep.wav"
                    ' Falls back to the VB Beep only if the call throws.
                    PlaySound(soundFilePath, IntPtr.Zero, SND_NODEFAULT Or SND_ASYNC)
                  Catch ex As Exception
                    Beep()
                  End Try
                  _cursorx4 = 0
                End If
                _cursorx4 += 1
              End If

              If ValueLabel IsNot Nothing Then
                If fdr.Table.Columns.Contains(strFieldProximite) Then
                  If IsDBNull(fdr(strFieldProximite)) = False Then
                    Dim setTextValue As String = fdr(strFieldProximite).ToString

                    ' Reached only when ValueLabel is set and the field exists and is non-null.
                    ' Entering the same feature again does not reset the zoom.
                    If _lastFeatureId <> fdr.Fid Then
                      ' Machine has entered a new zone
                      Dim MultiplyRadius As Integer
                      ' A numeric value sets a square extent of value × 11 per side around the
                      ' current center, so 10 gives 110 by 110 map units. Invoke is used because
                      ' GPS events may arrive off the UI thread, and non-numeric values still
                      ' record the Fid.
                      If Integer.TryParse(setTextValue, MultiplyRadius) Then
                        If _map.InvokeRequired Then
                          _map.Invoke(Sub()
                                        _map.Extent = New Geometries.Envelope(_map.Extent.Center, MultiplyRadius * 11, MultiplyRadius * 11)
                                      End Sub)
                        Else
                          _map.Extent = New Geometries.Envelope(_map.Extent.Center, MultiplyRadius * 11, MultiplyRadius * 11)
                        End If
                      End If
                      _lastFeatureId = fdr.Fid
                    End If
                  End If
                End If
              End If

              bPlaySound = True

            End If

          Next
        Next
      Catch ex As Exception
      End Try
      Try
        ' Keeps MapPaint from enumerating the list while it is cleared and refilled.
        _lock.EnterWriteLock()
        _listOfGeometries.Clear()
        _listOfGeometries.AddRange(listOfGeometries)
      Finally
        _lock.ExitWriteLock()
      End Try
      Try
        ' Each buffer update has its own Try, so a failure in one, such as a missing graphic, does
        ' not stop the other.
        If ShowBuffer Then
          _pointBufferGraphic.Geometry = New Geometries.Point(currentPosition).BufferGeometry(SearchRadius)
          _mapGraphicLayer.Refresh()
        End If
      Catch ex As Exception
      End Try
      Try
        If ShowMachineBuffer Then
          _pointBufferGraphicMachine.Geometry = New Geometries.Point(currentPosition).BufferGeometry(MachineBufferRadius)
          _mapGraphicLayerMachine.Refresh()
        End If
      Catch ex As Exception
      End Try
    End Sub

    Private Shared Sub _map_MapPaint(sender As Object, e As WinForms.MapPaintEventArgs) Handles _map.MapPaint
      ' The read lock is held for the whole draw, which blocks a swap during it. Polylines get
      ' only an outline, and every other geometry, buffers included, is filled with a translucent
      ' HighlighColor; the pen is always Aqua.
      _lock.EnterReadLock()
      'Draw surface
      For Each geometry As Geometries.Geometry In _listOfGeometries
        Dim hightlightBrush As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(SND_APPLICATION, HighlighColor.R, HighlighColor.G, HighlighColor.B))
        If geometry.GeometryType = Geometries.GeometryType.Polyline Then
          Dim hightlightPen As New System.Drawing.Pen(Brushes.Aqua, 3)
          e.MapSurface.DrawPolyline(hightlightPen, CType(geometry, Geometries.Polyline))
          hightlightPen.Dispose()
        Else
          Dim hightlightPen2 As New System.Drawing.Pen(Brushes.Aqua, 3)
          e.MapSurface.DrawPolygon(hightlightPen2, hightlightBrush, CType(geometry, Geometries.Polygon))
          hightlightPen2.Dispose()
        End If
        hightlightBrush.Dispose()
      Next
      _lock.ExitReadLock()
    End Sub

    Private Shared Sub SetText(value As String)
      ValueLabel.Text = value
    End Sub

    ''' <summary>
    ''' Polylines get a 10-wide line in HighlighColor; anything else gets a fill at alpha 200 with
    ''' an opaque outline of the same color.
    ''' </summary>
    Private Shared Function GetSymbol(ByVal oftype As Geometries.GeometryType) As FeatureCaching.Symbol
      If oftype = Geometries.GeometryType.Polyline Then
        Return New FeatureCaching.LineSymbol(HighlighColor, 10)
      Else
        Return New FeatureCaching.SimpleFillSymbol(Color.FromArgb(200, HighlighColor), Color.FromArgb(255, HighlighColor), 2)
      End If
    End Function

  End Class
End Namespace
