Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.Geometries

Namespace NORMENIA
Public Class MobileGpsPolygonCapture
    Inherits MobileGpsCapture

    Private pointCapture As MobilePolygonCapture

    Public Event SetValues(ByVal sender As Object, ByVal values As MobilePolygonCapture.SetValuesEventArgs)


    ' Create the new mobile gps point capture from an mobile gps instance and feature class manager.
    Sub New(ByVal mobileGPS As NORMENIA.MobileGPS, ByRef featureSource As FeatureCaching.FeatureSource, Optional ByVal captureInterval As Integer = 5)
        ' Call base constructor
        MyBase.New(mobileGPS, captureInterval)

        ' Create polygon capture object
        pointCapture = New MobilePolygonCapture(featureSource, mobileGPS.Map)
        ' The capture library calls DrawCapture when it redraws the in-progress polygon.
        AddHandler pointCapture.DrawCaptureEvent, AddressOf Me.DrawCapture
    End Sub

    Public Overrides Sub OnTick()
        ' Every tick adds the current GPS position as a vertex.
        pointCapture.AddPointToPolygon(_mobileGPS.GetCoordinate)
    End Sub

    ' Polygons needs special on start
    Public Overrides Sub OnStartCapture()
        pointCapture.StartCapture()
    End Sub

    Public Overrides Sub OnStopCapture()
        ' Raise the event
        Dim setValuesArgs As New MobilePolygonCapture.SetValuesEventArgs
        ' Raised before StopCapture so subscribers can fill setValuesArgs.values, which are stored
        ' with the finished polygon.
        RaiseEvent SetValues(Me, setValuesArgs)

        pointCapture.StopCapture(setValuesArgs.values)
    End Sub

    '' Add pen and brush instance of correct colors to make nicer drawing:)
    Dim brush As New SolidBrush(Color.Red)

    Protected Sub DrawCapture(ByVal mapSurface As MapSurface)
        '' The polygon transitionally reflects the current state of the polygon
        Dim polygon As Polygon = pointCapture.GetPolygon
        ' Works on a clone so the live GPS vertex is drawn but never added to the captured
        ' polygon.
        Dim clonedPolygon As Polygon = polygon.Clone

        '' In case the user is not pausing the capture we need to add a coordinate
        '' reflecting the moving user
        If Not Paused Then clonedPolygon.AddCoordinate(_mobileGPS.GetCoordinate)

        '' Draw capture
        mapSurface.DrawPolygon(Pens.DarkBlue, brush, clonedPolygon)
    End Sub
End Class
End Namespace
