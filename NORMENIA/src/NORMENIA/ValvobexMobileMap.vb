Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Namespace NORMENIA
''' <summary>
''' Wraps a map cache and its map. It lists the cache's layers as MobileLayer objects, finds sources
''' by name and relays GPS changes to callers.
''' </summary>
Public Class ValvobexMobileMap
    Implements IDisposable
    Private _mobileCache As MobileCache
    Private _mobileMap As Map
    Private WithEvents _mobileGPS As MobileGPS
    Private _listOfLayers As List(Of MobileLayer) = New List(Of MobileLayer)
    Private _callerForm As Form
    Public Event GpsChangedEvent()


    Public Sub New(ByVal mobileCache As ESRI.ArcGIS.Mobile.FeatureCaching.MobileCache, ByVal map As Map, ByVal callerForm As Form, ByVal gpsFixTimer As Timer)
        _callerForm = callerForm
        _mobileCache = mobileCache
        _mobileMap = map
        ' The GPS object is created here and its change events are re-raised as GpsChangedEvent.
        _mobileGPS = New MobileGPS(map, mobileCache, _callerForm, gpsFixTimer)

        ' The layer list is filled only once, here. ValidateMap then throws if the cache yielded
        ' no feature sources.
        LoadListOfLayers()
        ValidateMap()
    End Sub

    Public ReadOnly Property MobileGPS() As MobileGPS
        Get
            Return _mobileGPS
        End Get
    End Property

    Private Sub _mobileGPS_GpsChangedEvent() Handles _mobileGPS.GpsChangedEvent
        ' Re-raised so that callers need not subscribe to the MobileGPS instance directly.
        RaiseEvent GpsChangedEvent()
    End Sub

    Private Sub LoadListOfLayers()
        For Each l As FeatureSource In _mobileCache.FeatureSources
            _listOfLayers.Add(New MobileLayer(l))
        Next

    End Sub

    Private Sub ValidateMap()
        'Map should never be null
        If _mobileCache Is Nothing Then
            Throw New ArgumentNullException("This VALVOBEXMobileMap has a null MobileCache")
        End If
        If _mobileMap Is Nothing Then
            Throw New ArgumentNullException("This Map has a null Map object. Aborting.")
        End If
        If _listOfLayers Is Nothing OrElse _listOfLayers.Count = 0 Then
            Throw New ArgumentNullException("This Map has a null or empty list of MobileLayers. Aborting.")
        End If

    End Sub

    Public Function GetListOfLayers() As List(Of MobileLayer)
        Return _listOfLayers
    End Function

    'Get modified layer is just a convenience method that search for a layer name and returns the FeatureDataTable with modified editstate
    Public Function GetModifiedFeaturesFromLayer(ByVal layerName As String) As FeatureDataTable
        If String.IsNullOrEmpty(layerName) Then
            Throw New ArgumentNullException("This window expects a non null LayerName")
        End If
        ' The result holds the layer's modified rows plus its added rows. Unmodified rows are
        ' excluded.
        Dim dataTable As FeatureDataTable = GetFeatureSourceByName(layerName).GetDataTable(Nothing, EditState.Modified, Nothing)
        Dim dtAdded As FeatureDataTable = GetFeatureSourceByName(layerName).GetDataTable(Nothing, EditState.Added, Nothing)
        dataTable.Merge(dtAdded)
        Return dataTable
    End Function

    Public Function GetAddedFeaturesFromLayer(ByVal layerName As String) As FeatureDataTable
        If String.IsNullOrEmpty(layerName) Then
            Throw New ArgumentNullException("This window expects a non null LayerName")
        End If
        Return GetFeatureSourceByName(layerName).GetDataTable(Nothing, EditState.Added, Nothing)
    End Function

    Public Function GetCurrentFeaturesFromLayer(ByVal layerName As String) As FeatureDataTable
        If String.IsNullOrEmpty(layerName) Then
            Throw New ArgumentNullException("This window expects a non null LayerName")
        End If
        Return GetFeatureSourceByName(layerName).GetDataTable(Nothing, EditState.Unmodified, Nothing)
    End Function

    Public Function GetFeatureSourceByName(ByVal layerName As String) As FeatureSource
        'finding the current layer.
        If layerName.Trim() = "" Then
            Return Nothing
        End If

        For Each source As FeatureSource In _mobileCache.FeatureSources
            ' The match is exact and case-sensitive, and the first source with that name wins.
            If source.Name = layerName Then
                Return source
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike GetFeatureSourceByName, an unknown name throws ArgumentException instead of returning
    ''' Nothing.
    ''' </summary>
    Public Function GetMobileLayer(ByVal layerName As String) As MobileLayer
        For Each l As MobileLayer In _listOfLayers
            If l.Name = layerName Then
                Return l
            End If
        Next
        Throw New ArgumentException("No layer named " & layerName & " was found in this map")
    End Function

    Public Sub ActivateGPS()
        If _mobileGPS IsNot Nothing Then
            _mobileGPS.Dispose()
        End If
    End Sub

    Public Sub DeactivateGPS()
        If _mobileGPS IsNot Nothing Then
            _mobileGPS.Dispose()
            ' Cleared so that DeactivateGPS, ActivateGPS and Dispose skip it afterwards.
            _mobileGPS = Nothing
        End If
    End Sub

#Region "IDisposable Members"

    Private alreadyDisposed As Boolean = False

    ''' <summary>
    ''' When disposing is True, only the GPS object is released.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.alreadyDisposed Then
            If disposing Then
                If _mobileGPS IsNot Nothing Then
                    _mobileGPS.Dispose()
                End If
            End If
        End If
        ' Set even when disposing is False, so any later call does nothing.
        Me.alreadyDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
End Namespace
