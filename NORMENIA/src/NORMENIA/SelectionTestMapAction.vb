Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile
Imports System.Drawing
Imports ESRI.ArcGIS.Mobile.WinForms

Namespace NORMENIA
''' <summary>
''' On each tap, draws every line or area feature within SearchRadius of the point onto the graphic
''' layer given to the constructor.
''' </summary>
Public Class SelectionTestMapAction
    Inherits ESRI.ArcGIS.Mobile.WinForms.MapAction
    Private _graphicLayer As MapGraphicLayer = New MapGraphicLayer("")
    Public Property ListOfFeatureSources As List(Of FeatureSource)
    ''' <summary>
    ''' Buffer distance around the tapped point, in the map's coordinate units.
    ''' </summary>
    Public Property SearchRadius As Double = 20
    Public Property HighlighColor As Color = Color.Aqua
    Public Property ValueLabel As Label
    Public Sub New(mapGraphicLayer As MapGraphicLayer)
        _graphicLayer = mapGraphicLayer
    End Sub
    Protected Overrides Sub OnMapMouseDown(e As ESRI.ArcGIS.Mobile.MapMouseEventArgs)
        MyBase.OnMapMouseDown(e)
        TestDataAtLocation(e.MapCoordinate)
    End Sub

    Private Sub TestDataAtLocation(pt As Coordinate)
        If _graphicLayer Is Nothing OrElse ListOfFeatureSources Is Nothing OrElse ListOfFeatureSources.Count = 0 Then Return
        ' Earlier highlights are cleared on every tap, so only the latest selection shows. The
        ' early return above leaves them in place.
        _graphicLayer.Graphics.Clear()
        'getting features at the clicked point
        Dim Polygon As Polygon = New ESRI.ArcGIS.Mobile.Geometries.Point(pt).BufferGeometry(SearchRadius)
        For Each source As FeatureSource In ListOfFeatureSources

            If (source.GeometryType <> GeometryType.Polyline And source.GeometryType <> GeometryType.Polygon) Then
                Continue For
            End If

            ' The query area is the buffer, so features near the tap are found as well as those
            ' under it.
            Dim intersectFilter As QueryFilter = New QueryFilter(Polygon, GeometricRelationshipType.Intersection)
            Dim features = source.GetDataTable(intersectFilter)
            For Each itemslocated As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataRow In features.Rows
                _graphicLayer.Graphics.Add(New MapGraphic() With _
                    {
                        .Geometry = itemslocated.Geometry,
                        .Symbol = LayerSymbol(source.GeometryType)
                    })
                If ValueLabel IsNot Nothing Then

                    ' With several hits, the label ends up showing the first column of the last
                    ' feature found.
                    ValueLabel.Text = itemslocated.ItemArray(0).ToString
                End If

            Next

        Next
    End Sub

    'find the appropriate symbol based on layer GeometryType
    Private Function LayerSymbol(ByVal type As GeometryType) As Symbol
        If type = GeometryType.Polyline Then
            Return New LineSymbol(Color.Pink, 2)
        Else
            ' Fill uses alpha 200 and the outline is fully opaque, both in HighlighColor. Lines
            ' are always drawn in pink.
            Return New SimpleFillSymbol(Color.FromArgb(200, HighlighColor), Color.FromArgb(255, HighlighColor), 2)
        End If
    End Function

End Class
End Namespace
