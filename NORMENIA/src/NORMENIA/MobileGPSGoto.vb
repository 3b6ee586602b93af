' Guides the user from the live GPS position to a chosen target on an ArcGIS Mobile map. The
' constructor subscribes to the GPS connection's change event and adds a graphic layer. Each GPS
' change stores the latest longitude and latitude. Each map paint converts that fix into map
' coordinates, draws a red line to the target, and writes a bearing label and a distance label
' near the bottom-left corner. The distance is computed by converting both points to WGS84,
' solving the ellipsoidal geodesic, and converting meters into the region's unit. Nothing is drawn
' until GotoPoint sets a target; StopGoto or Dispose clears it.
Namespace NORMENIA
''' <summary>
''' Shares state between the GPS event and the paint handler: OnGpsChanged writes _notepc_coor,
''' GotoPoint and StopGoto write _target_coor, and MapPaint reads both.
''' </summary>
Public Class MobileGPSGoto : Implements IDisposable
    Private _serialPortConnection As ESRI.ArcGIS.Mobile.Gps.GpsConnection
    Public Delegate Sub GpsChangedHandler(ByVal sender As Object, ByVal e As EventArgs)
    Private WithEvents _map As ESRI.ArcGIS.Mobile.WinForms.Map
    Private WithEvents _mapGraphicLayer As ESRI.ArcGIS.Mobile.WinForms.MapGraphicLayer

    Private _callerForm As Form
    Private _notepc_coor As ESRI.ArcGIS.Mobile.Geometries.Coordinate
    Private _target_coor As ESRI.ArcGIS.Mobile.Geometries.Coordinate
    Private _pencolor As Color = Color.Red
    Private _lineWidth As Integer = 2
    ''' <summary>
    ''' The same setting also raises the distance label in MapPaint by its value, so a larger font
    ''' moves that label further above the bearing label.
    ''' </summary>
    Private _fontSize As Single = Support.SettingsModule.Settings.CaractereAff
    Private _drawFont As Font = New Font(Support.ResourceStrings.GetString(49894), _fontSize, FontStyle.Bold)
    Private _fontcolor As Color = Color.Blue
    Private _brush As SolidBrush
    ''' <summary>
    ''' Chosen once, from the current Windows region: Meter when the region reports metric,
    ''' otherwise Foot. ComputeDistance converts the geodesic meters into this unit.
    ''' </summary>
    Private _unit As ESRI.ArcGIS.Mobile.SpatialReferences.Unit = If(System.Globalization.RegionInfo.CurrentRegion.IsMetric, ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Meter, ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Foot)
    Private _labelFormat As String
    Private _textFormat As System.Drawing.StringFormat
    ''' <summary>
    ''' EarthRadius, InvFlattening and Flattening are rewritten by SetEllipsoidParams on every
    ''' ComputeDistance call and then read by GeodesicCurve. InvFlattening holds the second length
    ''' passed in, 6356752.31424518, not a ratio.
    ''' </summary>
    Private EarthRadius As Double
    Private InvFlattening As Double
    Private Flattening As Double
    Private disposed As Boolean

#Region "Construction"

    ''' <summary>
    ''' With no GPS connection the constructor stops after storing the form and the connection. No
    ''' handler, map or layer is set, so MapPaint is never attached and Dispose skips the layer
    ''' removal. Assigning the WithEvents _map field is what attaches _map_MapPaint.
    ''' </summary>
    Public Sub New(ByVal map As ESRI.ArcGIS.Mobile.WinForms.Map, ByVal serialPortConnection As ESRI.ArcGIS.Mobile.Gps.GpsConnection, ByVal callerForm As Form)
        _callerForm = callerForm
        _serialPortConnection = serialPortConnection
        If _serialPortConnection Is Nothing Then Return
        AddHandler _serialPortConnection.GpsChanged, AddressOf OnGpsChanged
        _map = map
        _mapGraphicLayer = New ESRI.ArcGIS.Mobile.WinForms.MapGraphicLayer(Support.ResourceStrings.GetString(93272))
        _map.MapGraphicLayers.Add(_mapGraphicLayer)
        _labelFormat = Support.ResourceStrings.GetString(93287)
        ' The label format is a base resource string with a second resource string appended twice.
        ' It serves as the numeric format string for the distance text.
        For i As Integer = 0 To 1
            _labelFormat += Support.ResourceStrings.GetString(43437)
        Next i
        ' create the StringFormat object
        _textFormat = New System.Drawing.StringFormat(System.Drawing.StringFormatFlags.NoClip)
        ' Centring on both axes makes the point passed to DrawString the middle of the text, which
        ' the DrawLabel overloads rely on after translating to the segment midpoint.
        _textFormat.Alignment = System.Drawing.StringAlignment.Center
        _textFormat.LineAlignment = System.Drawing.StringAlignment.Center
    End Sub
