' Moves location data between field machines over either a serial radio link or an IP link, and
' also holds several toolbar and map handlers. The two init routines start the chosen transport
' and subscribe this form to its events; received locations raise a shared counter and are logged,
' and sending reads an exported file line by line, queues each line, then queues a closing
' resource line. The send and receive buttons share the _ftpSending flag, so a click while either
' runs is ignored, and each clears the flag in Finally. Imported files are deleted after
' ImportGeometryLayer returns, whether it succeeded or not.
Imports System.Threading
Imports System.Data.SQLite
Imports System.Management

Imports System.Net.Sockets
Imports System.Linq
Imports System.Linq.Expressions
Imports System.IO


Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.SpatialReferences
Imports ESRI.ArcGIS.Mobile.Geodatabase

Imports ESRI.ArcGIS.Mobile.Gps
Imports System.IO.Ports
Imports System.Globalization
Imports Support

Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

    Friend WithEvents ChkCreWpts As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Imports one named file from the import folder, then every file there matching a resource
    ''' pattern. Each file is deleted after import whatever ImportGeometryLayer returns, so the next
    ''' run does not import it again. Nothing happens when the cache has no feature sources.
    ''' </summary>
    Private Sub ClearCacheDataUp()
        If MobileCache1.FeatureSources Is Nothing Then Exit Sub
#Disable Warning BC42105 ' La fonction ne correspond pas à tous les chemins de code pour renvoyer une valeur
#Disable Warning BC42106 ' L'opérateur conditionnel 'If' ne correspond pas à tous les chemins de code pour renvoyer une valeur (identification du type impossible)
        Dim strfilefrom As String = IO.Path.Combine(SettingsModule.Settings.PathProjet, SettingsModule.Settings.ImportWifi) & ResourceStrings.GetString(74613)
#Enable Warning BC42106 ' L'opérateur conditionnel 'If' ne correspond pas à tous les chemins de code pour renvoyer une valeur (identification du type impossible)
#Enable Warning BC42105 ' La fonction ne correspond pas à tous les chemins de code pour renvoyer une valeur
        ' A failed delete is ignored here, so the file can be imported again on a later call.
        If IO.File.Exists(strfilefrom) Then

            If ImportGeometryLayer(strfilefrom) Then
                Try
                    IO.File.Delete(strfilefrom)
                Catch exp As Exception

                End Try
            Else
                Try
                    IO.File.Delete(strfilefrom)
                Catch exp As Exception

                End Try
            End If

        End If
        strfilefrom = IO.Path.Combine(SettingsModule.Settings.PathProjet, SettingsModule.Settings.ImportWifi)
        Dim strfilelist() As String = IO.Directory.GetFiles(strfilefrom, ResourceStrings.GetString(38242))

        If strfilelist.Length > 0 Then
            For Each file As String In strfilelist
                ' The per-file Try keeps one failing import or delete from stopping the rest of
                ' the loop.
                Try
                    If ImportGeometryLayer(file) Then
                        Try
                            IO.File.Delete(file)
                        Catch ex As Exception
                            ' Only a failed delete after a successful import shows a message;
                            ' after a failed import the delete error is silent.
                            Dim rez As MsgBoxResult
                            rez = MsgBox(ex.Message)
                        End Try
                    Else
                        Try
                            IO.File.Delete(file)
                        Catch ex As Exception

                        End Try
                    End If

                Catch ex As Exception

                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs a management query built from resource strings and invokes a named method with
    ''' UInteger.MaxValue and bVisible as its two arguments. Exit For means only the first returned
    ''' object is called. Errors are shown in a message box.
    ''' </summary>
    Private Shared Sub ChangeBrigthness(ByVal bVisible As Byte)
        Try
            Dim mgmtScope As New ManagementScope(ResourceStrings.GetString(75857))
            Dim slctQuery As New SelectQuery(ResourceStrings.GetString(75874))
            Dim mosQuery As New ManagementObjectSearcher(mgmtScope, slctQuery)
            Dim moc As ManagementObjectCollection = mosQuery.Get()
            For Each mo As ManagementObject In moc
                Dim o As Object = mo.InvokeMethod(ResourceStrings.GetString(75929), New Object() {UInteger.MaxValue, bVisible})
                Exit For
            Next
            moc.Dispose()
            mosQuery.Dispose()
        Catch ex As Exception
            Dim rez As MsgBoxResult
            rez = MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ButBuffer_EnabledChanged(sender As Object, e As System.EventArgs) Handles But_Area.EnabledChanged
        ' The sender is late-bound here. The background image is copied from CreateWaypointsCheckBox while
        ' enabled and cleared otherwise.
        If sender.Enabled Then
            Application.DoEvents()
            sender.BackgroundImage = CreateWaypointsCheckBox.BackgroundImage
        Else
            sender.BackgroundImage = Nothing
        End If
    End Sub

    Private Sub ButOptionBuffer_Click(sender As Object, e As System.EventArgs) Handles ButOptionBuffer.Click
        Try
            ' The map action is cleared before the dialog opens; any failure doing so is ignored.
            Map1.MapAction = Nothing
        Catch ex As Exception

        End Try
        Dim frm1 As New FrmBufferSetting
        Dim myResut1 As DialogResult = frm1.ShowDialog
        ' The dialog result is not checked. Whenever the map wrapper exists, the GPS buffer is
        ' redrawn with the default size from settings, so any size saved by the dialog takes
        ' effect at once.
        If Not _valvobexMobileMap Is Nothing Then
            _valvobexMobileMap.MobileGPS.ShowBuffer(SettingsModule.Settings.defaultBufferSize)
            SystemHelper.HasCheckedSerial = True
        End If
        frm1.Dispose()
        GC.Collect()
    End Sub

    Private Sub ButConfig_Click(sender As Object, e As EventArgs) Handles butUserCfg.Click
        Dim AFrmUser As New FrmUser
        Dim myresult As DialogResult = AFrmUser.ShowDialog
        AFrmUser.Dispose()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Sends in two stages over the IP transport. Recent points for Day are always exported and
    ''' sent. Machine IDs follow only when both SendWpts and InclusionPts are true. Each path joins
    ''' PathProjet, a resource separator, and Exportwifi combined with a resource file name.
    ''' Pass_to_radio does the same through the serial transport.
    ''' </summary>
    Private Sub Pass_to_wifi(ByVal InclusionPts As Boolean, ByVal Day As Integer)
        If ExportRecentPoints(Day) Then
            Dim strPathWpts As String = SettingsModule.Settings.PathProjet & ResourceStrings.GetString(19239) & IO.Path.Combine(SettingsModule.Settings.Exportwifi, ResourceStrings.GetString(57125))
            SendLocationsDF(strPathWpts)
        End If
        If Not SettingsModule.Settings.SendWpts Then Exit Sub
        If Not InclusionPts Then Exit Sub
        If ExportMachineIds() Then
            Dim strPathWpts As String = SettingsModule.Settings.PathProjet & ResourceStrings.GetString(19239) & IO.Path.Combine(SettingsModule.Settings.Exportwifi, ResourceStrings.GetString(74934))
            SendLocationsDF(strPathWpts)
        End If
    End Sub

    Private Sub Pass_to_radio(ByVal InclusionPts As Boolean, ByVal Day As Integer)
        If ExportRecentPoints(Day) Then
            Dim strPathWpts As String = SettingsModule.Settings.PathProjet & ResourceStrings.GetString(19239) & IO.Path.Combine(SettingsModule.Settings.Exportwifi, ResourceStrings.GetString(57125))
            SendLocations(strPathWpts)
        End If
        If Not SettingsModule.Settings.SendWpts Then Exit Sub
        If Not InclusionPts Then Exit Sub
        If ExportMachineIds() Then
            Dim strPathWpts As String = SettingsModule.Settings.PathProjet & ResourceStrings.GetString(19239) & IO.Path.Combine(SettingsModule.Settings.Exportwifi, ResourceStrings.GetString(74934))
            SendLocations(strPathWpts)
        End If

    End Sub

    Private Sub ButTReceiveWifi_Click(sender As Object, e As EventArgs) Handles ButTReceiveWifi.Click, MnureceiveWifi.Click
        If _ftpSending Then Exit Sub
        ' The flag is set before the cache check, so the Finally clears it on the early exit too.
        _ftpSending = True
        Try
            If MobileCache1.FeatureSources Is Nothing Then Exit Sub
            ' Leftover import files are taken in before ImportWifiTrack runs.
            ClearCacheDataUp()

            If ImportWifiTrack() Then
                ' This file is deleted only after a successful track import; a failed import
                ' leaves it in place.
                Dim strfilefrom As String = IO.Path.Combine(SettingsModule.Settings.PathProjet, SettingsModule.Settings.ImportWifi) & ResourceStrings.GetString(74644)
