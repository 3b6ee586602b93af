' Lets the user draw polygon features on the map by tapping vertices and double-clicking to save.
' The constructor wires the capture's draw event to DrawCapture and starts capturing at once. Each
' tap with a map coordinate appends a vertex, and DrawCapture redraws the outline with the cursor
' as a trailing vertex. A double-click raises SetValues so the host can supply attribute values or
' cancel before the shape is stored and a new capture begins.
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports System.Drawing

Namespace NORMENIA
Public Class AddPolygonMapAction
    Inherits ESRI.ArcGIS.Mobile.WinForms.MapAction

    Private _Capture As MobilePolygonCapture
    ''' <summary>
    ''' The transparent fill means the preview shows only the dark blue outline.
    ''' </summary>
    Private _BlankBrush As New SolidBrush(Color.Transparent)

    Public Sub New(ByVal featureSource As FeatureSource, ByVal map As ESRI.ArcGIS.Mobile.WinForms.Map)
        _Capture = New MobilePolygonCapture(featureSource, map)
        AddHandler _Capture.DrawCaptureEvent, AddressOf Me.DrawCapture
        _Capture.StartCapture()
    End Sub

    Protected Sub DrawCapture(ByVal mapSurface As MapSurface)
        ' This works on a clone, so the cursor vertex added below is only drawn and never enters
        ' the polygon held by the capture.
        Dim polygon As Polygon = CType(_Capture.GetPolygon.Clone, Polygon)
        If _Capture.CurrentMouseCoordinate IsNot Nothing Then
            polygon.AddCoordinate(_Capture.CurrentMouseCoordinate)
        End If
        mapSurface.DrawPolygon(Pens.DarkBlue, _BlankBrush, polygon)
    End Sub

    Public Sub CancelCapture()
        _Capture.CancelCapture()
    End Sub

    Protected Overrides Sub OnMapMouseDown(ByVal e As ESRI.ArcGIS.Mobile.MapMouseEventArgs)
        Me.Map.Focus()

        ' When the event carries no map coordinate, the tap is ignored and no vertex is added.
        If e.MapCoordinate Is Nothing Then Exit Sub

        Me.ActionInProgress = True

        _Capture.AddPointToPolygon(e.MapCoordinate)

    End Sub

    Public Event SetValues(ByVal sender As Object, ByVal values As MobilePolygonCapture.SetValuesEventArgs)

    Protected Overrides Sub OnMapDoubleClick(ByVal e As System.EventArgs)
        MyBase.OnMapDoubleClick(e)

        Dim setValueArgs As New MobilePolygonCapture.SetValuesEventArgs
        ' Handlers run synchronously here, so cancel and values are already set when they are
        ' checked below. Restarting after StopCapture lets the next polygon begin without
        ' reactivating the tool.
        RaiseEvent SetValues(Me, setValueArgs)
        If setValueArgs.cancel Then
            _Capture.CancelCapture()
        Else
            _Capture.StopCapture(setValueArgs.values)
            _Capture.StartCapture()
        End If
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
            ' The redraw clears the preview, and any exception from it is swallowed so the base
            ' class is still notified.
            Try : Me.Map.Invalidate() : Catch ex As Exception : End Try
        End If

        MyBase.OnActiveChanged(active)
    End Sub

End Class
End Namespace
