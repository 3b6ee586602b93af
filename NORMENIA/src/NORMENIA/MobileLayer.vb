Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.Geometries
Namespace NORMENIA
''' <summary>
''' Wrapper over one FeatureSource that returns its rows by edit state.
''' </summary>
Public Class MobileLayer
    Dim _currentLayer As FeatureSource

    Public Sub New(ByVal featureSource As FeatureSource)
        _currentLayer = featureSource
    End Sub


    Public ReadOnly Property Name() As String
        Get
            Return _currentLayer.Name
        End Get
    End Property

    ''' <summary>
    ''' The name shown for the layer; GetFeatureSourceByName finds the layer again by it.
    ''' </summary>
    Public ReadOnly Property Caption() As String
        Get
            Return _currentLayer.Name
        End Get
    End Property

    ''' <summary>
    ''' The map's cache layer draws every feature source of the cache, so each layer is visible.
    ''' </summary>
    Public ReadOnly Property IsVisible() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Implicitly converted to a string, as is NumberOfFields.
    ''' </summary>
    Public ReadOnly Property GeometryType() As String
        Get
            Return _currentLayer.GeometryType
        End Get
    End Property

    Public ReadOnly Property NumberOfFields() As String
        Get
            Return _currentLayer.Columns.Count
        End Get
    End Property

    Public Function GetModifiedRows() As FeatureDataTable
        Return GetDataTable(EditState.Modified)
    End Function


    Public Function GetAddedRows() As FeatureDataTable
        Return GetDataTable(EditState.Added)
    End Function

    Public Function GetGeometryType() As GeometryType
        Return _currentLayer.GeometryType
    End Function

    Public Function GetFeatureSource() As FeatureSource
        Return _currentLayer
    End Function


    ''' <summary>
    ''' Merges the rows for several edit states into the table of the first state. For example,
    ''' {Modified, Added} gives modified rows plus added rows. A null or empty list throws.
    ''' </summary>
    Public Function GetFeatureDataTable(ByVal listOfRowState As List(Of EditState)) As FeatureDataTable

        If listOfRowState Is Nothing OrElse listOfRowState.Count = 0 Then
            Throw New ArgumentNullException("You need to specify one or more EditState")
        End If
        Dim featureData As FeatureDataTable = GetDataTable(listOfRowState(0))
        For i As Integer = 1 To listOfRowState.Count - 1
            featureData.Merge(GetDataTable(listOfRowState(i)))
        Next

        Return featureData
    End Function

    Public Function GetNumberOfRows(ByVal listOfEditStates As List(Of EditState)) As Integer
        Return GetFeatureDataTable(listOfEditStates).Rows.Count
    End Function
    Private Function GetDataTable(ByVal stateOfTheFeatureLayer As EditState) As FeatureDataTable
        ' No filter is passed, so every row in that edit state is returned.
        Return _currentLayer.GetDataTable(Nothing, stateOfTheFeatureLayer, Nothing)
    End Function


End Class
End Namespace
