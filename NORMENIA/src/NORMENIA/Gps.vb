' Adapts a ZylSoft GPS receiver to the ArcGIS Mobile GpsConnection. Opening reads the saved COM
' port and baud rate from application settings. When no usable port is stored, it scans the serial
' ports behind a cancellable wait dialog and saves the result before creating the receiver.
' Receiver events then copy position, precision, satellites, course and speed onto the inherited
' connection properties. Position and disconnect events raise GpsChanged so map displays refresh.
' Closing shuts the receiver and drops the reference.
Imports System.Runtime
Imports ZylSoft.Gps
Imports System.Threading

Namespace NORMENIA
Public Class Gps
    Inherits ESRI.ArcGIS.Mobile.Gps.GpsConnection

    Private WithEvents _gpsReceiver As GpsReceiver


    Protected Overrides Sub OnOpen()
        MyBase.OnOpen()

        ' This runs first, so the stored port is upper-cased and stripped of "COM" before the
        ' check below compares it with bare port numbers such as "3".
        Dim PortValider = ValidePort()
        ZylSoft.Gps.BaseGpsReceiver.UnlockKey = "YOUR-ZYLGPS-UNLOCK-KEY"

        ' Detection runs when the port is blank, is the placeholder text, or is not among the
        ' system's current serial ports; Or does not short-circuit, so all three tests are
        ' evaluated.
        If My.Settings.port = "" Or My.Settings.port = "Search..." Or Not IsInArrayPort(My.Settings.port) Then
            Dim dictGps As KeyValuePair(Of SerialCommPort, SerialBaudRate)? = Gps.AutoDetect
            ' No value means the scan found nothing or the user cancelled, and the method returns
            ' without creating a receiver.
            If Not dictGps.HasValue Then
                If My.Settings.UseFrench Then
                    MsgBox("Recherche de port GPS annulée.", vbInformation, My.Settings.NORMENIA_Version)
                Else
                    Dim result As MsgBoxResult = MsgBox("GPS port search canceled.", vbInformation, My.Settings.NORMENIA_Version)
                End If
                Exit Sub
            End If


            ' The detected pair is saved so that the next open takes the stored-port branch.
            My.Settings.port = dictGps.Value.Key
            My.Settings.baudrate = dictGps.Value.Value
            My.Settings.Save()
            ' The port text loses any "COM" prefix and is parsed as an integer before the cast to
            ' SerialCommPort; CInt throws if the text is not numeric.
            _gpsReceiver = New GpsReceiver(CType(CInt(My.Settings.port.Replace("COM", "")), SerialCommPort), CType(CInt(My.Settings.baudrate), SerialBaudRate))
        Else
            _gpsReceiver = New GpsReceiver(CType(CInt(My.Settings.port.Replace("COM", "")), SerialCommPort), CType(CInt(My.Settings.baudrate), SerialBaudRate))
            ' The 200 reading interval is applied only on this stored-port branch.
            _gpsReceiver.Interval = 200
        End If
        Thread.Sleep(1000)
        _gpsReceiver.AutoReconnect = True
        _gpsReceiver.Open()
    End Sub


    Private Function ValidePort() As Boolean
        My.Settings.port = Replace(My.Settings.port.ToUpper, "COM", "")
        My.Settings.Save()

        Return True
    End Function

    ''' <summary>
    ''' Maps a baud-rate string to its SerialBaudRate value; any unlisted text, including an empty
    ''' string, yields 9600.
    ''' </summary>
    Private Function GetBaudRate(ByVal vBaudRate As String) As SerialBaudRate
        Select Case vBaudRate
            Case "4800"
                Return 4800
            Case "9600"
                Return 9600
            Case "14400"
                Return 14400
            Case "19200"
                Return 19200
            Case "38400"
                Return 38400
            Case "57600"
                Return 57600
            Case "115200"
                Return 115200
            Case Else
                Return 9600
        End Select
    End Function

    ''' <summary>
    ''' Returns the single detected port and baud pair, or the user's choice among several, or no
    ''' value when the scan gives a null or empty list.
    ''' </summary>
    Shared Function AutoDetect() As KeyValuePair(Of SerialCommPort, SerialBaudRate)?

        Using gpsTmp As GpsReceiver = New GpsReceiver
            Dim WaitDialog As New FrmWait
            Try

                WaitDialog.LabGPS.Visible = True
                WaitDialog.btnCancel.Visible = True

                Dim Cancel As Boolean = False
                ' Cancel is shared by both lambdas: clicking the button sets it and hides the
                ' dialog, and the next Detecting callback copies it into e.Cancel to stop the
                ' scan.
                AddHandler WaitDialog.btnCancel.Click, Sub()
                                                           Cancel = True
                                                           WaitDialog.Visible = False

                                                       End Sub
                WaitDialog.TopMost = True
                WaitDialog.Show()

                AddHandler gpsTmp.Detecting, Sub(sender, e)
                                                 e.Cancel = Cancel
                                                 ' Shows the port and baud rate currently being
                                                 ' probed.
                                                 WaitDialog.TextBox1.Text = String.Concat(e.Port.ToString, " ", e.BaudRate.ToString)

                                             End Sub
                ' Scans the baud range from 4800 to 115200 on each port, and the call blocks until
                ' the scan ends.
                Dim list As Dictionary(Of SerialCommPort, SerialBaudRate) = gpsTmp.DetectAllGps(4800, 115200)

                ' List is empty.  No gps devices attached.
                WaitDialog.Close()
                If (list Is Nothing) OrElse (list.Count = 0) Then
                    Return Nothing
                End If

                ' List contains 1 gps device.
                If list.Count = 1 Then
                    Return list.Single
                End If

                ' List contains 2 or more gps devices.
                Dim port As String = Nothing
                ' With several devices, the user picks a port by its text, and the pair whose key
                ' text matches that choice is returned.
                Dim frm As FrmChoixGPS = New FrmChoixGPS(list.Keys.Select(Function(x) x.ToString).ToList)
                Dim res As DialogResult = frm.ShowDialog()
                port = frm.SelectedPort
                Return list.First(Function(x) x.Key.ToString = port)

            Finally
                ' The dialog is disposed on every exit path, including the early returns, while
                ' the Using block disposes the temporary receiver.
                If WaitDialog IsNot Nothing Then
                    WaitDialog.Dispose()
                End If
            End Try

        End Using
    End Function


    Protected Overrides Sub OnClose()
        MyBase.OnClose()
        ' Any exception from closing is caught, including the null reference when opening exited
        ' before a receiver existed; clearing the field makes the next open build a new receiver.
        Try
            _gpsReceiver.Close()
            _gpsReceiver = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Names are compared without "COM". Numbers above 40 are reduced to the leading digits that Val
    ''' reads, so "COM45" becomes "45". The placeholder always counts as present.
    ''' </summary>
    Private Function IsInArrayPort(ByVal value As String) As Boolean
        Dim myarray As ArrayList = New ArrayList

        If value = "Search..." Then
            Return True
        End If

        ' Each system port name is reduced to the same bare form that ValidePort stores, so the
        ' IndexOf comparison lines up.
        For Each s As String In IO.Ports.SerialPort.GetPortNames
            s = Replace(s.ToUpper, "COM", "")

            If Val(s) > 40 Then
                s = Val(s).ToString
            End If
            myarray.Add(s)
        Next
        If myarray.IndexOf(value) < 0 Then
            Return False
        Else
            Return True
        End If
    End Function



    ''' <summary>
    ''' Copies each position into the inherited properties and marks a valid fix; GpsChangeType and
    ''' RaiseGpsChanged come last so handlers such as CustomGpsDisplay.OnGpsChanged read the new
    ''' latitude and longitude.
    ''' </summary>
    Private Sub OnPosition2DChanged(ByVal sender As Object, ByVal e As ZylSoft.Gps.DmsPositionEventArgs) Handles _gpsReceiver.Position2DChanged
        Me.Latitude = e.Position.LatitudeAsDecimalDegrees
        Me.Longitude = e.Position.LongitudeAsDecimalDegrees
        ' A Pdop or Hdop of -1 is reported as NaN.
        Me.PositionDilutionOfPrecision = If(e.Position.Pdop <> -1.0, e.Position.Pdop, Double.NaN)
        Me.HorizontalDilutionOfPrecision = If(e.Position.Hdop <> -1.0, e.Position.Hdop, Double.NaN)
        Me.DateTime = e.Position.GetLocalDateTime

        Me.FixStatus = ESRI.ArcGIS.Mobile.Gps.GpsFixStatus.GpsFix

        Me.GpsChangeType = ESRI.ArcGIS.Mobile.Gps.GpsChangeType.PositionChanged
        Me.RaiseGpsChanged(EventArgs.Empty)
    End Sub

    Private Sub OnSatellitesReceived(ByVal sender As Object, ByVal e As EventArgs) Handles _gpsReceiver.SatellitesReceived
        ' Both lists are cleared, then refilled from the same receiver satellites, so after each
        ' update the in-view and used-in-fix lists hold identical entries.
        Me.SatellitesInView.Clear()
        Me.SatellitesUsedInFix.Clear()

        For Each sat As Satellite In _gpsReceiver.Position.Satellites
            Me.SatellitesInView.Add(New ESRI.ArcGIS.Mobile.Gps.Satellite(sat.PseudoRandomCode, _
                                                                         sat.Elevation, _
                                                                         sat.Azimuth, _
                                                                         sat.SignalToNoiseRatio))
            Me.SatellitesUsedInFix.Add(New ESRI.ArcGIS.Mobile.Gps.Satellite(sat.PseudoRandomCode, _
                                                                         sat.Elevation, _
                                                                         sat.Azimuth, _
                                                                         sat.SignalToNoiseRatio))
        Next

        ' The count is taken from the receiver's position, not from the length of the lists.
        Me.FixSatelliteCount = _gpsReceiver.Position.SatelliteCount

    End Sub

    Private Sub OnCourseChanged(ByVal sender As Object, ByVal e As ZylSoft.Gps.ParamEventArgs) Handles _gpsReceiver.CourseChanged
        Me.Course = e.Value
    End Sub

    Private Sub OnSpeedChanged(ByVal sender As Object, ByVal e As ZylSoft.Gps.ParamEventArgs) Handles _gpsReceiver.SpeedChanged
        Me.Speed = e.Value
    End Sub

    ''' <summary>
    ''' Marks the fix invalid without raising GpsChanged.
    ''' </summary>
    Private Sub OnIdle(ByVal sender As Object, ByVal e As ZylSoft.Gps.DmsPositionEventArgs) Handles _gpsReceiver.Idle
        Me.FixStatus = ESRI.ArcGIS.Mobile.Gps.GpsFixStatus.Invalid
    End Sub

    ''' <summary>
    ''' Resets fix status, satellites and count, then raises GpsChanged so displays show the lost
    ''' connection.
    ''' </summary>
    Private Sub OnDisconnected(ByVal sender As Object, ByVal e As ZylSoft.Gps.ConnectionEventArgs) Handles _gpsReceiver.Disconnected
        Me.FixStatus = ESRI.ArcGIS.Mobile.Gps.GpsFixStatus.Invalid
        Me.SatellitesInView.Clear()
        Me.SatellitesUsedInFix.Clear()
        Me.FixSatelliteCount = 0
        Me.RaiseGpsChanged(EventArgs.Empty)
    End Sub

End Class
End Namespace
