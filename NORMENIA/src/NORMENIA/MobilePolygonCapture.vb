Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.Geometries

Namespace NORMENIA
''' <summary>
''' Builds a polygon vertex by vertex between StartCapture and StopCapture, and stores it as a new
''' feature of the feature source. The polygon in progress is drawn by the DrawCaptureEvent
''' subscriber.
''' </summary>
Public Class MobilePolygonCapture
    Inherits MobileCapture

    ' Class to send value(s) from user back to subscriber
    Public Class SetValuesEventArgs
        Inherits EventArgs

        ' Set by the subscriber to drop the polygon instead of storing it
        Public cancel As Boolean
        ' One slot per column of the feature source, in column order
        Public values() As Object
    End Class

    Private _polygon As New Polygon
    Private _isCapturing As Boolean

    Public Sub New(ByVal featureSource As FeatureSource, ByVal map As Map)
        MyBase.New(featureSource, map)
    End Sub

    ''' <summary>
    ''' Begins a new, empty polygon.
    ''' </summary>
    Public Sub StartCapture()
        _polygon = New Polygon
        _isCapturing = True
        BeginSketch()
    End Sub

    ''' <summary>
    ''' Adds a vertex to the outline. After a stop or a cancel, the next vertex begins a new
    ''' polygon. A position that could not be had adds nothing.
    ''' </summary>
    Public Sub AddPointToPolygon(ByVal coordinate As Coordinate)
        If coordinate Is Nothing OrElse coordinate.IsEmpty Then Exit Sub
        If Not _isCapturing Then StartCapture()
        _polygon.AddCoordinate(coordinate)
        RedrawMap()
    End Sub

    ''' <summary>
    ''' The polygon in progress, outline left open (not a copy: callers that add to it for drawing
    ''' clone it first).
    ''' </summary>
    Public Function GetPolygon() As Polygon
        Return _polygon
    End Function

    ''' <summary>
    ''' Ends the polygon and stores it with the values, its outline closed on the first vertex. A
    ''' polygon needs three vertices; with fewer, nothing is stored.
    ''' </summary>
    Public Sub StopCapture(ByVal values() As Object)
        If _isCapturing AndAlso _polygon.PartCount > 0 AndAlso _polygon.Parts(0).Count >= 3 Then
            Dim ring As CoordinateCollection = _polygon.Parts(0)
            Dim first As Coordinate = ring(0)
            Dim last As Coordinate = ring(ring.Count - 1)
            If first.X <> last.X OrElse first.Y <> last.Y Then ring.Add(CType(first.Clone, Coordinate))
            SaveFeature(_polygon, values)
        End If
        _isCapturing = False
        _polygon = New Polygon
        EndSketch()
    End Sub

    ''' <summary>
    ''' Drops the polygon in progress without storing it.
    ''' </summary>
    Public Sub CancelCapture()
        _isCapturing = False
        _polygon = New Polygon
        EndSketch()
    End Sub
End Class
End Namespace
