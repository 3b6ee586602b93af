Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.Geometries

Imports System.ComponentModel

Namespace NORMENIA
    ''' <summary>
    ''' Wraps one GpsConnection together with its display, buffer, trail and go-to path. ActivateGPS
    ''' must run before the display, ShowTrails and go-to members are used.
    ''' </summary>
    Public Class MobileGPS
        Implements IDisposable

#Region "CTOR"
        Public Sub New(ByVal map As WinForms.Map, _
                                    ByVal mobileCache As FeatureCaching.MobileCache, ByVal callerForm As System.Windows.Forms.Form, _
                                    ByVal gpsFixTimer As Timer)
            _CallerForm = callerForm
            _map = map
            _featureCache = mobileCache
            Me._gpsFixTimer = gpsFixTimer

            ' The fields are assigned first so CheckParams can test them, and the check runs
            ' before ConnectEvents touches Map.
            Me.CheckParams()
            Me.ConnectEvents()
        End Sub
#End Region

#Region "Declarations"
        Private _gpsDisplay As ESRI.ArcGIS.Mobile.Gps.GpsDisplay
        Private WithEvents _gpsConnection As ESRI.ArcGIS.Mobile.Gps.GpsConnection
        Private _map As WinForms.Map
        Private _featureCache As FeatureCaching.MobileCache
        Private _gpsBuffer As MobileGPSBuffer
        Private _gpsTrail As MobileGPSTrail
        Private _myGpsGoto As MobileGPSGoto


        Private _bufferRadius As Double

        Private _rotateMapToGpsOrientation As Boolean = False
        Private _frmWorker As BackgroundWorker = New BackgroundWorker
        Private WithEvents _gpsFixTimer As Timer

        Private _firstLoad As Boolean = True

        ''' <summary>Compteur de miscallages du GPS</summary>
        Private _iNbDysfunctions As Integer = 0

        Private _CallerForm As System.Windows.Forms.Form

        ''' <summary>
        ''' True si le GPS est activé
        ''' </summary>
        Private _GPSActive As Boolean

        Private Const GPS_NO_FIX_TIMEOUT As Integer = 30000

        Private _disposedValue As Boolean = False        ' Pour détecter les appels redondants

        ''' <summary>
        ''' Use to let the autopan do or not
        ''' </summary>
        Private _AutoPan As Boolean = True
        ''' <summary>
        ''' Use to trace the last drawn GPS point.
        ''' </summary>
        Private _lastCoordinate As ESRI.ArcGIS.Mobile.Geometries.Coordinate = Nothing
        ''' <summary>
        ''' Degrees from the last movement between two distinct fixes; GpsChanged sets it.
        ''' </summary>
        Private _CourseAngle As Double

        ' MyArrow is a symbol designed by hand precising the angle of drawing
        ' it will work like an arrow is the orientation is correct, so according to bearing direction
        ' we modified its Angle property, and map is cleared. Then the MapPaintEvent is called (by clear), and
        ' at this event, the arrow is drawn according to its already defined a Angle.
        ' Please note that this Angle has to be defined in a IsoMorph shape (Triangle, Rectangle, Square,...)
        Dim _MyArrow As New CourseArrowSymbol(Color.Black, 1, System.Drawing.Color.Red, 50, SimpleMarkerStyle.Circle)
        ''' <summary>
        ''' WithEvents lets the Handles clauses of DoWork and RunWorkerCompleted attach to this
        ''' worker.
        ''' </summary>
        Dim WithEvents _gpsStartWorker As New System.ComponentModel.BackgroundWorker

#End Region


#Region "Properties"
        ''' <summary>
        ''' Easy access to the map.
        ''' </summary>
        Public ReadOnly Property Map() As ESRI.ArcGIS.Mobile.WinForms.Map
            Get
                Return _map
            End Get
        End Property

        ''' <summary>
        ''' Easy access to the buffer radius.
        ''' </summary>
        Public Property BufferRadius() As Double
            Get
                Return _bufferRadius
            End Get
            Set(ByVal value As Double)
                ' The value is stored even without a buffer, so the next ShowBuffer uses it.
                _bufferRadius = value
                If (_gpsBuffer IsNot Nothing) Then
                    _gpsBuffer.Radius = value 'raises the SizeChanged event which in turn triggers a notification that the geometry has changed.This is used for the RenderFromGeometry method of the MobileFeatureCache class
                End If
            End Set
        End Property

        ''' <summary>
        ''' Easy access to the coordinate according to the current orientation of the map
        ''' </summary>
        Public ReadOnly Property GetCoordinate() As ESRI.ArcGIS.Mobile.Geometries.Coordinate
            Get
                If _gpsConnection Is Nothing Then
                    Return Nothing
                End If
                ' Longitude goes in as X. The result is in the map's spatial reference, while
                ' GetWGS84Coordinate returns raw degrees.
                Dim Cor As ESRI.ArcGIS.Mobile.Geometries.Coordinate = Map.SpatialReference.FromGps(_gpsConnection.Longitude(), _gpsConnection.Latitude())
                Return Cor
            End Get
        End Property
        ''' <summary>
        ''' Easy access to the gps coordinate orientation independant
        ''' </summary>
        Public ReadOnly Property GetWGS84Coordinate() As ESRI.ArcGIS.Mobile.Geometries.Coordinate
            Get
                If _gpsConnection Is Nothing Then
                    Return Nothing
                End If
                Dim Cor As ESRI.ArcGIS.Mobile.Geometries.Coordinate = New ESRI.ArcGIS.Mobile.Geometries.Coordinate(_gpsConnection.Longitude(), _
                                                                                                _gpsConnection.Latitude())
                Return Cor
            End Get
        End Property

        Public ReadOnly Property GetDateTime() As Date
            Get
                ' Unlike the other getters there is no Nothing check, so this throws
                ' NullReferenceException before a connection exists.
                Return _gpsConnection.DateTime
            End Get
        End Property
        ''' <summary>
        ''' Returns the last computed course angle, rounded to 2 decimals.
        ''' </summary>
        Public Function GetCourseAngle() As Double
            If _gpsConnection Is Nothing Then
                Return 0.0
            End If
            Dim val As Double = _gpsConnection.Course
            ' Returns the angle from the last movement, not the receiver's Course. It is 0 until
            ' two distinct fixes arrive, and between 0 and 360 after that.
            Return Math.Round(_CourseAngle, 2) Mod 360.0
        End Function
        ''' <summary>
        ''' Easy access to know if the GPS is activated or desactivated
        ''' </summary>
        Public Property IsActive() As Boolean
            Get
                Return _GPSActive
            End Get
            Set(ByVal value As Boolean)
                _GPSActive = value
            End Set
        End Property

        ''' <summary>
        ''' Easy access to know if there is a good fix status of the gps.
        ''' </summary>
        Public ReadOnly Property IsFixValid() As Boolean
            Get
                If _gpsConnection Is Nothing Then
                    Return False
                End If
                ' Any non-zero FixStatus counts as a valid fix.
                Return CInt(_gpsConnection.FixStatus) <> 0
            End Get
        End Property

        ''' <summary>
        ''' To give access to the GpsConnection from
        ''' </summary>
        Public ReadOnly Property Connection() As ESRI.ArcGIS.Mobile.Gps.GpsConnection
            Get
                Return _gpsConnection
            End Get
        End Property


        ''' <summary>
        ''' To decide if the Map will be oriented according to the Gps bearing.
        ''' </summary>
        Public Property RotateMapToGpsOrientation() As Boolean
            Get
                Return _rotateMapToGpsOrientation
            End Get
            Set(ByVal value As Boolean)
                _rotateMapToGpsOrientation = value
                ' Turning rotation on keeps the current angle; turning it off snaps the map back
                ' to north.
                If value = False Then
                    'Reset the rotation to North at 0.0
                    Map.RotationAngle = 0.0
                End If
            End Set
        End Property