#End Region

#Region "Events"

    ''' <summary>
    ''' The coordinate is drawn beside the GPS point after FromGps, and it is passed to ToWgs84 of
    ''' the map's spatial reference. It must therefore be in the map's coordinate system, not in
    ''' longitude and latitude.
    ''' </summary>
    Public Sub GotoPoint(ByVal coordinate As ESRI.ArcGIS.Mobile.Geometries.Coordinate)
        _target_coor = coordinate
    End Sub

    ''' <summary>
    ''' With the target cleared, the next MapPaint returns before drawing anything.
    ''' </summary>
    Public Sub StopGoto()
        _target_coor = Nothing
    End Sub

    ''' <summary>
    ''' Longitude goes to X and latitude to Y. The handler only records the fix and does not request
    ''' a repaint itself, so the line and labels follow on the map's next paint.
    ''' </summary>
    Private Sub OnGpsChanged(ByVal sender As Object, ByVal e As EventArgs)
        _notepc_coor = New ESRI.ArcGIS.Mobile.Geometries.Coordinate(_serialPortConnection.Longitude, _serialPortConnection.Latitude)
    End Sub

    Private Sub _map_MapPaint(ByVal sender As Object, ByVal e As ESRI.ArcGIS.Mobile.WinForms.MapPaintEventArgs) Handles _map.MapPaint
        ' Nothing is drawn until both a target and at least one GPS fix exist.
        If _target_coor Is Nothing Or _notepc_coor Is Nothing Then Return
        ' The GPS fix is converted into map coordinates so that both ends of the path, and both
        ' inputs to ComputeDistance, share the target's system.
        Dim _notepc_point As ESRI.ArcGIS.Mobile.Geometries.Coordinate = _map.SpatialReference.FromGps(_notepc_coor)
        Dim distance As Double = ComputeDistance(_map, _unit, _notepc_point, _target_coor)
        ' Clearing any transform left on the surface's Graphics lets DrawPolyline place the line
        ' through the map surface's own mapping.
        e.MapSurface.Graphics.ResetTransform()
        Dim pathPoints As New ESRI.ArcGIS.Mobile.Geometries.CoordinateCollection
        ' add start point
        pathPoints.Add(_notepc_point)
        pathPoints.Add(_target_coor)

        Using pathPen As New Pen(_pencolor, _lineWidth)
            e.MapSurface.DrawPolyline(pathPen, New ESRI.ArcGIS.Mobile.Geometries.Polyline(pathPoints))
        End Using
        ' The labels are drawn in client pixels at fixed offsets from the bottom-left corner, x =
        ' 30, so they stay in place while the map pans.
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        Dim point_dest As ESRI.ArcGIS.Mobile.Geometries.Coordinate = _target_coor
        Dim point_init As ESRI.ArcGIS.Mobile.Geometries.Coordinate = _notepc_point
        ' Any exception from formatting, parsing or drawing the labels is swallowed. The line
        ' drawn above stays on screen, and only the labels are missing for that paint.
        Try

            Dim a As New List(Of ESRI.ArcGIS.Mobile.Geometries.Coordinate)
            a.Clear()
            a.Add(point_dest)
            ' The target is formatted as decimal-degree text with 8 decimals and then parsed back
            ' into numbers. The current position goes through the same round trip below.
            Dim dms As IList(Of String) = _map.SpatialReference.ToDecimalDegree(8, a)

            Dim dms1 As ESRI.ArcGIS.Mobile.Geometries.Coordinate = GetGpsLatitudeLonfitudeFromStr(dms)
            a.Clear()
            a.Add(point_init)
            Dim dms2 As IList(Of String) = _map.SpatialReference.ToDecimalDegree(8, a)

            Dim dms3 As ESRI.ArcGIS.Mobile.Geometries.Coordinate = GetGpsLatitudeLonfitudeFromStr(dms2)
            ' The differences are current minus target, using the parsed values, whose X sign was
            ' flipped by the parser. Example: dY = 0 and dX = 1 give Atan2 = 0; negated and minus
            ' 90 that is −90, and (−90 + 360) Mod 360 = 270. The negated Atan2 lies in [−180,
            ' 180], so after −90 and +360 the value is in [90, 450], and Mod 360 brings it into
            ' [0, 360).
            Dim bearing As Double = -Math.Atan2(dms3.Y - dms1.Y, dms3.X - dms1.X) * 180 / Math.PI
            bearing -= 90
            bearing = (bearing + 360) Mod 360
            g.ResetTransform()
            Using bearingBrush As New SolidBrush(_fontcolor)
                g.DrawString(bearing.ToString(Support.ResourceStrings.GetString(46928)) & Support.ResourceStrings.GetString(93048), _drawFont, bearingBrush, 30, _map.Height - 120)
            End Using
            g.ResetTransform()
            ' The distance text is the formatted number, a resource separator and the unit name. A
            ' series of resource-string replacements then rewrites parts of that text before
            ' drawing.
            Dim sLabel As String = distance.ToString(_labelFormat) & Support.ResourceStrings.GetString(11477) & _unit.ToString()
            sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93051), Support.ResourceStrings.GetString(93060))
            sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93069), Support.ResourceStrings.GetString(93078))
            sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93089), Support.ResourceStrings.GetString(93098))
            sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93109), Support.ResourceStrings.GetString(93109))
            sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93132), Support.ResourceStrings.GetString(93145))
            Using labelBrush As New SolidBrush(_fontcolor)
                ' The distance label's top is at Height − 150 − font setting. With Height 600 and
                ' setting 12 that is y = 438, while the bearing label is at y = 480.
                g.DrawString(sLabel, _drawFont, labelBrush, 30, _map.Height - 150 - Support.SettingsModule.Settings.CaractereAff)
            End Using

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Parses the decimal-degree strings from ToDecimalDegree into a Coordinate. The first part
    ''' becomes Y and the second becomes X, with the sign of X flipped.
    ''' </summary>
    Private Function GetGpsLatitudeLonfitudeFromStr(ByVal dms As IList(Of String)) As ESRI.ArcGIS.Mobile.Geometries.Coordinate
        Dim coords As New ESRI.ArcGIS.Mobile.Geometries.Coordinate
        Dim deg() As String
        Dim minslon As String = ""
        Dim minslat As String = ""
        For Each sdms As String In dms
            ' Each string is split on the resource separator. Only the last string's parts survive
            ' the loop, and every string needs at least two parts, or deg(1) throws; in MapPaint
            ' that exception is caught.
            deg = Split(sdms, Support.ResourceStrings.GetString(11477))
            minslat = deg(0)
            minslon = deg(1)
        Next
        minslon = Replace(minslon, Support.ResourceStrings.GetString(56085), Support.ResourceStrings.GetString(32686))
        minslat = Replace(minslat, Support.ResourceStrings.GetString(56085), Support.ResourceStrings.GetString(32686))
        ' The last character of each part is dropped before parsing. An empty list leaves both
        ' strings empty, and Substring with length −1 then throws.
        minslon = minslon.Substring(0, minslon.Length - 1)
        minslat = minslat.Substring(0, minslat.Length - 1)
        ' Val reads the leading numeric text and returns 0 when there is none. Dividing by −1
        ' flips the sign of the X value.
        coords.X = Val(minslon) / -1
        coords.Y = Val(minslat)
        Return coords
    End Function

