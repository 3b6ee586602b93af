Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.Gps
Imports ESRI.ArcGIS.Mobile.SpatialReferences

Namespace NORMENIA
Public Class InclusionDetector

    Private Shared myWgs84SpatialReference As SpatialReference

    ''' <summary>
    ''' This converts GPS WGS84 positions to map coordinates. Until it is set, GPS changes are
    ''' ignored even after Start.
    ''' </summary>
    Public Shared Sub Initialize(ByVal spatialReference As SpatialReference)
        myWgs84SpatialReference = spatialReference
    End Sub

    Public Shared Sub Start()
        detectionStarted = True
    End Sub
    Public Shared Sub [Stop]()
        detectionStarted = False
    End Sub

    ' Detectionstarted
    Private Shared detectionStarted As Boolean = False

    ' The list of points that go into a feature
    Public Shared Property ListOfFeatureSources() As List(Of FeatureSource)


    ' This is the label that will show if the point is in a feature
    Public Shared Property ErrorLabel() As Label

    Private Shared WithEvents _gpsConnection As GpsConnection


    Public Shared Property Connection() As GpsConnection
        Get
            Return _gpsConnection
        End Get
        Set(value As GpsConnection)
            _gpsConnection = value
        End Set
    End Property

    ''' <summary>
    ''' Runs on every GpsChanged, but only after Start and Initialize.
    ''' </summary>
    Private Shared Sub _gpsConnection_GpsChanged() Handles _gpsConnection.GpsChanged

        ' Only if detection is started
        If Not detectionStarted OrElse myWgs84SpatialReference Is Nothing Then Return

        ' Get coordinate
        Dim currentGPSCoordinate As New Coordinate(_gpsConnection.Longitude, _gpsConnection.Latitude)

        ' Only transform if we have map projection, otherwise we are in pocket mode
        Dim transformedCoordinate = myWgs84SpatialReference.FromWgs84(currentGPSCoordinate)

        ' The Coordinate above takes longitude as X and latitude as Y.
        CheckIfCurrentPositionIsInlcudedInFeature(transformedCoordinate)
    End Sub

    Private Delegate Sub SetErrorTextHandler(ByVal [value] As String)

    Private Shared Sub CheckIfCurrentPositionIsInlcudedInFeature(ByVal coordinate As Coordinate)
        ' Only go through here if we have any feature sources
        Try
            ' With no feature sources the label keeps its previous text.
            If ListOfFeatureSources Is Nothing OrElse ListOfFeatureSources.Count = 0 Then
                ' Nope, got no list of feature sources
                Return
            End If

            ' First check - set flag
            Dim isCoordinateContainedInFeatureSource As Boolean = False

            ' Create a point from coordinate
            Dim [point] = New Point(coordinate)

            ' Loop through all feature sources
            For Each currentFeatureSource In ListOfFeatureSources
                ' Nothing entries in the list are skipped, not treated as errors.
                If currentFeatureSource IsNot Nothing Then

                    ' Only if polygon or polyline
                    If currentFeatureSource.GeometryType <> GeometryType.Polyline And currentFeatureSource.GeometryType <> GeometryType.Polygon Then
                        ' Only polyline and polygon sources are queried. Other geometry types
                        ' never count as containing the position.
                        Continue For
                    End If

                    ' Create the filter with current position
                    Dim queryFilter = New QueryFilter([point], GeometricRelationshipType.Contain, "")

                    ' Try to query the feature source
                    Dim dataTable As DataTable = currentFeatureSource.GetDataTable(queryFilter)

                    ' One matching feature in any source is enough, so the remaining sources are
                    ' not queried.
                    If dataTable.Rows.Count > 0 Then
                        isCoordinateContainedInFeatureSource = True
                        Exit For
                    End If

                End If
            Next


            If ErrorLabel IsNot Nothing Then
                Dim noDangerString As String = "Zone de danger non pénétrée"
                If Not My.Settings.UseFrench Then noDangerString = "Gevarenzone niet betreden"
                ' The label is empty while inside a feature and shows the warning text only when
                ' outside all of them. The language of that text follows the UseFrench setting.
                Dim result As String = If(isCoordinateContainedInFeatureSource, "", noDangerString)

                ' Save new text value
                If ErrorLabel.InvokeRequired Then
                    ' GpsChanged may arrive off the UI thread, so the label is set through Invoke.
                    ' Invoke blocks until the UI thread has applied the text.
                    Dim d As New SetErrorTextHandler(AddressOf SetTextValue)
                    Dim nothingness = ErrorLabel.Invoke(d, New Object() {result})
                Else
                    ErrorLabel.Text = result
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Shared Sub SetTextValue(ByVal value As String)
        ErrorLabel.Text = value
    End Sub
End Class
End Namespace
