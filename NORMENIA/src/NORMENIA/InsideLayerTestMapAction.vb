Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries.Coordinate
Namespace NORMENIA
''' <summary>
''' Map action that reports in ErrorLabel whether a tap touches any line or area feature in
''' ListOfFeatureSources.
''' </summary>
Public Class InsideLayerTestMapAction
    Inherits ESRI.ArcGIS.Mobile.WinForms.MapAction
    Public Property ListOfFeatureSources As List(Of FeatureSource)
    Public Property ErrorLabel As Label
    Protected Overrides Sub OnMapMouseDown(e As ESRI.ArcGIS.Mobile.MapMouseEventArgs)
        MyBase.OnMapMouseDown(e)
        TestDataAtLocation(e.MapCoordinate)
    End Sub

    Private Sub TestDataAtLocation(pt As Coordinate)
        Dim anyTrue As Boolean
        'getting features at the clicked point
        If ListOfFeatureSources Is Nothing OrElse ListOfFeatureSources.Count = 0 Then
            ' With no sources the label keeps its previous text.
            Return
        End If
        anyTrue = False
        Dim point As New ESRI.ArcGIS.Mobile.Geometries.Point(pt)
            For Each source As FeatureSource In ListOfFeatureSources
                ' Point layers are skipped; only line and area layers count.
                If source.GeometryType <> GeometryType.Polyline And source.GeometryType <> GeometryType.Polygon Then
                    Continue For
                End If
                Dim intersectFilter As QueryFilter = New QueryFilter(point, GeometricRelationshipType.Intersection)
                Dim features = source.GetDataTable(intersectFilter)
                If features.Rows.Count > 0 Then
                    anyTrue = True
                    ' One hit is enough, so the remaining sources are not queried.
                    Exit For
                End If
            Next


        If anyTrue = True Then
            ' ErrorLabel must be assigned before the first tap. A hit clears the label rather than
            ' showing text.
            ErrorLabel.Text = "" 'GPS Point in Polygon Layer
        Else
            ErrorLabel.Text = "GPS Point not in Polygon Feature"
        End If

    End Sub

End Class
End Namespace