#End Region

#Region " Local procedures"

    ''' <summary>
    ''' Draws a distance label rotated along the segment from init_coordinate to end_coordinate,
    ''' centred near its midpoint, on a plain Graphics.
    ''' </summary>
    Private Sub DrawLabel(ByVal meassure As Double, _
                                 ByVal init_coordinate As ESRI.ArcGIS.Mobile.Geometries.Coordinate, _
                                 ByVal end_coordinate As ESRI.ArcGIS.Mobile.Geometries.Coordinate, _
                                 ByVal g As Graphics)
        Dim angle As Single
        ' compute the polyline line angle
        angle = -Convert.ToSingle(Math.Atan2(end_coordinate.Y - init_coordinate.Y, end_coordinate.X - init_coordinate.X) * (180 / Math.PI))
        Dim p0 As ESRI.ArcGIS.Mobile.Geometries.Coordinate = init_coordinate.Clone()
        Dim p1 As ESRI.ArcGIS.Mobile.Geometries.Coordinate = end_coordinate.Clone()
        ' Folds the angle so the text is not drawn upside down. A segment at Atan2 = 45° gives
        ' −45, then 135, then 315. A segment at −45° gives 45, which is kept.
        If angle < 0 Then angle += 180
        If angle > 90 And angle < 180 Then angle += 180
        ' Convert.ToInt32 rounds half to even, so X values 10 and 13 give a midpoint X of 11.5,
        ' which rounds to 12.
        Dim midPoint As New ESRI.ArcGIS.Mobile.Geometries.Coordinate(Convert.ToInt32(0.5 * p0.X + 0.5 * p1.X), Convert.ToInt32(0.5 * p0.Y + 0.5 * p1.Y))
        Dim mapClientSize As Size = _map.Size
        ' translate the map graphic
        Dim pos As Point = _map.ToClient(midPoint)
        g.ResetTransform()
        g.TranslateTransform(pos.X, pos.Y)
        g.RotateTransform(angle)
        ' set the graphics high quality smoothing 
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        Dim sLabel As String = meassure.ToString(_labelFormat) & Support.ResourceStrings.GetString(11477) & _unit.ToString()
        sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93051), Support.ResourceStrings.GetString(93060))
        sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93069), Support.ResourceStrings.GetString(93078))
        sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93089), Support.ResourceStrings.GetString(93098))
        sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93109), Support.ResourceStrings.GetString(93109))
        sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93132), Support.ResourceStrings.GetString(93145))
        ' In the rotated frame the centred text sits at (−h, −h) from the midpoint, where h is the
        ' measured text height. This shifts the label off the line. A new brush is created on
        ' every call.
        g.DrawString(sLabel, _drawFont, New SolidBrush(_fontcolor), -g.MeasureString(sLabel, _drawFont).Height, -g.MeasureString(sLabel, _drawFont).Height, _textFormat)
    End Sub

    ''' <summary>
    ''' Same as the Graphics overload, but it draws on a MapSurface and adds the map's rotation
    ''' angle before folding.
    ''' </summary>
    Private Sub DrawLabel(ByVal meassure As Double, _
                             ByVal init_coordinate As ESRI.ArcGIS.Mobile.Geometries.Coordinate, _
                             ByVal end_coordinate As ESRI.ArcGIS.Mobile.Geometries.Coordinate, _
                             ByVal mapSurface As ESRI.ArcGIS.Mobile.MapSurface)
        Dim angle As Single
        ' compute the polyline line angle
        angle = -Convert.ToSingle(Math.Atan2(end_coordinate.Y - init_coordinate.Y, end_coordinate.X - init_coordinate.X) * (180 / Math.PI))
        Dim p0 As ESRI.ArcGIS.Mobile.Geometries.Coordinate = init_coordinate.Clone()
        Dim p1 As ESRI.ArcGIS.Mobile.Geometries.Coordinate = end_coordinate.Clone()
        angle += mapSurface.Map.RotationAngle
        If angle < 0 Then angle += 180
        If angle > 90 And angle < 180 Then angle += 180
        ' The extra fold covers angles pushed past 180 by the map rotation. For example, 60 plus a
        ' rotation of 150 gives 210, which becomes 30.
        If angle > 180 And angle < 270 Then angle -= 180
        Dim midPoint As New ESRI.ArcGIS.Mobile.Geometries.Coordinate(Convert.ToInt32(0.5 * p0.X + 0.5 * p1.X), Convert.ToInt32(0.5 * p0.Y + 0.5 * p1.Y))
        Dim mapClientSize As Size = _map.Size
        ' translate the map graphic
        Dim pos As Point = _map.ToClient(midPoint)
        mapSurface.Graphics.ResetTransform()
        mapSurface.Graphics.TranslateTransform(pos.X, pos.Y)
        mapSurface.Graphics.RotateTransform(angle)
        ' set the graphics high quality smoothing 
        mapSurface.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        mapSurface.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        Dim sLabel As String = meassure.ToString(_labelFormat) & Support.ResourceStrings.GetString(11477) & _unit.ToString()
        sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93051), Support.ResourceStrings.GetString(93060))
        sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93069), Support.ResourceStrings.GetString(93078))
        sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93089), Support.ResourceStrings.GetString(93098))
        sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93109), Support.ResourceStrings.GetString(93109))
        sLabel = sLabel.Replace(Support.ResourceStrings.GetString(93132), Support.ResourceStrings.GetString(93145))
        mapSurface.Graphics.DrawString(sLabel, _drawFont, New SolidBrush(_fontcolor), -mapSurface.Graphics.MeasureString(sLabel, _drawFont).Height, -mapSurface.Graphics.MeasureString(sLabel, _drawFont).Height, _textFormat)
    End Sub

    ''' <summary>
    ''' Returns the geodesic distance between two map-system coordinates in the requested unit. The
    ''' ellipsoid is set here on every call, so GeodesicCurve always sees the WGS84 axes.
    ''' </summary>
    Private Function ComputeDistance(ByVal _map As ESRI.ArcGIS.Mobile.WinForms.Map, _
                                    ByVal unit As ESRI.ArcGIS.Mobile.SpatialReferences.Unit, _
                                    ByVal coordinate1 As ESRI.ArcGIS.Mobile.Geometries.Coordinate, _
                                    ByVal coordinate2 As ESRI.ArcGIS.Mobile.Geometries.Coordinate) As Double
        Call SetEllipsoidParams(6378137.0, 6356752.31424518)
        Dim p1 As ESRI.ArcGIS.Mobile.Geometries.Coordinate = _map.SpatialReference.ToWgs84(coordinate1)
        Dim p2 As ESRI.ArcGIS.Mobile.Geometries.Coordinate = _map.SpatialReference.ToWgs84(coordinate2)
        Dim distance As Double = p1.Distance(p2)
        ' The geodesic result in meters replaces the planar value, so everything that follows
        ' works in meters.
        distance = GreatCircleDistance(p1, p2)
        distance = CDbl(ConvertUnits(distance, ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Meter, unit))
        Return distance
    End Function

    ''' <summary>
    ''' Flattening is (a − b) / a. For 6378137 and 6356752.31424518 this is 21384.68575482 / 6378137
    ''' ≈ 0.0033528, close to 1/298.257.
    ''' </summary>
    Private Sub SetEllipsoidParams(ByVal EarthRadius As Double, ByVal InvFlattening As Double)
        Me.EarthRadius = EarthRadius
        Me.InvFlattening = InvFlattening
        Me.Flattening = (Me.EarthRadius - Me.InvFlattening) / Me.EarthRadius
    End Sub

    ''' <summary>
    ''' There is no As clause, so the result is returned as Object, and callers apply CDbl. Units
    ''' are compared by reference with Is. When both units are the same object, the value is
    ''' returned untouched.
    ''' </summary>
    Private Function ConvertUnits(ByVal value As Double, ByVal unitFrom As ESRI.ArcGIS.Mobile.SpatialReferences.Unit, ByVal unitTo As ESRI.ArcGIS.Mobile.SpatialReferences.Unit)
        Dim unitName As String
        Try
            If unitFrom Is unitTo Then
                Return value
            End If

            unitName = unitFrom.ToString()

            ' The first stage scales the value into one of two base names by the listed factors
            ' (100, 1000, 5280, 3, 6076.115). If no case matches, unitName stays as unitFrom's own
            ' text.
            Select Case unitFrom.ToString()
                Case Support.ResourceStrings.GetString(93160)
                    unitName = Support.ResourceStrings.GetString(93160)
                Case Support.ResourceStrings.GetString(93171)
                    value = value * 100
                    unitName = Support.ResourceStrings.GetString(93160)
                Case Support.ResourceStrings.GetString(93192)
                    value = value * 1000
                    unitName = Support.ResourceStrings.GetString(93160)
                Case Support.ResourceStrings.GetString(93213)
                    value = value * 1000
                    unitName = Support.ResourceStrings.GetString(93160)
                Case Support.ResourceStrings.GetString(93089)
                    value = value * 5280
                    unitName = Support.ResourceStrings.GetString(93051)
                Case Support.ResourceStrings.GetString(93232)
                    value = value * 5280
                    unitName = Support.ResourceStrings.GetString(93051)
                Case Support.ResourceStrings.GetString(93069)
                    value = value * 3
                    unitName = Support.ResourceStrings.GetString(93051)
                Case Support.ResourceStrings.GetString(93247)
                    value *= 6076.115
                    unitName = Support.ResourceStrings.GetString(93051)
            End Select

            ' convert if unit are not the same
            Select Case unitName
                ' These are per-meter factors: Foot ×3.2808399, Kilometer ×0.001, NauticalMile
                ' ×0.000539956803. For example, 1000 with a Foot target gives 3280.8399. Degree,
                ' and any target not listed, leaves the value unchanged.
                Case Support.ResourceStrings.GetString(93160)
                    If unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Centimeter Then
                        Return value * 100
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Degree Then
                        Return value
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Foot Then
                        Return value * 3.2808399
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Inch Then
                        Return value * 3.2808399 * 12
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Kilometer Then
                        Return value * 0.001
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Mile Then
                        Return value * 0.000621371192
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Millimeter Then
                        Return value * 1000
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Yard Then
                        Return value * 1.0936133
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.NauticalMile Then
                        Return value * 0.000539956803
                    End If
                    Return value
                ' These are per-foot factors: Meter ×0.3048, Inch ×12, Mile ×0.000189393939. For
                ' example, 5280 with a Meter target gives 1609.344.
                Case Support.ResourceStrings.GetString(93051)
                    If unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Centimeter Then
                        Return value * 30.48
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Degree Then
                        Return value
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Foot Then
                        Return value
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Meter Then
                        Return value * 0.3048
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Inch Then
                        Return value * 12
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Kilometer Then
                        Return value * 0.0003048
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Mile Then
                        Return value * 0.000189393939
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Millimeter Then
                        Return value * 304.8
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.Yard Then
                        Return value * 0.333333333
                    ElseIf unitTo Is ESRI.ArcGIS.Mobile.SpatialReferences.Unit.NauticalMile Then
                        Return value * 0.000164578834
                    End If
                    Return value
                ' A base name matching neither group returns the value after first-stage scaling
                ' only.
                Case Else
                    Return value
            End Select
        Catch ex As Exception
            ' On any exception the value is returned as far as it had been scaled at that point.
            Return value
        End Try
    End Function

    ''' <summary>
    ''' Converts degrees to radians using π/180 and runs the geodesic solver. A NaN distance, which
    ''' is returned for coincident points, becomes 0, so the caller always gets a number.
    ''' </summary>
    Private Function GreatCircleDistance(ByVal p1 As ESRI.ArcGIS.Mobile.Geometries.Coordinate, ByVal p2 As ESRI.ArcGIS.Mobile.Geometries.Coordinate) As Double
        Dim distance As Double = 0
        Dim longitudePointFrom As Double = p1.X * 0.0174532925199433
        Dim latitudePointFrom As Double = p1.Y * 0.0174532925199433

        Dim longitudePointTo As Double = p2.X * 0.0174532925199433
        Dim latitudePointTo As Double = p2.Y * 0.0174532925199433
        Dim azimuth1, distanceInMeters, azimuth2 As Double

        GeodesicCurve(latitudePointFrom, longitudePointFrom, latitudePointTo, longitudePointTo, azimuth1, distanceInMeters, azimuth2)
        If Not Double.IsNaN(distanceInMeters) Then distance += distanceInMeters
        Return distance
    End Function

    ''' <summary>
    ''' Iterative inverse solution on the ellipsoid (Vincenty's form). It uses Flattening,
    ''' EarthRadius as a and InvFlattening as b, and all angles are in radians. The outputs are
    ''' returned through the ByRef parameters.
    ''' </summary>
    Private Sub GeodesicCurve(ByVal latitudePointFrom As Double, ByVal longitudePointFrom As Double, ByVal latitudePointTo As Double, ByVal longitudePointTo As Double, ByRef azimuth1 As Double, ByRef distance As Double, ByRef azimuth2 As Double)
        Dim L As Double = longitudePointTo - longitudePointFrom
        Dim U1 As Double = Math.Atan((1 - Flattening) * Math.Tan(latitudePointFrom))
        Dim U2 As Double = Math.Atan((1 - Flattening) * Math.Tan(latitudePointTo))
        Dim sinU1 As Double = Math.Sin(U1)
        Dim cosU1 As Double = Math.Cos(U1)
        Dim sinU2 As Double = Math.Sin(U2)
        Dim cosU2 As Double = Math.Cos(U2)

        Dim lambda As Double = L

        Const maxIter As Integer = 1000
        Dim iterLimit As Integer = maxIter
        Dim sinSigma, cosSigma, sigma, cosSqAlpha, cos2sigmaM, C, lambdaP, uSq, A, B, deltaSigma, s, initialBearing, finalBearing As Double

        ' Iterates lambda until two successive values differ by at most 1e-12 or the pass limit is
        ' reached. Because of AndAlso, the counter is decremented only on passes that have not
        ' converged, so it reaches 0 after 1000 such passes.
        Do
            Dim sinLambdaInner As Double = Math.Sin(lambda)
            Dim cosLambdaInner As Double = Math.Cos(lambda)
            sinSigma = Math.Sqrt(cosU2 * sinLambdaInner * (cosU2 * sinLambdaInner) + (cosU1 * sinU2 - sinU1 * cosU2 * cosLambdaInner) * (cosU1 * sinU2 - sinU1 * cosU2 * cosLambdaInner))

            ' A zero sinSigma, as with identical points, would divide by zero below, so every
            ' output is set to NaN instead.
            If sinSigma = 0 Then
                distance = Double.NaN
                azimuth1 = Double.NaN
                azimuth2 = Double.NaN
                Exit Sub
            End If

            cosSigma = sinU1 * sinU2 + cosU1 * cosU2 * cosLambdaInner
            sigma = Math.Atan2(sinSigma, cosSigma)
            Dim sinAlphaInner As Double = cosU1 * cosU2 * sinLambdaInner / sinSigma
            cosSqAlpha = 1 - sinAlphaInner * sinAlphaInner

            cos2sigmaM = cosSigma - 2 * sinU1 * sinU2 / cosSqAlpha
            ' When cosSqAlpha is 0, as with both points on the equator, the division yields NaN or
            ' Infinity. The term is set to 0 in that case.
            If Double.IsNaN(cos2sigmaM) OrElse Double.IsInfinity(cos2sigmaM) Then
                cos2sigmaM = 0
            End If
            C = Flattening / 16 * cosSqAlpha * (4 + Flattening * (4 - 3 * cosSqAlpha))
            lambdaP = lambda
            lambda = L + _
                     (1 - C) * Flattening * sinAlphaInner * _
                     (sigma + C * sinSigma * (cos2sigmaM + C * cosSigma * (-1 + 2 * cos2sigmaM * cos2sigmaM)))
        Loop While Math.Abs(lambda - lambdaP) > 0.000000000001 AndAlso System.Threading.Interlocked.Decrement(iterLimit) > 0

        ' If the loop did not converge, the code falls back to the spherical law of cosines with a
        ' mean radius of (a + b) / 2 ≈ 6367444.657 m. It also computes the initial bearing. No
        ' final azimuth is available in this case, so azimuth2 is NaN.
        If iterLimit = 0 Then
            Dim meanRadius As Double = (EarthRadius + InvFlattening) / 2
            Dim dist As Double = Math.Acos((Math.Sin(latitudePointFrom) * Math.Sin(latitudePointTo)) + (Math.Cos(latitudePointFrom) * Math.Cos(latitudePointTo) * Math.Cos(longitudePointTo - longitudePointFrom))) * meanRadius

            Dim rho As Double = longitudePointTo - longitudePointFrom
            Dim x As Double = Math.Sin(rho) * Math.Cos(latitudePointTo)
            Dim y As Double = (Math.Cos(latitudePointFrom) * Math.Sin(latitudePointTo)) - (Math.Sin(latitudePointFrom) * Math.Cos(latitudePointTo) * Math.Cos(rho))
            Dim rotation As Double = Math.Atan2(x, y)
            azimuth1 = rotation
            distance = dist
            azimuth2 = Double.NaN
        Else
            ' uSq = cos²α·(a² − b²)/b² feeds the series terms A and B. The distance is s = b·A·(σ
            ' − Δσ), in meters because a and b are in meters.
            uSq = cosSqAlpha * (EarthRadius * EarthRadius - InvFlattening * InvFlattening) / (InvFlattening * InvFlattening)
            A = 1.0 + uSq / 16384.0 * (4096.0 + uSq * (-768.0 + uSq * (320.0 - 175.0 * uSq)))
            B = uSq / 1024.0 * (256.0 + uSq * (-128.0 + uSq * (74.0 - 47.0 * uSq)))
            deltaSigma = B * sinSigma * (cos2sigmaM + B / 4.0 * (cosSigma * (-1 + 2 * cos2sigmaM * cos2sigmaM) - B / 6.0 * cos2sigmaM * (-3 + 4 * sinSigma * sinSigma) * (-3 + 4 * cos2sigmaM * cos2sigmaM)))

            s = InvFlattening * A * (sigma - deltaSigma)
            initialBearing = Math.Atan2(cosU2 * Math.Sin(lambda), cosU1 * sinU2 - sinU1 * cosU2 * Math.Cos(lambda))
            finalBearing = Math.Atan2(cosU1 * Math.Sin(lambda), cosU1 * sinU2 * Math.Cos(lambda) - sinU1 * cosU2)
            azimuth1 = initialBearing
            distance = s
            azimuth2 = finalBearing
        End If
    End Sub

#End Region

#Region "IDisposable Support"

    ' IDisposable

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Cleanup runs at most once. When disposing, it detaches the GPS handler and removes and
        ' disposes the graphic layer. The layer check also protects the _map access, because the
        ' constructor sets both together.
        If Not Me.disposed Then
            If disposing Then
                If _serialPortConnection IsNot Nothing Then
                    RemoveHandler _serialPortConnection.GpsChanged, AddressOf OnGpsChanged
                End If
                If _mapGraphicLayer IsNot Nothing Then
                    _map.MapGraphicLayers.Remove(_mapGraphicLayer)
                    _mapGraphicLayer.Dispose()
                End If
            End If
            _target_coor = Nothing
            _serialPortConnection = Nothing
            GC.Collect()
        End If
        Me.disposed = True
    End Sub

#Region " IDisposable Support "

    ''' <summary>
    ''' Runs the full cleanup and suppresses finalization for this instance.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
End Namespace
