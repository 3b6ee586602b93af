Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.Geometries

Namespace NORMENIA
''' <summary>
''' Base class of the captures that store new features of one feature source. It holds the data
''' table the new rows go into and the map they are drawn on. While a sketch is in progress it
''' follows the mouse over the map and raises DrawCaptureEvent on every map paint.
''' </summary>
Public MustInherit Class MobileCapture

    Protected ReadOnly _featureDataTable As FeatureDataTable
    Protected ReadOnly _map As Map

    Private _currentMouseCoordinate As Coordinate
    Private _isSketching As Boolean

    ' Raised on every paint of the map while a sketch is in progress, so the subscriber draws it.
    Public Event DrawCaptureEvent(ByVal mapSurface As MapSurface)

    Public Sub New(ByVal featureSource As FeatureSource, ByVal map As Map)
        Me._map = map
        ' Only the schema is needed: the capture adds rows and never reads the stored ones, so the
        ' table is fetched empty.
        Me._featureDataTable = featureSource.GetDataTable(New QueryFilter("1 = 0"))
    End Sub

    Public ReadOnly Property FeatureSource() As FeatureSource
        Get
            Return Me._featureDataTable.FeatureSource
        End Get
    End Property

    ''' <summary>
    ''' The map coordinate under the mouse during the sketch, or Nothing before the mouse has moved
    ''' over the map.
    ''' </summary>
    Public ReadOnly Property CurrentMouseCoordinate() As Coordinate
        Get
            Return _currentMouseCoordinate
        End Get
    End Property

    ''' <summary>
    ''' Starts following the map's paints and mouse moves. Calling it again while sketching does
    ''' nothing, so the handlers are never added twice.
    ''' </summary>
    Protected Sub BeginSketch()
        If _isSketching Then Return
        AddHandler _map.MapPaint, AddressOf Me.Map_MapPaint
        AddHandler _map.MouseMove, AddressOf Me.Map_MouseMove
        _isSketching = True
        RedrawMap()
    End Sub

    ''' <summary>
    ''' Stops following the map and repaints it, which erases the sketch.
    ''' </summary>
    Protected Sub EndSketch()
        If Not _isSketching Then Return
        RemoveHandler _map.MapPaint, AddressOf Me.Map_MapPaint
        RemoveHandler _map.MouseMove, AddressOf Me.Map_MouseMove
        _isSketching = False
        _currentMouseCoordinate = Nothing
        RedrawMap()
    End Sub

    Protected Sub RedrawMap()
        Try : _map.Invalidate() : Catch ex As Exception : End Try
    End Sub

    ''' <summary>
    ''' Stores the geometry as a new row of the feature source. values() holds one slot per
    ''' attribute column, in column order (the id, the shape and the global id, which the cache
    ''' sets, are not attribute columns); slots left Nothing leave their column empty.
    ''' </summary>
    Protected Sub SaveFeature(ByVal geometry As Geometry, ByVal values() As Object)
        Dim record As FeatureDataRow = Me._featureDataTable.NewRow
        If values IsNot Nothing Then
            Dim slot As Integer = 0
            For i As Integer = 0 To Me._featureDataTable.Columns.Count - 1
                If i = Me._featureDataTable.FidColumnIndex OrElse i = Me._featureDataTable.GeometryColumnIndex OrElse i = Me._featureDataTable.GlobalIdColumnIndex Then Continue For
                If slot >= values.Length Then Exit For
                If values(slot) IsNot Nothing Then record(i) = values(slot)
                slot += 1
            Next
        End If

        Me._featureDataTable.Rows.Add(record)
        record.Geometry = geometry

        'save the external datatable to the feature source
        Me._featureDataTable.SaveInFeatureSource()
        Me._featureDataTable.AcceptChanges()
    End Sub

    Private Sub Map_MapPaint(ByVal sender As Object, ByVal e As MapPaintEventArgs)
        RaiseEvent DrawCaptureEvent(e.MapSurface)
    End Sub

    Private Sub Map_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        _currentMouseCoordinate = _map.ToMap(e.Location)
        ' The line to the mouse is redrawn as it moves.
        RedrawMap()
    End Sub
End Class
End Namespace
