Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.Gps
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.Geometries

Namespace NORMENIA
''' <summary>
''' Class for creating, updating and disposing mobile Gps buffers
''' </summary>
''' <remarks></remarks>
Public Class MobileGPSBuffer
    Implements IDisposable

    Private _serialPortConnection As GpsConnection
    Private WithEvents _map As Map
    Private WithEvents _mapGraphicLayer As MapGraphicLayer
    Private _mobileCache As MobileCache
    Private _radius As Double = 10.0
    Private _envelope As New Envelope
    Private _bufferGraphic As MapGraphic
    Private _bufferPolygon As New Polygon
    Private _emptyBrush As New SolidBrush(Color.Transparent)
    Private m_caller As Form
    Private disposed As Boolean = False

    Public Sub New(ByVal map As Map, ByVal mobileCache As MobileCache, ByVal serialPortConnection As GpsConnection, ByVal callerForm As Form)
        m_caller = callerForm
        _mobileCache = mobileCache
        _serialPortConnection = serialPortConnection

        ' With no connection, no layer is created, and Dispose skips its removal.
        If _serialPortConnection Is Nothing Then
            'Return a null buffer, not going to be displaying it..
            Return
        End If

        ' Listen to the GPS and event changes
        AddHandler _serialPortConnection.GpsChanged, AddressOf GpsChanged

        ' Collect and set up parts to hold buffers,
        '   This layer appears above the others and has transparent fill
        _map = map
        _mapGraphicLayer = New MapGraphicLayer(93029)
        _map.MapGraphicLayers.Add(_mapGraphicLayer)
        _bufferGraphic = New MapGraphic
        _bufferGraphic.Symbol =
           New SimpleFillSymbol(Color.Transparent, Color.Red, 2.0F)
        _mapGraphicLayer.Graphics.Add(_bufferGraphic)

        Return
    End Sub

    ''' <summary>
    ''' Updates the buffer's radius parameter.
    ''' </summary>
    ''' <value>Double</value>
    ''' <remarks>
    ''' Raises ArgumentException if value is negative or equal zero.
    ''' </remarks>
    Public Property Radius() As Double
        Get
            Return _radius
        End Get
        Set(ByVal value As Double)
            ' Zero and negative radii are rejected. A new radius only shows at the next GPS
            ' update.
            If value <= 0 Then
                Throw New ArgumentException("Radius value in MobileGPSBuffer can't be set to a value equal or below zero.")
            End If
            _radius = value
        End Set
    End Property


    Public Delegate Sub GpsChangedHandler(ByVal sender As Object, ByVal e As EventArgs)

    Private Sub GpsChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' _map is Nothing when there is no GPS connection or after Dispose, so late or unwanted
        ' events draw nothing.
        If _map Is Nothing Then
            Return
        End If
        ' GPS events arrive off the UI thread. Invoke re-enters this same method on the caller
        ' form's thread, so the map is only touched there.
        If m_caller.InvokeRequired Then
            Dim eh As New GpsChangedHandler(AddressOf GpsChanged)
            'delegate passes start parameters to method-let method decide when full display occurs
            Dim args() As Object = {sender, e}
            m_caller.Invoke(eh, args)
        Else
            Try
                If _serialPortConnection Is Nothing Then
                    Return
                End If
                ' Without a valid fix the last drawn circle stays on the map.
                If (_serialPortConnection.FixStatus = GpsFixStatus.Invalid) Then
                    Return
                End If
            Catch ex As Exception
                Return
            End Try
            Try
                ' And let's make a polygon
                Dim mapCenter As Coordinate = _
                _map.SpatialReference.FromGps(_serialPortConnection.Longitude, _
                   _serialPortConnection.Latitude)
                Dim centerLocation As New Point(mapCenter)

                Dim dist As Double
                ' 4326 is the WGS 84 latitude/longitude code. Any other reference system takes the
                ' radius as map units unchanged.
                If _mobileCache.SpatialReference.FactoryCode <> 4326 Then
                    dist = _radius
                Else 'units ground distance
                    ' Converts the metre radius to degrees of longitude: about 111320 metres per
                    ' degree at the equator, shrinking with the cosine of latitude. For example,
                    ' 10 m at latitude 60° gives 10 / (111320 × 0.5) ≈ 0.00018 degrees.
                    dist = _radius / ( _
                      111320 * Math.Cos(mapCenter.Y * (Math.PI / 180)))
                End If
                _bufferPolygon = centerLocation.BufferGeometry(dist)
                _bufferGraphic.Geometry = _bufferPolygon
                centerLocation.Clear()
                _mapGraphicLayer.Refresh()
            Catch ex As Exception
            End Try
        End If
    End Sub

#Region "IDisposable Members"
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Check to see if Dispose has already been called. 
        If Not Me.disposed Then
            ' If disposing equals true, dispose all managed 
            ' and unmanaged resources. 
            If disposing Then
                ' Dispose managed resources.
                If _serialPortConnection IsNot Nothing Then
                    ' The handler is removed before the layer goes, so no event redraws into a
                    ' disposed layer.
                    RemoveHandler _serialPortConnection.GpsChanged, AddressOf GpsChanged
                End If

                If _mapGraphicLayer IsNot Nothing Then
                    Dim isOkay As Boolean = _map.MapGraphicLayers.Remove(_mapGraphicLayer)
                    _mapGraphicLayer.Dispose()
                End If
                _bufferGraphic = New MapGraphic
                _map = Nothing

                _mobileCache = Nothing
                _emptyBrush.Dispose()

            End If

            ' Release unmanaged resources. If disposing is false, 
            ' only the following code is executed.

            ' Note that this is not thread safe.
            _serialPortConnection = Nothing
            System.GC.Collect()
        End If
        ' Once set, further Dispose calls do nothing.
        Me.disposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in 
        ' Dispose(ByVal disposing As Boolean) above. 
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
