' Lets the user draw polyline features in one of two modes. In direct mode each tap adds a vertex,
' and the preview trails a segment to the cursor. In cursor mode a tap or left-button drag only
' places a pending waypoint offset to the right. The confirm button commits that waypoint, and the
' finish button appears once two vertices exist. FinishCapture raises SetValues for attributes or
' cancel, then stores the line and restarts. Deactivation discards an unfinished line and hides
' and releases both buttons.
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports System.Drawing

Namespace NORMENIA
Public Class AddPolylineMapAction
    Inherits ESRI.ArcGIS.Mobile.WinForms.MapAction

    Private _Capture As MobilePolylineCapture
    Private WithEvents _btnConfirmPoint As Button
    Private WithEvents _btnFinishCapture As Button
    Private _currentWayPoint As Coordinate
    Private _useCursor As Boolean
    ''' <summary>
    ''' The offset is converted to map units through Map.ToMap each time it is used, so it stays 70
    ''' screen pixels at any zoom.
    ''' </summary>
    Private Const _PointTolerance As Double = 70 'pixels

    Public Sub New(ByVal featureSource As FeatureSource, ByVal map As ESRI.ArcGIS.Mobile.WinForms.Map)
        _Capture = New MobilePolylineCapture(featureSource, map)
        AddHandler _Capture.DrawCaptureEvent, AddressOf Me.DrawCapture
        _Capture.StartCapture()
    End Sub

    ''' <summary>
    ''' Only this overload sets cursor mode and the buttons. With the other overload both buttons
    ''' stay Nothing and taps add vertices directly.
    ''' </summary>
    Public Sub New(ByVal featureSource As FeatureSource, ByVal map As ESRI.ArcGIS.Mobile.WinForms.Map, ByVal useCursor As Boolean, ByVal btnConfirmPoint As Button, ByVal btnFinishCapture As Button)
        _Capture = New MobilePolylineCapture(featureSource, map)
        AddHandler _Capture.DrawCaptureEvent, AddressOf Me.DrawCapture
        _Capture.StartCapture()
        _useCursor = useCursor
        Me._btnConfirmPoint = btnConfirmPoint
        Me._btnFinishCapture = btnFinishCapture
    End Sub

    Public Sub CancelCapture()
        _Capture.CancelCapture()
    End Sub

    Protected Sub DrawCapture(ByVal mapSurface As MapSurface)
        Dim polyline As Polyline = CType(_Capture.GetPolyline.Clone, Polyline)
        ' In cursor mode, committed vertices get size-3 red dots and the pending waypoint a size-5
        ' dot, and no segment is drawn to the cursor.
        If _useCursor Then
            ' Draw exising points
            For Each part As ESRI.ArcGIS.Mobile.Geometries.CoordinateCollection In polyline.Parts
                For Each coordinate As ESRI.ArcGIS.Mobile.Geometries.Coordinate In part
                    mapSurface.DrawPoint(Pens.Red, CType(Brushes.Red, SolidBrush), 3, coordinate)
                Next
            Next

            ' Draw current point position
            If _currentWayPoint IsNot Nothing Then
                mapSurface.DrawPoint(Pens.Red, CType(Brushes.Red, SolidBrush), 5, _currentWayPoint)
            End If
        Else
            If _Capture.CurrentMouseCoordinate IsNot Nothing Then
                ' The cursor coordinate is appended to the clone only, giving a rubber-band
                ' segment from the last vertex to the cursor.
                polyline.AddCoordinate(_Capture.CurrentMouseCoordinate)
            End If
        End If
        mapSurface.DrawPolyline(Pens.DarkBlue, polyline)
    End Sub

    Protected Overrides Sub OnMapMouseDown(ByVal e As ESRI.ArcGIS.Mobile.MapMouseEventArgs)
        Me.Map.Focus()

        If e.MapCoordinate Is Nothing Then Exit Sub

        Me.ActionInProgress = True
        If _useCursor Then
            ' For example, if ToMap(70) returns 35 map units, a tap at X = 1000 gives a pending
            ' waypoint at X = 1035 with Y unchanged. Nothing joins the line until confirm is
            ' pressed.
            Dim p1 = Me.Map.ToMap(_PointTolerance)
            Dim currentPoint = e.MapCoordinate
            currentPoint.Offset(p1, 0)
            _currentWayPoint = currentPoint
            Me._btnConfirmPoint.Visible = True
        Else
            _Capture.AddPointToPolyline(e.MapCoordinate)
        End If

    End Sub

    Protected Overrides Sub OnMapMouseMove(ByVal e As ESRI.ArcGIS.Mobile.MapMouseEventArgs)
        MyBase.OnMapMouseMove(e)

        'Exit if we are no using the current point position.
        If Not _useCursor Then Exit Sub

        ' Only drags with the left button held move the pending waypoint; plain hover is ignored.
        If (e.Button And MouseButtons.Left) <> System.Windows.Forms.MouseButtons.Left Then Exit Sub

        Dim p1 = Me.Map.ToMap(_PointTolerance)
        Dim currentPoint = e.MapCoordinate

        'Adding offset to detect better the nearest point.
        '*****
        'If this action is active the user tends to center the cursor in the desired
        'location. This added offset helps in this sense.
        currentPoint.Offset(p1, 0)


        'Update the current point position
        _currentWayPoint = currentPoint
        Me._btnConfirmPoint.Visible = True
    End Sub

    Private Sub _btnConfirmPoint_Click(sender As Object, e As EventArgs) Handles _btnConfirmPoint.Click
        If _currentWayPoint Is Nothing OrElse _currentWayPoint.IsEmpty Then Exit Sub
        _Capture.AddPointToPolyline(_currentWayPoint)

        ' This counts vertices across all parts, so the finish button appears once the second
        ' confirmed point brings the count to 2.
        Me._btnFinishCapture.Visible = _Capture.GetPolyline.Parts.SelectMany(Function(part) part).Count >= 2
        ' Clearing the waypoint and hiding confirm stops the same point from being added twice.
        _currentWayPoint = Nothing
        Me._btnConfirmPoint.Visible = False
    End Sub

    Private Sub _btnFinishCapture_Click(sender As Object, e As EventArgs) Handles _btnFinishCapture.Click
        FinishCapture()
    End Sub

    Public Event SetValues(ByVal sender As Object, ByVal values As MobilePolylineCapture.SetValuesEventArgs)

    ''' <summary>
    ''' A double-click only runs the base behaviour; a line is finished solely through the finish
    ''' button.
    ''' </summary>
    Protected Overrides Sub OnMapDoubleClick(ByVal e As System.EventArgs)
        MyBase.OnMapDoubleClick(e)

    End Sub

    Private Sub FinishCapture()
        Dim setValueArgs As New MobilePolylineCapture.SetValuesEventArgs
        RaiseEvent SetValues(Me, setValueArgs)
        If setValueArgs.cancel Then
            _Capture.CancelCapture()
        Else
            _Capture.StopCapture(setValueArgs.values)
            _Capture.StartCapture()
        End If

        ' The reset runs on both branches, so no stale waypoint or finish button carries into the
        ' next line.
        _currentWayPoint = Nothing
        Me._btnFinishCapture.Visible = False
    End Sub

    Protected Overrides Sub OnMapMouseUp(ByVal e As ESRI.ArcGIS.Mobile.MapMouseEventArgs)
        MyBase.OnMapMouseUp(e)
    End Sub

    Private Sub MapControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnMapKeyDown(e)
    End Sub

    Protected Overrides Sub OnActiveChanged(ByVal active As Boolean)
        If active Then
            AddHandler Me.Map.KeyDown, AddressOf Me.MapControl_KeyDown
        Else
            RemoveHandler Me.Map.KeyDown, AddressOf Me.MapControl_KeyDown
            ' Any partly captured line is discarded when the tool is switched off.
            CancelCapture()
            If Me._btnConfirmPoint IsNot Nothing Then Me._btnConfirmPoint.Visible = False
            If Me._btnFinishCapture IsNot Nothing Then Me._btnFinishCapture.Visible = False
            ' Assigning Nothing to the WithEvents fields detaches their Click handlers, so the
            ' buttons stop driving this action while it is inactive.
            Me._btnFinishCapture = Nothing
            Me._btnConfirmPoint = Nothing
            Try : Me.Map.Invalidate() : Catch ex As Exception : End Try
        End If

        MyBase.OnActiveChanged(active)
    End Sub

End Class
End Namespace