#End Region

#Region "Methods"

        ''' <summary>
        ''' Returns True if a buffer is currently shown on the map.
        ''' </summary>
        Default Public ReadOnly Property IsBufferShown(ByVal radius As Double) As Boolean
            Get
                ' The radius argument is not consulted; the result only tells whether a buffer
                ' object exists.
                Return (_gpsBuffer IsNot Nothing)
            End Get
        End Property


        ''' <summary>
        ''' Shows the Gps Buffer
        ''' </summary>
        Public Sub ShowBuffer()
            If _gpsBuffer Is Nothing Then
                _gpsBuffer = New MobileGPSBuffer(_map, _featureCache, _gpsConnection, _CallerForm)
            End If
            ' The radius is reapplied on every call, also to an existing buffer.
            _gpsBuffer.Radius = _bufferRadius
            Map.Invalidate()
        End Sub

        ''' <summary>
        ''' Shows the Gps Trail
        ''' </summary>
        Public Sub ShowTrail()
            If _gpsTrail Is Nothing Then
                _gpsTrail = New MobileGPSTrail(_map, _featureCache, _gpsConnection, _CallerForm)
            End If
            Try
                Map.Invalidate()
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Update the Trail from the settings
        ''' </summary>
        ''' <remarks>
        ''' Use by the pictures (photo manager)
        ''' </remarks>
        Public Sub UpdateTrail()
            If _gpsTrail Is Nothing Then
                ' The GPS trail is not present, if setting allows us, then create a new gpstrail, or do nothing
                If My.MySettings.Default.gpsShowTrail Then
                    _gpsTrail = New MobileGPSTrail(_map, _featureCache, _gpsConnection, _CallerForm)
                End If
            Else
                ' The GPS trail is present
                If My.MySettings.Default.gpsShowTrail = False Then
                    ' I need to desactivate it 
                    _gpsTrail.Dispose()
                    ' With the setting off the trail is disposed. With it on, spacing and maximum
                    ' length are updated in place without rebuilding the trail.
                    _gpsTrail = Nothing
                Else
                    ' I need to update the settings from
                    _gpsTrail.DistanceBetweenPoints = My.MySettings.Default.gpsTrailPointsDistance
                    _gpsTrail.MaxLength = My.MySettings.Default.gpsTrailMaxLength
                End If
                Try
                    Map.Invalidate()
                Catch ex As Exception

                End Try
            End If
        End Sub

        ''' <summary>
        ''' Shows the <see cref="MobileGPSBuffer">buffer</see> around the GPS-position.
        ''' </summary>
        ''' <param name="radius">The radius of the buffer in extent units.</param>
        Public Sub ShowBuffer(ByVal radius As Double)
            _bufferRadius = radius
            ShowBuffer()
        End Sub

        ''' <summary>
        ''' Hides the <see cref="MobileGPSBuffer">buffer</see>.
        ''' </summary>
        Public Sub HideBuffer()
            If _gpsBuffer IsNot Nothing Then
                _gpsBuffer.Dispose()
            End If
            _gpsBuffer = Nothing

            Try
                Map.Invalidate()
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Shows the path to the given coordinate.
        ''' </summary>
        Public Sub GotoCoordinate(ByVal coordinate As Geometries.Coordinate)
            ' _myGpsGoto is created only in ActivateGPS. Before that, this and StopGoto throw
            ' NullReferenceException.
            _myGpsGoto.GotoPoint(coordinate)
        End Sub

        ''' <summary>
        ''' Remove or stop the diplay of a goto path if exist
        ''' </summary>
        Public Sub StopGoto()
            _myGpsGoto.StopGoto()
        End Sub

        ''' <Summary>
        ''' Gps class render a Trail if the ShowTrail is true.
        ''' </Summary>
        Public Property ShowTrails() As Boolean
            Get
                ' _gpsDisplay is Nothing before ActivateGPS and after DeactivateGPS, and reading
                ' or setting this property then throws.
                Return _gpsDisplay.ShowTrail
            End Get
            Set(ByVal value As Boolean)
                _gpsDisplay.ShowTrail = value
            End Set
        End Property
        ''' <summary>
        ''' AutoPan is activated if true
        ''' </summary>
        ''' <remarks>
        ''' Will be useful for the pictures, GPS activated and AutoPan to False.
        ''' </remarks>
        Public Property AutoPan() As Boolean
            Get
                Return _AutoPan
            End Get
            Set(ByVal value As Boolean)
                _AutoPan = value
            End Set
        End Property

        ''' <summary>
        ''' Check the parameters
        ''' </summary>
        Private Sub CheckParams()
            ' Only the map and the cache are required. A Nothing timer is accepted because
            ' GpsFixTimerStart and GpsFixTimerStop test for it.
            If _map Is Nothing Then
                Throw New ArgumentNullException("map")
            End If
            If _featureCache Is Nothing Then
                Throw New ArgumentNullException("mobileCache")
            End If
        End Sub

        ''' <summary>
        ''' Connect the MapPaint event
        ''' </summary>
        Private Sub ConnectEvents()
            AddHandler Map.MapPaint, AddressOf Me.Map_MapPaint
        End Sub
        Private Sub Map_MapPaint(ByVal [sender] As Object, ByVal e As MapPaintEventArgs)

        End Sub
        ''' <summary>
        ''' Set the angle to the map, 0 angle is to the north.
        ''' </summary>
        ''' <param name="angle"></param>
        Private Sub RotateMapAccordingToGPSOrientation(ByVal angle As Double)
            ' The accepted range is 0 to 359 inclusive. A negative angle is first shown in a
            ' message box and then mirrored, so -30 becomes 30. Anything above 359, such as 359.5,
            ' is shown and then ignored.
            If angle < 0.0 Or angle > 359.0 Then
                ' Not a valid value
                Dim res As MsgBoxResult = MsgBox(angle.ToString, MsgBoxStyle.OkOnly)
                If angle < 0.0 Then
                    angle = Math.Abs(angle)
                Else
                    Return
                End If
            End If
            ' Mod 360 only changes mirrored negatives beyond -360, e.g. -400 becomes 400 and then
            ' 40.
            Map.RotationAngle = Math.Round(angle Mod 360.0, 2)
        End Sub

        ''' <summary>
        ''' Disconnect right way the gps
        ''' </summary>
        Private Sub DisconnectGPS()
            ' Despite its name, this always ends by creating and opening a new connection. An old
            ' connection is closed only if it was open. Because _gpsConnection is WithEvents,
            ' assigning the new object moves the GpsChanged and GpsError handlers onto it. If
            ' creating or opening fails, _firstLoad is set back to True and the exception goes no
            ' further.
            Try
                If _gpsConnection IsNot Nothing Then
                    If _gpsConnection.IsOpen = True Then
                        ' We close the port
                        Try
                            _gpsConnection.Close()
                        Catch ex As Exception
                        End Try
                        _gpsConnection = Nothing
                        System.GC.Collect()
                    End If
                End If
                ' Connect again.
                _gpsConnection = Connect_With_Port()
                ConnectionOpen()
            Catch ex As Exception
                _firstLoad = True
            End Try
        End Sub

        Private Function Connect_With_Port() As ESRI.ArcGIS.Mobile.Gps.GpsConnection
            Dim Conn As ESRI.ArcGIS.Mobile.Gps.GpsConnection
            Conn = New Gps()
            Return Conn
        End Function


        ''' <summary>
        ''' Connect the GPS accroding to the GpsConnection
        ''' </summary>
        Private Sub ConnectionOpen()

            Me._gpsConnection.Open()

        End Sub

        ''' <summary>
        ''' Background job to explore the com ports.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Private Sub FrmWorker_DoWork(ByVal sender As System.Object, ByVal e As DoWorkEventArgs) Handles _gpsStartWorker.DoWork
            ' Boucle counts full passes. Loop While Boucle <= 3 allows four passes (0 to 3) before
            ' giving up with False.
            Dim Boucle As Integer = 0
            Do
                ' Leaving early leaves e.Result as Nothing, and RunWorkerCompleted then shows no
                ' message. Only running out of passes sets False.
                If _gpsConnection Is Nothing Then Exit Sub
                'Avant tout on essaye de fermer le port si il est déjà ouvert
                Try
                    _gpsConnection.Close()
                    Threading.Thread.Sleep(50)

                Catch ex As Exception
                    Exit Sub
                End Try
                ' DirectCast throws unless the connection is a SerialPortGpsConnection. The Catch
                ' below then falls through to the autosearch check instead of ending the worker.
                Try
                    'Essai avec le port en cours
                    If poirtExist(DirectCast(_gpsConnection, ESRI.ArcGIS.Mobile.Gps.SerialPortGpsConnection).UsedPortName) Then
                        ' The saved port gets 60 s after Open, and each candidate below gets 20 s.
                        ' A port counts as working only if at least one satellite is in view after
                        ' that wait.
                        _gpsConnection.Open()
                        'Attendre la premiere trame
                        System.Threading.Thread.Sleep(60000) '1 min

                        If My.Settings.GPSAutoSearch = False Then Exit Sub
                        Try
                            If _gpsConnection Is Nothing Then Exit Sub
                            If _gpsConnection.SatellitesInView.Count > 0 Then
                                'Il fonctionne donc on garde ce port
                                'Enregistrer le port
                                SaveSetting("NORMENIA", "GPS", "port", CType(_gpsConnection, ESRI.ArcGIS.Mobile.Gps.SerialPortGpsConnection).UsedPortName)
                                ' The port is stored twice: in the registry through SaveSetting
                                ' under NORMENIA/GPS/port, and in My.Settings together with the
                                ' baud rate.
                                My.Settings.port = CType(_gpsConnection, ESRI.ArcGIS.Mobile.Gps.SerialPortGpsConnection).UsedPortName
                                My.Settings.baudrate = CType(_gpsConnection, ESRI.ArcGIS.Mobile.Gps.SerialPortGpsConnection).BaudRate
                                My.Settings.Save()

                                e.Result = True
                                Exit Sub
                            Else
                                _gpsConnection.Close()
                                Threading.Thread.Sleep(50)
                            End If
                        Catch
                        End Try

                    Else
                        'Essai sur le port actuel
                        If My.Settings.GPSAutoSearch = False Then Exit Sub
                    End If
                Catch ex As Exception

                End Try
                ' With autosearch off, only the saved port is ever tried.
                If My.Settings.GPSAutoSearch = False Then Exit Sub


                'Recherche de tout les ports avec GPS
                Dim PortsValableList As New ArrayList
                PortsValableList = Get_PortsValable()

                ' If the setting of the GPS inside the device is selected not to be tested we remove its port from the list.
                If My.MySettings.Default.IngorerInterneGPS Then
                    ' The name must match the "COMn" form built by Get_PortsValable, e.g.
                    ' ComGPSInterne = 3 gives "COM3". Remove does nothing if the name is not in
                    ' the list.
                    Dim ComPort As String = "COM" & My.MySettings.Default.ComGPSInterne
                    PortsValableList.Remove(ComPort)
                End If

                'Test successifs de tout les ports avec GPS
                For t As Integer = 0 To PortsValableList.Count - 1
                    Try
                        'Fermeture port actuel si il est ouvert
                        _gpsConnection.Close()
                        Threading.Thread.Sleep(50)
                        'Nouvelle port
                        DirectCast(_gpsConnection, ESRI.ArcGIS.Mobile.Gps.SerialPortGpsConnection).PortName = PortsValableList(t)
                        ' Every candidate gets the same baud rate: 9600 when the saved rate is
                        ' below 4800, otherwise 115200.
                        If My.MySettings.Default.baudrate < 4800.0 Then
                            DirectCast(_gpsConnection, ESRI.ArcGIS.Mobile.Gps.SerialPortGpsConnection).BaudRate = ESRI.ArcGIS.Mobile.Gps.GpsBaudRate.Baud9600
                        Else
                            DirectCast(_gpsConnection, ESRI.ArcGIS.Mobile.Gps.SerialPortGpsConnection).BaudRate = ESRI.ArcGIS.Mobile.Gps.GpsBaudRate.Baud115200
                        End If

                        ' Each candidate blocks the worker for at least 20 s. With 3 ports, one
                        ' pass takes about 60 + 3 × 20 = 120 s, and four passes take about 480 s.
                        _gpsConnection.Open()
                        'Attendre la premiere trame
                        System.Threading.Thread.Sleep(20000)

                        If _gpsConnection.SatellitesInView.Count > 0 Then
                            'Il fonctionne donc on garde ce port
                            'Enregistrer le port
                            SaveSetting("NORMENIA", "GPS", "port", CType(_gpsConnection, ESRI.ArcGIS.Mobile.Gps.SerialPortGpsConnection).UsedPortName)
                            My.Settings.port = CType(_gpsConnection, ESRI.ArcGIS.Mobile.Gps.SerialPortGpsConnection).UsedPortName
                            My.Settings.baudrate = CType(_gpsConnection, ESRI.ArcGIS.Mobile.Gps.SerialPortGpsConnection).BaudRate
                            My.Settings.Save()

                            e.Result = True
                            Exit Sub
                        Else
                            Try
                                _gpsConnection.Close()
                                Threading.Thread.Sleep(50)
                            Catch ex As Exception
                            End Try
                        End If

                    Catch ex As Exception
                    End Try

                Next

                Boucle += 1
            Loop While Boucle <= 3
            'ESPERANCE PERDUE
            e.Result = False
        End Sub

        Private Function Get_PortsValable() As ArrayList
            Dim PortsValableList As New ArrayList
            Dim coms() As String = IO.Ports.SerialPort.GetPortNames()
            For Each com As String In coms
                Dim p1 As String = com.ToUpper
                p1 = Replace(p1, "COM", "")

                ' Names are reduced to "COM" plus the number that Val reads, so "COM3" stays
                ' "COM3" and "COM45" stays "COM45".
                If Val(p1) > 40 Then
                    p1 = Val(p1).ToString
                End If

                ' Val turns an empty or non-numeric remainder into 0, which gives "COM0".
                Dim i As Integer = PortsValableList.Add("COM" & Val(p1).ToString)
            Next

            Return PortsValableList
        End Function

        Private Function Get_Ports() As ArrayList
        End Function

        ''' <summary>
        ''' Returns True if the port is "BLUETOOTH" or appears after the same normalisation as
        ''' Get_PortsValable. Otherwise it tells the user in French or English and returns False.
        ''' </summary>
        Private Function poirtExist(ByVal portName As String) As Boolean
            Dim comList As New ArrayList
            If portName = "BLUETOOTH" Then
                Return True
            End If
            Dim coms() As String = IO.Ports.SerialPort.GetPortNames()
            For Each com As String In coms
                Dim p1 As String = com.ToUpper
                p1 = Replace(p1, "COM", "")

                If Val(p1) > 40 Then
                    p1 = Val(p1).ToString
                End If

                comList.Add("COM" & Val(p1).ToString)

            Next
            ' portName must already be in the normalised "COMn" form to be found. When called from
            ' FrmWorker_DoWork, the message box is shown from the worker thread.
            If comList.IndexOf(portName) < 0 Then 'n'existe pas
                If My.Settings.UseFrench Then
                    Dim response As MsgBoxResult = MsgBox("Le port COM" & portName & "n'existe pas, Le GPS ne peut via s'activer !", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                Else
                    MsgBox("The com port" & portName & " doesn't exist, the gps can not be started !", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                End If
                Return False
            Else
                Return True
            End If

        End Function
        ''' <summary>
        ''' Handles the completition of the background job used to find correct com port.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Private Sub FrmWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles _gpsStartWorker.RunWorkerCompleted
            ' And, unlike AndAlso, evaluates both sides. The message appears only when the worker
            ' set Result to False; True or Nothing shows nothing.
            If Not e.Result And Not e.Result Is Nothing Then
                Try
                    If Not _gpsConnection Is Nothing Then
                        ' Even after a False result, no message is shown if the connection has
                        ' since picked up satellites.
                        If _gpsConnection.SatellitesInView.Count < 1 Then
                            If My.Settings.UseFrench Then
                                Dim response As MsgBoxResult = MsgBox("La connexion avec le GPS a purement et simplement échoué", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                            Else
                                MsgBox("The connection with the already opened GPS has purely and simply failed", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                            End If
                        End If
                    Else
                        If My.Settings.UseFrench Then
                            Dim response As MsgBoxResult = MsgBox("La connexion avec le GPS a purement et simplement échoué", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                        Else
                            MsgBox("The connection with the already opened GPS has purely and simply failed", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                        End If
                    End If

                Catch ex As Exception

                End Try
            End If

        End Sub

        Private Sub GpsFixTimerStart()
            ' Make sure the timer isn't already enabled
            If Not _gpsFixTimer Is Nothing Then
                ' 30000 ms, so the timer fires 30 s after each start.
                _gpsFixTimer.Interval = GPS_NO_FIX_TIMEOUT
                _gpsFixTimer.Start()
            End If
        End Sub

        Private Sub _gpsFixTimer_Tick() Handles _gpsFixTimer.Tick

        End Sub

        Private Sub GPSErrorHandler(ByVal sender As Object, ByVal e As EventArgs) Handles _gpsConnection.GpsError
            ' Every GpsError reopens the current connection without closing it first. An exception
            ' from Open leaves this handler.
            _firstLoad = True
            ConnectionOpen()
        End Sub

        ''' <summary>
        ''' EventHandler for "gpsConnection.GpsChanged".
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Private Sub GpsChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _gpsConnection.GpsChanged
            ' Every received fix clears the first-load flag and the dysfunction counter, even if
            ' the code below then fails.
            _firstLoad = False
            _iNbDysfunctions = 0
            Try
                Dim CurcorMap As Geometries.Coordinate = _map.SpatialReference.FromGps(_gpsConnection.Longitude, _gpsConnection.Latitude)
                If _AutoPan = True Then
                    If Map IsNot Nothing AndAlso CurcorMap IsNot Nothing Then
                        ' The map is recentred only when the position lies inside the extent
                        ' resized by 2.0 but outside the extent resized by 0.25. A fix near the
                        ' centre leaves the view alone, and a fix far off the map does not move it
                        ' either.
                        If (Map.Extent.Resize(2.0).Contains(CurcorMap) AndAlso CurcorMap.IsEmpty = False) _
                                AndAlso (Not Map.Extent.Resize(0.25).Contains(CurcorMap)) _
                                Then
                            ' GpsChanged can arrive off the UI thread. In that case CenterAt is
                            ' queued with BeginInvoke, which does not wait, so the rest of this
                            ' handler runs before the map has moved.
                            If Map.InvokeRequired Then
                                Map.BeginInvoke(New MethodInvoker( _
                                                Sub()
                                                    Map.CenterAt(CurcorMap)
                                                End Sub))

                            Else
                                Map.CenterAt(CurcorMap)
                            End If
                        End If
                    End If
                End If
                'Realise un roatation de l'arrow
                If _lastCoordinate IsNot Nothing Then
                    'Dessine un angle en utilisant le dernier point dessiné et le point actuel.
                    If _lastCoordinate.CompareTo(CurcorMap) = 0 Then
                        ' If both points are identical then we do nothing.
                        Exit Sub
                    End If
                    ' vect runs from the current point back to the previous one, so it points
                    ' opposite the direction of travel. Atan2 returns its direction in (-180, 180]
                    ' degrees.
                    Dim vect As Geometries.Coordinate = New Geometries.Coordinate(_lastCoordinate.X - CurcorMap.X, _
                                 _lastCoordinate.Y - CurcorMap.Y)
                    _CourseAngle = Math.Atan2(vect.Y, vect.X) * 180.0 / Math.PI
                    _CourseAngle = 360.0 - _CourseAngle
                    'Make the north to be pointing up and not right
                    _CourseAngle += 270.0
                    ' The angle is not brought back into 0-360 and always lies between 450 and
                    ' 810. Example, moving due north by 10 units: vect = (0, -10), Atan2 gives
                    ' -90, 360 - (-90) = 450, plus 270 = 720. DrawPoint then rotates by 720 + 180
                    ' = 900, which is 180, and that turns the downward-drawn arrow to point up.
                    _MyArrow.RealAngle = _CourseAngle
                End If
                ' The first fix only seeds _lastCoordinate. The arrow needs a second, different
                ' position, and a repeated position exits above without updating it or raising
                ' GpsChangedEvent.
                _lastCoordinate = CurcorMap
                RaiseEvent GpsChangedEvent()
            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' Event raised when the GPS is updating.
        ''' </summary>
        Public Event GpsChangedEvent()


        ''' <summary>
        ''' Sets the course speed threshold of the GPS display.
        ''' </summary>
        Public Sub SetCourseSpeedThreshold(ByVal Value As Double)
            If _gpsDisplay IsNot Nothing Then
                _gpsDisplay.CourseSpeedThreshold = Value
            End If
        End Sub

        ''' <summary>
        ''' Any previous display is disposed first, so repeated calls do not stack displays on the
        ''' map.
        ''' </summary>
        Private Sub InitGPS()
            Try
                If Not _gpsDisplay Is Nothing Then
                    _gpsDisplay.Dispose()
                    System.GC.Collect()
                End If
                _gpsDisplay = New CustomGpsDisplay
                _gpsDisplay.GpsConnection = _gpsConnection
                _gpsDisplay.ShowTrail = False
                ' The display does not pan by itself; panning is done in GpsChanged and follows
                ' _AutoPan.
                _gpsDisplay.AutoPan = False
                _gpsDisplay.TrailLength = 20
                _gpsDisplay.Map = _map

                ' Create a new marker symbol to define the GPS location symbol.
                Dim MySymbol As New SimpleMarkerSymbol(Color.Black, 1, _
             System.Drawing.Color.Red, My.MySettings.Default.gpsPointSize, SimpleMarkerStyle.Circle)
                ' Clearing first leaves the configured circle as the only location symbol.
                _gpsDisplay.LocationSymbol.Symbols.Clear()
                _gpsDisplay.LocationSymbol.Symbols.Add(MySymbol)

                ' The cast throws if the first course symbol is not an ArrowSymbol. Like any
                ' failure here, that is reported in a message box and leaves _GPSActive False.
                CType(_gpsDisplay.CourseSymbol.First, ESRI.ArcGIS.Mobile.Gps.ArrowSymbol).MarkerSize = My.MySettings.Default.gpsArrowSize

                Try
                    _map.Invalidate()
                Catch ex As Exception

                End Try

                _GPSActive = True
            Catch ex As Exception
                Dim mgbt As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.OkOnly)
                _GPSActive = False
            End Try

        End Sub

        ''' <summary>
        ''' Activate the gps:
        ''' </summary>
        Public Sub ActivateGPS()
            ' Order matters: DisconnectGPS creates the connection that InitGPS binds to the
            ' display and that MobileGPSGoto receives.
            DisconnectGPS()

            If _gpsConnection IsNot Nothing AndAlso _gpsConnection.IsOpen Then
                InitGPS()
            Else
                _GPSActive = False
            End If

            'Create a fix timer to start monitoring
            GpsFixTimerStart()

            _myGpsGoto = New MobileGPSGoto(_map, _gpsConnection, _CallerForm)

        End Sub

        ''' <summary>
        ''' Desactivate the gps:
        ''' :* handle the event unsubscription
        ''' :* Close the gps connection
        ''' </summary>
        Public Sub DeactivateGPS()
            _GPSActive = False
            ' We want to be sure that the new connection won't be disturbed by an old fix
            Me._firstLoad = True
            GpsFixTimerStop()
            RemoveHandler _map.MapPaint, AddressOf Map_MapPaint
            Me.HideBuffer()
            If Not _gpsDisplay Is Nothing Then
                _gpsDisplay.Dispose()
            End If
            _gpsDisplay = Nothing
            If _gpsTrail IsNot Nothing Then
                _gpsTrail.Dispose()
                _gpsTrail = Nothing
            End If
            ' The connection is closed but kept, so the Connection property still returns it after
            ' deactivation.
            If _gpsConnection IsNot Nothing Then
                Try
                    _gpsConnection.Close()
                Catch ex As Exception

                End Try
            End If
            System.GC.Collect()
        End Sub


        Private Sub GpsFixTimerStop()
            ' Stop the Fix Timer
            If _gpsFixTimer IsNot Nothing Then
                _gpsFixTimer.Stop()
            End If
        End Sub

#Region "IDisposable Support"
        ''' <summary>
        ''' Dispose the object from the class
        ''' </summary>
        ''' <param name="disposing"></param>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me._disposedValue Then
                If disposing Then
                    ' Deactivate GPS functionality
                    GpsFixTimerStop()

                    ' Remove handlers for map access
                    RemoveHandler _map.MapPaint, AddressOf Map_MapPaint

                    ' Close connection to the GPS
                    If Not _gpsConnection Is Nothing Then
                        _gpsConnection.Close()

                    End If

                    If _gpsBuffer IsNot Nothing Then
                        _gpsBuffer.Dispose()
                        _gpsBuffer = Nothing
                    End If

                    If Not _gpsDisplay Is Nothing Then
                        _gpsDisplay.Dispose()
                        _gpsDisplay = Nothing
                    End If

                    If _gpsTrail IsNot Nothing Then
                        _gpsTrail.Dispose()
                        _gpsTrail = Nothing
                    End If

                    _gpsConnection = Nothing

                End If
            End If
            ' This is set even when disposing is False, so a later Dispose(True) does nothing.
            Me._disposedValue = True
            System.GC.Collect()
        End Sub

        ' Ce code a été ajouté par Visual Basic pour permettre l'implémentation correcte du modèle Dispose.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Ne modifiez pas ce code. Placez le code de nettoyage dans Dispose(ByVal disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
            System.GC.Collect()
        End Sub
#End Region

#End Region

        ''' <summary>
        ''' Arrow symbol drawn according to the course angle.
        ''' </summary>
        Private Class CourseArrowSymbol
            Inherits SimpleMarkerSymbol
            Implements IOrientableSymbol

            Public Sub New(ByVal outlineColor As System.Drawing.Color, ByVal outlineWidth As Short, _
                           ByVal fillColor As System.Drawing.Color, ByVal markerSize As Short, ByVal style As SimpleMarkerStyle)
                MyBase.New(outlineColor, outlineWidth, fillColor, markerSize, style)
            End Sub

            Public Overrides Sub Draw(ByVal mapSurface As MapSurface, ByVal geometry As IGeometry)
                Dim pen As New Pen(Brushes.Blue)
                mapSurface.DrawGeometry(pen, New SolidBrush(System.Drawing.Color.Red), 20, geometry)
            End Sub

            Public Overrides Sub DrawArea(ByVal mapSurface As MapSurface, ByVal coordinates As ICollection(Of Geometries.Coordinate))
                MyBase.DrawArea(mapSurface, coordinates)
            End Sub

            ''' <summary>
            ''' Draws the arrow at the given coordinate, rotated to the course angle and the map rotation.
            ''' </summary>
            Public Overrides Sub DrawPoint(ByVal mapSurface As MapSurface, ByVal coordinate As Geometries.Coordinate)
                ' Seven vertices: a shaft 10 px wide from center.Y - 15 to center.Y + 10, then a
                ' head 20 px wide with its tip at center.Y + 20.
                Dim points(6) As System.Drawing.Point
                Dim center As System.Drawing.Point = mapSurface.Map.ToClient(coordinate)
                points(0) = New System.Drawing.Point(center.X - 5, center.Y - 15)
                points(1) = New System.Drawing.Point(center.X + 5, center.Y - 15)
                points(2) = New System.Drawing.Point(center.X + 5, center.Y + 10)
                points(3) = New System.Drawing.Point(center.X + 10, center.Y + 10)
                points(4) = New System.Drawing.Point(center.X, center.Y + 20)
                points(5) = New System.Drawing.Point(center.X - 10, center.Y + 10)
                points(6) = New System.Drawing.Point(center.X - 5, center.Y + 10)
                ' The transform is reset before and after drawing, so the rotation does not build
                ' up between draws or carry over into later drawing on the same Graphics. Any
                ' transform already set on it is discarded as well.
                mapSurface.Graphics.ResetTransform()
                ' Translating to the centre and back makes the rotation pivot on the GPS point.
                mapSurface.Graphics.TranslateTransform(center.X, center.Y)
                Console.WriteLine(Angle)
                ' RealAngle drives the rotation, not the interface Angle. The extra 180 degrees
                ' turns the arrow, which is drawn tip down. Adding the map rotation keeps the
                ' arrow aligned with the ground when the map is rotated.
                mapSurface.Graphics.RotateTransform(CSng(RealAngle + 180.0 + mapSurface.Map.RotationAngle))
                mapSurface.Graphics.TranslateTransform(-center.X, -center.Y)
                mapSurface.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                mapSurface.Graphics.DrawPolygon(Pens.Black, points)
                mapSurface.Graphics.FillPolygon(New SolidBrush(System.Drawing.Color.Red), points)
                mapSurface.Graphics.ResetTransform()
            End Sub

            Public Property Angle As Double Implements IOrientableSymbol.Angle

            Public Property RealAngle As Double
        End Class

    End Class
End Namespace
