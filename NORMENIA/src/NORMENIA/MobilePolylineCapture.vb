Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.Geometries

Namespace NORMENIA
''' <summary>
''' Builds a line vertex by vertex between StartCapture and StopCapture, and stores it as a new
''' feature of the feature source. The line in progress is drawn by the DrawCaptureEvent
''' subscriber.
''' </summary>
Public Class MobilePolylineCapture
    Inherits MobileCapture

    ' Class to send value(s) from user back to subscriber
    Public Class SetValuesEventArgs
        Inherits EventArgs

        ' Set by the subscriber to drop the line instead of storing it
        Public cancel As Boolean
        ' One slot per column of the feature source, in column order
        Public values() As Object
    End Class

    Private _polyline As New Polyline
    Private _isCapturing As Boolean

    Public Sub New(ByVal featureSource As FeatureSource, ByVal map As Map)
        MyBase.New(featureSource, map)
    End Sub

    ''' <summary>
    ''' Begins a new, empty line.
    ''' </summary>
    Public Sub StartCapture()
        _polyline = New Polyline
        _isCapturing = True
        BeginSketch()
    End Sub

    ''' <summary>
    ''' Adds a vertex at the end of the line. After a stop or a cancel, the next vertex begins a
    ''' new line. A position that could not be had adds nothing.
    ''' </summary>
    Public Sub AddPointToPolyline(ByVal coordinate As Coordinate)
        If coordinate Is Nothing OrElse coordinate.IsEmpty Then Exit Sub
        If Not _isCapturing Then StartCapture()
        _polyline.AddCoordinate(coordinate)
        RedrawMap()
    End Sub

    ''' <summary>
    ''' The line in progress (not a copy: callers that add to it for drawing clone it first).
    ''' </summary>
    Public Function GetPolyline() As Polyline
        Return _polyline
    End Function

    ''' <summary>
    ''' Ends the line and stores it with the values. A line needs two vertices; with fewer,
    ''' nothing is stored.
    ''' </summary>
    Public Sub StopCapture(ByVal values() As Object)
        If _isCapturing AndAlso _polyline.Parts.SelectMany(Function(part) part).Count >= 2 Then
            SaveFeature(_polyline, values)
        End If
        _isCapturing = False
        _polyline = New Polyline
        EndSketch()
    End Sub

    ''' <summary>
    ''' Drops the line in progress without storing it.
    ''' </summary>
    Public Sub CancelCapture()
        _isCapturing = False
        _polyline = New Polyline
        EndSketch()
    End Sub
End Class
End Namespace