#Disable Warning BC42105 ' La fonction ne correspond pas à tous les chemins de code pour renvoyer une valeur
#Disable Warning BC42106 ' L'opérateur conditionnel 'If' ne correspond pas à tous les chemins de code pour renvoyer une valeur (identification du type impossible)
                Try
                    If IO.File.Exists(strfilefrom) Then
                        IO.File.Delete(strfilefrom)
                    End If
                Catch ex As Exception

                End Try
#Enable Warning BC42106 ' L'opérateur conditionnel 'If' ne correspond pas à tous les chemins de code pour renvoyer une valeur (identification du type impossible)
#Enable Warning BC42105 ' La fonction ne correspond pas à tous les chemins de code pour renvoyer une valeur
            End If
        Finally
            _ftpSending = False
        End Try
    End Sub

#Disable Warning BC42105 ' La fonction ne correspond pas à tous les chemins de code pour renvoyer une valeur
#Disable Warning BC42106 ' L'opérateur conditionnel 'If' ne correspond pas à tous les chemins de code pour renvoyer une valeur (identification du type impossible)
    ''' <summary>
    ''' Runs only when SendByRadio is set and the configured port exists. The serial transfer starts
    ''' with the port, the machine number and XOnXOff or RTS handshaking. Handlers are added on
    ''' every call, so a second call would run each handler twice per event.
    ''' </summary>
    Private Sub InitTargetDevisXP()
        If SettingsModule.Settings.SendByRadio Then
            If CheckPortName(SettingsModule.Settings.ComTransferMach) Then
                SerialTransfer.Start(SettingsModule.Settings.ComTransferMach, SettingsModule.Settings.NoAbbateuse, IIf(SettingsModule.Settings.XonXoff, Handshake.XOnXOff, Handshake.RequestToSend))
                AddHandler SerialTransfer.OnLocationReceived, AddressOf Me.TargetOnLocationReceived
                AddHandler SerialTransfer.OnLocationWGS84Received, AddressOf Me.TargetOnLocationWGS84Received
                AddHandler SerialTransfer.OnLocationSent, AddressOf Me.LocationSent
                AddHandler SerialTransfer.OnMessageReceived, AddressOf Me.TargetOnMessageReceived
                AddHandler SerialTransfer.OnHDataReceived, AddressOf Me.HDataReceived
                ButSendRadio.Visible = True
            End If
        End If
    End Sub

#Enable Warning BC42106 ' L'opérateur conditionnel 'If' ne correspond pas à tous les chemins de code pour renvoyer une valeur (identification du type impossible)
#Enable Warning BC42105 ' La fonction ne correspond pas à tous les chemins de code pour renvoyer une valeur
    ''' <summary>
    ''' Normalises each port name to the resource prefix plus its number. The name is upper-cased,
    ''' the prefix is removed, Val reads the number and the prefix is put back, so the prefix
    ''' followed by "07" becomes the prefix followed by "7". ArrayList.IndexOf compares strings
    ''' exactly and case-sensitively, so Supportedports must already be in that form. The message
    ''' appears only when UseMachTranfert is set, but the result is False either way.
    ''' </summary>
    Private Function CheckPortName(Supportedports As String) As Boolean
        Dim serialPortnames As New ArrayList
        For Each Port As String In IO.Ports.SerialPort.GetPortNames
            Port = Replace(Port.ToUpper, ResourceStrings.GetString(29759), "")
            ' A number above 40 is reduced to the leading digits that Val reads, so "51" stays 51.
            If Val(Port) > 40 Then Port = Val(Port).ToString
            serialPortnames.Add(ResourceStrings.GetString(29759) & Val(Port).ToString)
        Next
        If serialPortnames.IndexOf(Supportedports) < 0 Then
            If SettingsModule.Settings.UseMachTranfert Then
                Dim rez As MsgBoxResult
                If SettingsModule.Settings.UseFrench Then
                    rez = MsgBox(ResourceStrings.GetString(75962) & Supportedports & ResourceStrings.GetString(76015), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                Else
                    MsgBox(ResourceStrings.GetString(76145) & Supportedports & ResourceStrings.GetString(76204), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                End If


            End If
            Return False
        End If
        Return True
    End Function

    Private Sub TargetOnLocationReceived(ByVal textLine As String, ByVal parse As [String], ByVal dataRate As [String])
        ' Interlocked keeps the shared count correct if events arrive on different threads.
        Dim c As Integer = Interlocked.Increment(_receivedLocationCount)
        ' BeginInvoke queues the text update on the form's thread and returns without waiting.
        Dim asyncUpdateTextBoxesObject As IAsyncResult = Me.BeginInvoke(New ActionHandler(AddressOf UpdateWifiReceiveText))
        DebugLog.AddLine(dataRate.ToString & ResourceStrings.GetString(40528) & parse & ResourceStrings.GetString(40528) & textLine)
    End Sub

    Private Sub TargetOnLocationWGS84Received(ByVal x As Double, ByVal y As Double, ByVal parse As [String], ByVal dataRate As [String], ByVal gpsTime As Long)
        Interlocked.Increment(_receivedLocationCount)
        Dim asyncUpdateTextBoxesObject As IAsyncResult = Me.BeginInvoke(New ActionHandler(AddressOf RefreshWifiReceiveText))
        ' Logs y before x. The invariant culture keeps a dot as the decimal separator whatever the
        ' device locale. This path refreshes the text through RefreshWifiReceiveText, not
        ' UpdateWifiReceiveText.
        DebugLog.AddLine(dataRate.ToString & ResourceStrings.GetString(74920) & parse & ResourceStrings.GetString(74920) & y.ToString(CultureInfo.InvariantCulture) & ResourceStrings.GetString(74920) & x.ToString(CultureInfo.InvariantCulture) & ResourceStrings.GetString(74920) & gpsTime.ToString)
    End Sub

    Private Sub HDataReceived(ByVal textLine As String)
        HDataWriter.AddLineToWrite(textLine)
    End Sub
    ''' <summary>
    ''' Both transports' message events are routed here; received messages have no effect.
    ''' </summary>
    Private Sub TargetOnMessageReceived(ByVal textLine As String, ByVal dataRate As [String])

    End Sub

    Private Sub SendLocations(ByVal strfilename As String)
        ' FileShare.ReadWrite lets the file be read while another handle still has it open for
        ' writing. Exceptions are not caught in this method.
        Using sr As New System.IO.StreamReader(New System.IO.FileStream(strfilename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
            Dim line As String = sr.ReadLine()
            Do While Not (line Is Nothing)
                SerialTransfer.AddLocationToSend(line)
                line = sr.ReadLine()
            Loop
            ' The closing line is queued after the last file line, and also for an empty file.
            SerialTransfer.AddLocationToSend(ResourceStrings.GetString(76287))
        End Using

    End Sub

    ''' <summary>
    ''' Runs only when SendByIP is set. The receiver gets the machine number, and received locations
    ''' are pulled by a 500 ms timer, not raised as events.
    ''' </summary>
    Private Sub InitTargetDevisXPWifi()
        If SettingsModule.Settings.SendByIP Then
            RadioTransferSend.Start()
            RadioTransferReceive.Start(SettingsModule.Settings.NoAbbateuse)
            AddHandler RadioTransferSend.OnLocationSent, AddressOf Me.LocationSent
            AddHandler RadioTransferReceive.OnMessageReceived, AddressOf Me.TargetOnMessageReceived

            ButSendRadio.Visible = True
            _timerTransfertIP.Interval = 500
            _timerTransfertIP.Start()
        End If
    End Sub

    Private Sub CheckTCPIN() Handles _timerTransfertIP.Tick
        Try
            ' Each tick drains the locations received since the last tick. An empty list leaves
            ' the counter and button text unchanged.
            Dim locations As List(Of RadioTransferReceive.Location) = RadioTransferReceive.GetLocations()
            If (Not locations.Any()) Then
                Exit Sub
            End If
            _receivedLocationCount += locations.Count
            ButTReceiveWifi.Text = _receivedLocationCount.ToString
            For Each locationReceive In locations
                DebugLog.AddLine([locationReceive].machineID.ToString & ResourceStrings.GetString(40528) & [locationReceive].colorID & ResourceStrings.GetString(40528) & [locationReceive].Value)
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds a RadioCounter carrying the sent count and runs its update synchronously on the
    ''' form's thread. DoEvents then lets the UI repaint. Errors from Invoke are ignored.
    ''' </summary>
    Private Sub LocationSent(ByVal value As Integer)
        Dim ajda As New RadioCounter()
        ajda.Owner = Me
        ajda.Increment = value
        Try
            Me.Invoke(New ActionHandler(AddressOf ajda.UpdateRadioCount))
            Application.DoEvents()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same flow as SendLocations, but queues to the IP sender and swallows errors. If reading
    ''' fails partway, the lines already queued stay queued and the closing line is not added.
    ''' </summary>
    Private Sub SendLocationsDF(ByVal strfilename As String)
        Try
            Using sr As New System.IO.StreamReader(New System.IO.FileStream(strfilename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
                Dim line As String = sr.ReadLine()
                Do While Not (line Is Nothing)
                    RadioTransferSend.AddLocationToSend(line)
                    line = sr.ReadLine()
                Loop
                RadioTransferSend.AddLocationToSend(ResourceStrings.GetString(76287))
            End Using
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ButSendRadio_Click(sender As Object, e As EventArgs) Handles ButSendRadio.Click
        If _ftpSending Then Exit Sub
        _ftpSending = True
        Try
            If MobileCache1.FeatureSources Is Nothing Then Exit Sub
            ' The send counter restarts at zero for each send.
            _radioSendCount = 0
            Dim frm As New Frm_Day_to_send
            Dim Day As Integer = 1
            frm.ShowDialog()
            ' Selection replaces the default of 1 whatever the dialog returned.
            Day = frm.Selection
            frm.Dispose()
            GC.Collect()
            ' Radio takes precedence when both transports are enabled. With neither enabled,
            ' nothing is sent.
            If SettingsModule.Settings.SendByRadio Then
                Pass_to_radio(True, Day)
            Else
                If SettingsModule.Settings.SendByIP Then
                    Pass_to_wifi(True, Day)
                End If
            End If
        Finally
            _ftpSending = False
        End Try
    End Sub

    Private Sub ButPosition_Click(sender As Object, e As System.EventArgs) Handles ButGPSPosi.Click
        If Not _valvobexMobileMap Is Nothing Then
            If Not _valvobexMobileMap.MobileGPS Is Nothing Then
                ' The position dialog receives the GPS serial connection, the cache's spatial
                ' reference and the map's GPS object before it is shown.
                Dim frm1 As New FrmPosition
                frm1._serialPortConnection = GpsConnection1
                frm1.SpatialReference = MobileCache1.SpatialReference
                frm1.LmmobileGPS = _valvobexMobileMap.MobileGPS
                Dim myresult As DialogResult = frm1.ShowDialog
                frm1.Dispose()
            End If
        End If
        GC.Collect()
    End Sub

    Private Sub ButRotaR_Click(sender As Object, e As EventArgs) Handles ButRotaR.Click
        ' Each click adds 5 degrees. The limit is checked before the step, so 175 goes to 180 and
        ' no further. Val reads non-numeric label text as 0.
        If Val(LabRotation.Text) < 180 Then
            LabRotation.Text = (Val(LabRotation.Text) + 5).ToString
            Try
                Map1.RotationAngle = Val(LabRotation.Text)
                Map1.Invalidate()
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub ButRotaL_Click(sender As Object, e As EventArgs) Handles ButRotaL.Click
        ' Each click subtracts 5 degrees, down to -180 when starting from a multiple of 5.
        If Val(LabRotation.Text) > -180 Then
            LabRotation.Text = (Val(LabRotation.Text) - 5).ToString
            Try
                Map1.RotationAngle = Val(LabRotation.Text)
                Try
                    Map1.Invalidate()
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub lblInclusion_TextChanged(sender As Object, e As EventArgs) Handles lblInclusion.TextChanged
        ' Label text alone drives visibility, and visibility drives the blink timer below, so
        ' setting the text starts or stops blinking.
        If lblInclusion.Text = "" Then
            lblInclusion.Visible = False
        Else
            lblInclusion.Visible = True
        End If
    End Sub

    Private Sub lblInclusion_VisibleChanged(sender As Object, e As EventArgs) Handles lblInclusion.VisibleChanged
        If lblInclusion.Visible Then
            TimerBlink.Start()
        Else
            TimerBlink.Stop()
        End If
    End Sub


    Private Sub TimerBlink_Tick(sender As Object, e As EventArgs) Handles TimerBlink.Tick


        ' Swaps red and white each tick. If the back colour starts as anything other than white,
        ' the first tick sets it to white.
        If lblInclusion.BackColor = Color.White Then
            lblInclusion.BackColor = Color.Red
            lblInclusion.ForeColor = Color.White
        Else
            lblInclusion.BackColor = Color.White
            lblInclusion.ForeColor = Color.Red
        End If
    End Sub

    Private Sub Buttest_Click(sender As Object, e As EventArgs) Handles Buttest.Click
        Dim serial As String = ResourceStrings.GetString(76304)
        Dim Key2 As String = ResourceStrings.GetString(76323)
        ' The result of this call is not used.
        Dim rez As Boolean = ClassLibrary1.UserControl1.ReadGerm(serial, Key2)
    End Sub


    Private Sub ButPlay_EnabledChanged(sender As Object, e As EventArgs) Handles ButPlay.EnabledChanged

        ' The info label follows ButPlay's enabled state only when SeeTracklogmsg is set;
        ' otherwise its visibility is left unchanged.
        If SettingsModule.Settings.SeeTracklogmsg Then
            LabIInfoRecord.Visible = ButPlay.Enabled
        End If

    End Sub
End Class
End Namespace
