' Queues location strings and text messages from any thread and forwards them to a configured
' radio address from one background worker. Start checks the configured IP and launches the worker
' loop, which every second first drains the location list in batches and then the message queue
' one item at a time. Each item goes out as an ASCII line ending in CR LF, over TCP or UDP
' depending on settings. Stop only clears the running flag, so the loop ends after its current
' pass and sleep.
Imports System.Net
Imports System.Net.Sockets
Imports Dart.Sockets
Imports System.ComponentModel
Imports Support

Namespace NORMENIA
Public Class RadioTransferSend

    ''' <summary>
    ''' Raised directly on the worker thread from DoWork, or through ProgressChanged when the
    ''' progress value is -1.
    ''' </summary>
    Public Shared Event OnError(ByVal message As String)
    Public Shared Event OnLocationSent(ByVal count As Integer)

    Private Structure Coordinate2
        Public Latitude As Double
        Public Longitude As Double
    End Structure

    ''' <summary>
    ''' WorkerReportsProgress must be True because the send loops call ReportProgress, which
    ''' otherwise throws.
    ''' </summary>
    Private Shared WithEvents _backgroundWorker As New BackgroundWorker With {.WorkerReportsProgress = True}
    ''' <summary>
    ''' Parsed by Start and read by every send; holds an address only, with the port taken from
    ''' settings at each send.
    ''' </summary>
    Private Shared _ipEndPoint As IPAddress
    Private Shared _isRunning As Boolean
    ''' <summary>
    ''' Shared with calling threads; every access that changes it is guarded by SyncLock on the list
    ''' itself.
    ''' </summary>
    Private Shared _locationsToSend As New List(Of String)
    Private Shared _messagesToSend As New Queue(Of String)

    Public Shared ReadOnly Property IsRunning() As Boolean
        Get
            Return _isRunning
        End Get
    End Property

    Public Shared Sub AddLocationToSend(ByVal location As String)
        SyncLock _locationsToSend
            _locationsToSend.Add(location)
        End SyncLock
    End Sub

    Public Shared Sub AddMessageToSend(ByVal message As String)
        SyncLock _messagesToSend
            _messagesToSend.Enqueue(message)
        End SyncLock
    End Sub

    Public Shared Sub Start()
        'validations
        If SettingsModule.Settings.RadioTransferIp = "" Then
            Throw New ApplicationException("No Radio Ip Address")
        End If
        ' Both checks throw before _isRunning is set, so a bad address never starts the worker.
        If Not IPAddress.TryParse(SettingsModule.Settings.RadioTransferIp, _ipEndPoint) Then
            Throw New ApplicationException("Radio Ip Address format not valid: " & SettingsModule.Settings.RadioTransferIp)
        End If

        _isRunning = True

        ' Calling Start again while the worker is still busy makes RunWorkerAsync throw, after
        ' _isRunning has already been set.
        _backgroundWorker.RunWorkerAsync()
    End Sub

    Public Shared Sub [Stop]()
        _isRunning = False
    End Sub

    Private Shared Sub Background_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _backgroundWorker.DoWork
        While _isRunning

            Try
                'locations
                While _locationsToSend.Count > 0
                    Dim locationsToSend As List(Of String)
                    SyncLock _locationsToSend
                        locationsToSend = New List(Of String)(_locationsToSend)
                        _locationsToSend.Clear()
                    End SyncLock
                    SendLocations(locationsToSend)
                End While

                'messages
                While _messagesToSend.Count > 0
                    Dim message As String = ""
                    SyncLock _messagesToSend
                        message = _messagesToSend.Dequeue()
                    End SyncLock
                    SendMessage(message)
                End While

            Catch ex As Exception
                RaiseEvent OnError(ex.Message)
            End Try

            System.Threading.Thread.Sleep(1000)
        End While
    End Sub

    Private Shared Sub Background_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _backgroundWorker.ProgressChanged
        ' A value of -1 carries error text in UserState; any other value counts as one sent
        ' location.
        If e.ProgressPercentage = -1 Then
            RaiseEvent OnError(CStr(e.UserState))
        Else
            RaiseEvent OnLocationSent(1)
        End If
    End Sub

    Private Shared Sub SendMessageUdp(ByVal message As String)
        ' Encoding.ASCII turns non-ASCII characters into '?'.
        Dim dataBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(message + ControlChars.Cr + ControlChars.Lf)

        If SettingsModule.Settings.IpTransferTcp Then
            ' A new TCP connection is opened and closed for each message.
            Using tcpSocket As New Tcp
                'if connection is established, it returns immediately. If not, it blocks for the specified period of time, during which it tries to connect
                tcpSocket.Connect(New TcpSession(New Dart.Sockets.IPEndPoint(_ipEndPoint, SettingsModule.Settings.RadioTransferPort)))
                'sending data
                Dim sentData As Dart.Sockets.Data = tcpSocket.Write(dataBytes)
                tcpSocket.Close()
            End Using
        Else
            Using udpSocket As New Udp
                ' Binding to IPAddress.Any with port 0 lets the system choose the local address
                ' and port.
                udpSocket.Open(New System.Net.IPEndPoint(System.Net.IPAddress.Any, 0))
                'sending data
                Dim sentDatagram As Dart.Sockets.Datagram = udpSocket.Send(dataBytes, New Dart.Sockets.IPEndPoint(_ipEndPoint, SettingsModule.Settings.RadioTransferPort))
                udpSocket.Close()
            End Using
        End If
    End Sub

    Private Shared Sub SendLocationsUdp(ByVal locationsToSend As List(Of String))
        If SettingsModule.Settings.IpTransferTcp Then
            ' One TCP connection carries the whole batch, with no pause between lines.
            Using tcpSocket As New Tcp
                tcpSocket.Connect(New TcpSession(New Dart.Sockets.IPEndPoint(_ipEndPoint, SettingsModule.Settings.RadioTransferPort)))
                For Each location As String In locationsToSend
                    Dim dataBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(location + ControlChars.Cr + ControlChars.Lf)

                    tcpSocket.Write(dataBytes)
                    ' One report per location, so OnLocationSent fires once per line written.
                    _backgroundWorker.ReportProgress(0)
                Next
                tcpSocket.Close()
            End Using
        Else
            Using udpSocket As New Udp
                udpSocket.Open(New System.Net.IPEndPoint(System.Net.IPAddress.Any, 0))
                For Each location As String In locationsToSend

                    Dim dataBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(location + ControlChars.Cr + ControlChars.Lf)

                    'CONEXION UDP
                    'sending data
                    Dim sentDatagram As Dart.Sockets.Datagram = udpSocket.Send(dataBytes, New Dart.Sockets.IPEndPoint(_ipEndPoint, SettingsModule.Settings.RadioTransferPort))
                    _backgroundWorker.ReportProgress(0)
                    ' IpTransferSleep is a pause in milliseconds between datagrams; zero sends
                    ' them back to back.
                    If SettingsModule.Settings.IpTransferSleep <> 0 Then
                        System.Threading.Thread.Sleep(SettingsModule.Settings.IpTransferSleep)
                    End If
                Next
                udpSocket.Close()
            End Using
        End If
    End Sub

    Private Shared Sub SendLocations(ByVal locationsToSend As List(Of String))
        SendLocationsUdp(locationsToSend)
    End Sub

    Private Shared Sub SendMessage(ByVal message As String)
        ' For a message "hello", the line sent is "$VALVOBEX1,4,hello" followed by CR LF.
        SendMessageUdp("$VALVOBEX1,4," & message)
    End Sub

End Class
End Namespace
