' Watches a sensor on a serial port from a class with only shared members, and shows its state on
' two labels supplied by the caller. Start creates a serial client and a background worker. The
' worker's loop connects the port whenever it is neither connecting nor connected, reports the
' signal about once a second so ProgressChanged can paint NoSignalLabel, and acts as a watchdog.
' OnData sets Signal when a chunk contains "$". When loop passes outrun data events by more than
' 300, the worker power-cycles the USB device whose name contains "SACRIFICATOR LX" through Stop,
' then restarts on the configured port.
Imports Support
Imports wclSerial

Namespace NORMENIA
Public Class SacrificatorSensor

    Private Shared WithEvents Monitor As New wclUsbMonitor
    ''' <summary>
    ''' Both labels must be assigned before Start, since they are used without a Nothing check and a
    ''' missing label throws NullReferenceException.
    ''' </summary>
    Public Shared Property NoSignalLabel As Label
    Public Shared Property OnDataLabel As Label
    Public Shared ReadOnly Property Signal As Boolean
        Get
            Return _Signal
        End Get
    End Property
    Private Shared _Signal As Boolean
    ''' <summary>
    ''' The watchdog compares this count of OnData events with _compteurNoData, the count of worker
    ''' loop passes.
    ''' </summary>
    Private Shared _compteurData As Integer = 0
    Private Shared _compteurNoData As Integer = 0
    Private Shared WithEvents _serialPort As wclSerial.wclSerialClient
    Private Shared WithEvents _readBackgroudWorker As System.ComponentModel.BackgroundWorker


    ''' <summary>
    ''' Returns the first enumerated device whose upper-cased friendly name contains "SACRIFICATOR
    ''' LX". If there is no match it returns an empty FriendlyName; if enumeration fails,
    ''' FriendlyName stays Nothing. Callers test FriendlyName &lt;&gt; "", and VB string comparison
    ''' treats Nothing as "", so both cases read as not found.
    ''' </summary>
    Private Shared Function GetSacrificatorDevice() As UsbDeviceInfo
        Dim devices() As wclUsbDevice = Nothing

        Dim bm_dev As New UsbDeviceInfo

        Dim res As Integer = Monitor.EnumDevices(devices)
        If res <> 0 Then
            ' The error code is formatted with a format string taken from the resource table.
            MessageBox.Show("Error : " & res.ToString(ResourceStrings.GetString(32562)))
            Return bm_dev
        End If


        If devices Is Nothing Then
            bm_dev.FriendlyName = ""
            Return bm_dev
        End If
        For Each dev As wclUsbDevice In devices
            If dev.FriendlyName.ToUpper().Contains("SACRIFICATOR LX") = True Then

                bm_dev.FriendlyName = dev.FriendlyName
                bm_dev.HardwareId = dev.HardwareId
                bm_dev.Manufacturer = dev.Manufacturer
                bm_dev.InstanceId = dev.Instance
                bm_dev.ClassGuid = dev.ClassGuid
                bm_dev.Enabled = dev.Enabled

                Return bm_dev

            End If

        Next 'dev
        bm_dev.FriendlyName = ""

        Return bm_dev

    End Function 'GetSacrificatorDevice

    ''' <summary>
    ''' Returns True only when the monitor's Start returns 0; otherwise it shows the code and
    ''' returns False.
    ''' </summary>
    Private Function AUsbStart() As Boolean
        Dim res As Integer
        res = Monitor.Start()
        If res <> 0 Then
            Dim diagRes As Windows.Forms.DialogResult = MessageBox.Show("Could not start USB Monitor Error Code=" + res.ToString(ResourceStrings.GetString(32562)))
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' A device that is not found counts as success, so only a non-zero code from Monitor.Enable
    ''' gives False; DisableDevice follows the same rule.
    ''' </summary>
    Private Shared Function EnableDevice() As Boolean
        Dim dev As New UsbDeviceInfo

        dev = GetSacrificatorDevice()
        If dev.FriendlyName <> "" Then
            Dim res As Integer = Monitor.Enable(dev.InstanceId)
            If res <> 0 Then
                Return False
            End If
        End If
        Return True
    End Function

    Private Shared Function DisableDevice() As Boolean
        Dim dev As New UsbDeviceInfo
        dev = GetSacrificatorDevice()
        If dev.FriendlyName <> "" Then
            Dim res As Integer = Monitor.Disable(dev.InstanceId)
            If res <> 0 Then
                Return False
            End If
        End If

        Return True
    End Function

    Public Shared Sub Start(serialPortName As String)
        ' This is the Boolean overload that only paints NoSignalLabel red; it does not touch the
        ' USB device. The label turns red even when the port name is blank.
        EnableDevice(False)
        If serialPortName.Trim = "" Then Exit Sub

        ' The client is not connected here; the worker loop calls Connect. Assigning the
        ' WithEvents field moves the OnConnect and OnData handlers to the new client.
        _serialPort = New wclSerial.wclSerialClient
        _serialPort.DeviceName = serialPortName

        ' A previous worker is told to cancel, so its loop exits at its next CancellationPending
        ' check.
        If _readBackgroudWorker IsNot Nothing Then
            _readBackgroudWorker.CancelAsync()
            _readBackgroudWorker.Dispose()
            GC.Collect()
        End If

        _readBackgroudWorker = New System.ComponentModel.BackgroundWorker
        _readBackgroudWorker.WorkerReportsProgress = True
        _readBackgroudWorker.WorkerSupportsCancellation = True
        _readBackgroudWorker.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Cancels the worker, disconnects any client, then disables and re-enables the USB device in
    ''' that order, to power-cycle it.
    ''' </summary>
    Public Shared Sub [Stop]()
        If _readBackgroudWorker IsNot Nothing Then
            _readBackgroudWorker.CancelAsync()
            _readBackgroudWorker.Dispose()
        End If

        If _serialPort IsNot Nothing Then
            Dim res = _serialPort.Disconnect()
            DisableDevice()
            Dim result = EnableDevice()

            GC.Collect()
        Else
            DisableDevice()
            Dim result = EnableDevice()

            GC.Collect()
        End If
    End Sub

    ''' <summary>
    ''' Runs on each OnConnect. It reads the current settings, changes them to 9600 baud, 8 data
    ''' bits, no parity, DTR and RTS off, and writes them back.
    ''' </summary>
    Private Shared Sub Init() Handles _serialPort.OnConnect
        Dim c As Integer
        Dim config As wclSerial.wclSerialConfig
        c = _serialPort.GetConfig(config)

        config.BaudRate = 9600
        config.Parity = wclSerial.wclSerialParity.wclPaNone
        config.ByteSize = 8
        config.DtrControl = wclSerial.wclSerialDtrControl.wclDsDisable
        config.RtsControl = wclSerial.wclSerialRtsControl.wclRsDisable

        Dim res As Integer = _serialPort.SetConfig(config)


    End Sub

    Private Shared Sub _serialPort_OnData(ByVal Sender As Object, ByVal Data() As Byte) Handles _serialPort.OnData
        _compteurData += 1
        Dim s As String = System.Text.Encoding.UTF8.GetString(Data)
        ' Only chunks with something other than line feeds update the signal. For example, a lone
        ' line feed leaves _Signal as it was, while any chunk holding "$" sets it True.
        If s.Trim(ControlChars.Lf).Any() Then
            _Signal = s.Contains("$")
            SystemHelper.IsDirty = _Signal
        End If

        ' Invoke runs the update on the label's thread. Each event appends "T" or "F"; text longer
        ' than 10 characters is cleared first, so the trace holds at most 11 characters.
        OnDataLabel.Invoke(New ActionHandler(Sub()
                                                 If OnDataLabel.Text.Count() > 10 Then OnDataLabel.Text = ""
                                                 OnDataLabel.Text &= SystemHelper.IsDirty.ToString().First()
                                             End Sub))

    End Sub

    Private Shared Sub _readBackgroudWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _readBackgroudWorker.DoWork
        Do While Not DirectCast(sender, System.ComponentModel.BackgroundWorker).CancellationPending
            _compteurNoData += 1
            ' When the port is down, False is reported first so the label turns red, and Connect
            ' is invoked on the label's thread.
            If _serialPort.State <> wclCommunication.wclClientState.csConnecting AndAlso _serialPort.State <> wclCommunication.wclClientState.csConnected Then
                _readBackgroudWorker.ReportProgress(0, False)
                _Signal = False
                Try
                    NoSignalLabel.Invoke(New ActionHandler(Sub() _serialPort.Connect()))
                Catch ex As Exception
                    ' A failed Connect waits 5 seconds and retries, skipping the progress report
                    ' and the watchdog for that pass.
                    MsgBox(ex.Message)
                    Threading.Thread.Sleep(5000)
                    Continue Do
                End Try

            End If
            _readBackgroudWorker.ReportProgress(0, _Signal)
            Threading.Thread.Sleep(1000)
            ' Each pass sleeps about 1 second. For example, 350 passes against 40 data events
            ' gives 310, which is over 300 and triggers a reset.
            If _compteurNoData - _compteurData > 300 Then
                Try
                    Dim d = GetSacrificatorDevice()
                    If d.FriendlyName <> "" Then
                        ' Stop cancels this worker, and Start creates a replacement, so this loop
                        ' ends at its next cancellation check.
                        [Stop]()
                        Threading.Thread.Sleep(1000)
                        NoSignalLabel.Invoke(New ActionHandler(Sub() Start(Settings.BluetoothSensorPort)))
                        SystemHelper.RetryCount += 1
                    End If
                Catch ex As Exception
                    ' If the restart failed after this worker was cancelled, a fresh worker is
                    ' started on the UI thread, but only if this worker is still current or the
                    ' current one is idle.
                    If DirectCast(sender, System.ComponentModel.BackgroundWorker).CancellationPending AndAlso (_readBackgroudWorker Is sender OrElse Not _readBackgroudWorker.IsBusy) Then
                        NoSignalLabel.Invoke(New ActionHandler(Sub()
                                                                   _readBackgroudWorker = New System.ComponentModel.BackgroundWorker
                                                                   _readBackgroudWorker.WorkerReportsProgress = True
                                                                   _readBackgroudWorker.WorkerSupportsCancellation = True
                                                                   _readBackgroudWorker.RunWorkerAsync()
                                                               End Sub))
                    End If

                Finally
                    _compteurNoData = 0
                    _compteurData = 0
                End Try

                Try
                    ' Each reset appends a timestamped line to this log; any write error is
                    ' ignored.
                    Dim fic As String = IO.Path.Combine(Settings.PathProjet, "Bluetooth_Log.txt")
                    Using sw As New IO.StreamWriter(fic, True)
                        sw.WriteLine(Now.ToString("yyyy.MM.dd:HH:mm:ss") & " : Reset du bluetooth GPS Sacrificator")
                    End Using
                Catch ex As Exception

                End Try

            ElseIf _compteurNoData > 200000 Then
                _compteurNoData = 0
                _compteurData = 0
            End If
        Loop

    End Sub

    ''' <summary>
    ''' BackgroundWorker raises this on the thread that called RunWorkerAsync, so the label can be
    ''' changed directly.
    ''' </summary>
    Private Shared Sub _readBackgroudWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles _readBackgroudWorker.ProgressChanged
        EnableDevice(CBool(e.UserState))
    End Sub

    ''' <summary>
    ''' Paints NoSignalLabel red for False and green for True, both with white text. The text comes
    ''' from resource strings chosen by Settings.UseFrench.
    ''' </summary>
    Private Shared Sub EnableDevice(isEnabled As Boolean)
        If Not isEnabled Then
            If Settings.UseFrench Then
                NoSignalLabel.BackColor = Color.Red
                NoSignalLabel.ForeColor = Color.White
                NoSignalLabel.Text = ResourceStrings.GetString(129462)
            Else
                NoSignalLabel.BackColor = Color.Red
                NoSignalLabel.ForeColor = Color.White
                NoSignalLabel.Text = ResourceStrings.GetString(129501)
            End If
        Else
            If Settings.UseFrench Then
                NoSignalLabel.BackColor = Color.Green
                NoSignalLabel.ForeColor = Color.White
                NoSignalLabel.Text = ResourceStrings.GetString(129558)
            Else
                NoSignalLabel.BackColor = Color.Green
                NoSignalLabel.ForeColor = Color.White
                NoSignalLabel.Text = ResourceStrings.GetString(129599)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Value type holding the fields copied from a matched wclUsbDevice; InstanceId is the key
    ''' passed to Monitor.Enable and Monitor.Disable.
    ''' </summary>
    Private Structure UsbDeviceInfo
        Public FriendlyName As String
        Public HardwareId As String
        Public Manufacturer As String
        Public InstanceId As String
        Public ClassGuid As System.Guid
        Public Enabled As Boolean
    End Structure

End Class
End Namespace
