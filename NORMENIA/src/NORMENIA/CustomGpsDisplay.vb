' Extends the GPS display so it keeps the ten most recent GPS fixes as map coordinates, converted
' whenever the GPS changes and a connection is set. Trail painting first runs the base
' breadcrumbs, then returns early when fewer than two points are held or the map is invalid.
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Gps
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.FeatureCaching

Namespace NORMENIA
Public Class CustomGpsDisplay
    Inherits GpsDisplay

    Private myCollection As Queue(Of Coordinate) = New Queue(Of Coordinate)

    Private myLineSymbol As LineSymbol = New LineSymbol(Color.Magenta, 4)

    Protected Overrides Sub OnGpsChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnGpsChanged(sender, e)

        ' Get the x/y coordinate.
        Dim c As Coordinate = New Coordinate

        If Not Me.GpsConnection Is Nothing Then
            Map.SpatialReference.FromGps(GpsConnection.Longitude, GpsConnection.Latitude, c)

            myCollection.Enqueue(c)

            ' The queue is bounded, so the eleventh point pushes out the oldest and at most ten
            ' remain.
            If (myCollection.Count > 10) Then
                myCollection.Dequeue()
            End If
        End If

    End Sub

    Protected Overrides Sub PaintTrail(ByVal mapSurface As MapSurface)
        MyBase.PaintTrail(mapSurface) ' Do this to get the breadcrumbs working.
        If myCollection.Count < 2 Or Not Me.Map.IsValid Then
            Return
        End If
    End Sub
End Class
End Namespace
