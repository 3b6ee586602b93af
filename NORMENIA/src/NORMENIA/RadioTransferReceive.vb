' Receives location lines over TCP or UDP, chosen by a setting, and turns each into a queued
' Location record plus an OnLocationReceived event. Start launches one background worker that owns
' the socket, and received bytes travel through ReportProgress to the ProgressChanged handler.
' That handler feeds them, under a lock, into a shared text buffer that is split into lines and
' parsed. GetLocations drains the queue, and Stop only clears the running flag that the worker's
' loops poll.
Imports System.Text
Imports Dart.Sockets


Namespace NORMENIA

Public Class RadioTransferReceive
    Public Class Location
        Public Value As String
        Public colorID As String
        Public machineID As String
        Public Sub New(value As String, colorID As String, machineID As String)
            Me.Value = value
            Me.colorID = colorID
            Me.machineID = machineID
        End Sub
    End Class

    Public Shared Event OnLocationReceived(location As String, Color As String, machineID As String)
    Public Shared Event OnMessageReceived(location As String, machineID As String)
    Public Shared Event OnError(message As String)

    Private Shared WithEvents _backgroundWorkerUDP As New ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}

    Private Shared serverTCP As Server
    Private Shared _machineID As String
    Private Shared _isRunning As Boolean
    Private Shared backBuffer As String = ""
    Private Shared ReadOnly backBufferLock As New Object


    Private Shared _locations As New List(Of Location)

    Public Shared ReadOnly Property IsRunning() As Boolean
        Get
            Return _isRunning
        End Get
    End Property

    ''' <summary>
    ''' Calling Start while the worker is still busy only updates the machine ID and the flag; no
    ''' second worker starts.
    ''' </summary>
    Public Shared Sub Start(machineID As String)
        _machineID = machineID
        _isRunning = True
        If (Not _backgroundWorkerUDP.IsBusy) Then
            _backgroundWorkerUDP.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' The worker sees the cleared flag only when its loop next checks it: after the one-second
    ''' sleep for TCP, or after the current Receive returns for UDP.
    ''' </summary>
    Public Shared Sub [Stop]()
        _isRunning = False
    End Sub

    Private Shared Sub SerialPort_DataReceived(ByVal m_Data() As Byte)

        Dim messages As New List(Of String)
        backBuffer = backBuffer & Encoding.ASCII.GetString(m_Data)

        ' Text with no line feed waits for more data, and an unfinished line that grows past 8192
        ' characters is discarded so the buffer stays bounded.
        If (Not backBuffer.Contains(vbLf)) Then
            If (backBuffer.Length > 8192) Then
                backBuffer = ""
            End If
            Exit Sub
        End If

        ' Every piece except the last ended with a line feed, so it is a whole line, and the last
        ' piece is the unfinished rest. For example, "A\r\nB" yields the message "A" and leaves
        ' "B" buffered.
        Dim splitted() As String = backBuffer.Split(vbLf)
        For Each splittedLocation In splitted.Take(splitted.Length - 1)
            messages.Add(splittedLocation.TrimEnd(ControlChars.Cr))
        Next
        backBuffer = splitted.Last

        For Each message In messages
            ' A failing line is reported through OnError and does not stop the lines after it.
            Try
                ParseLocationData(message)
            Catch ex As Exception
                RaiseEvent OnError(ex.Message)
            End Try
        Next
    End Sub

    Private Shared Sub _backgroundWorkerUDP_DoWork(sender As System.ComponentModel.BackgroundWorker, e As System.ComponentModel.DoWorkEventArgs) Handles _backgroundWorkerUDP.DoWork
        ' The transport is read from the settings once per worker run, so a changed setting
        ' applies only after the worker ends and Start runs again.
        If (Support.SettingsModule.Settings.IpTransferTcp) Then
            serverTCP = New Server
            serverTCP.Start(AddressOf OnNewConnection, Support.SettingsModule.Settings.RadioTransferPort, Nothing)

            While (_isRunning)
                Threading.Thread.Sleep(1000)
            End While
            serverTCP.Stop()


        Else

            Using udpClient = New Udp()
                udpClient.SocketOption.ReceiveBufferSize *= 64
                udpClient.SocketOption.ReceiveTimeout = 0


                udpClient.Open(Support.SettingsModule.Settings.RadioTransferPort)
                Dim incomingBuffer(8191) As Byte

                While _isRunning
                    Dim received As Datagram = Nothing
                    Try

                        received = udpClient.Receive(incomingBuffer)
                        If received IsNot Nothing Then
                            ' Only the Count bytes at Offset are copied out, so the next Receive
                            ' can reuse incomingBuffer without changing bytes already handed on.
                            _backgroundWorkerUDP.ReportProgress(0, received.Buffer.Skip(received.Offset).Take(received.Count).ToArray)
                        End If
                    Catch ex As Exception
                        RaiseEvent OnError(ex.Message)
                        Threading.Thread.Sleep(1000)
                    End Try

                End While
            End Using
        End If


    End Sub


    Private Shared Sub OnNewConnection(ByVal sender As TcpBase, ByVal state As Object)
        Dim incomingBuffer(8191) As Byte
        Dim received As Dart.Sockets.Data
        ' Only whole lines go on to the shared buffer, so the chunks of connections that are open
        ' at the same time do not mix; an unfinished line left at the disconnect is dropped.
        Dim pending As New List(Of Byte)
        Do
            received = sender.Read(incomingBuffer)

            If received IsNot Nothing Then
                pending.AddRange(received.Buffer.Skip(received.Offset).Take(received.Count))
                Dim lineEnd As Integer = pending.LastIndexOf(10)
                If lineEnd >= 0 Then
                    _backgroundWorkerUDP.ReportProgress(0, pending.GetRange(0, lineEnd + 1).ToArray)
                    pending.RemoveRange(0, lineEnd + 1)
                ElseIf pending.Count > 8192 Then
                    pending.Clear()
                End If
            End If

        Loop While sender.State = Dart.Sockets.ConnectionState.Connected
    End Sub

    ''' <summary>
    ''' Every chunk from every transport passes through this handler under the lock, so only one
    ''' chunk at a time reaches backBuffer.
    ''' </summary>
    Private Shared Sub _backgroundWorkerUDP_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles _backgroundWorkerUDP.ProgressChanged
        Try
            Dim buffer() As Byte = CType(e.UserState, Byte())
            SyncLock backBufferLock
                SerialPort_DataReceived(buffer)
            End SyncLock

        Catch ex As Exception
            RaiseEvent OnError(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lines shorter than five characters, or with fewer than four '|' fields, are skipped
    ''' silently. For example, "M1|7|12|34" gives machine "M1", color "7" and value "12,N, 34". A
    ''' fifth field is appended only when there are exactly five fields, so with six or more,
    ''' everything from the fifth field on is ignored.
    ''' </summary>
    Private Shared Sub ParseLocationData(ByVal locationData As String)
        If (locationData.Length < 5) Then
            Exit Sub
        End If

        If (locationData = "ack") Then
            Exit Sub
        End If

        Dim Parts() As String = locationData.Split("|")
        If (Parts.Length < 4) Then
            Exit Sub
        End If

        Dim machineID As String = Parts(0)
        Dim colorCode As String = Parts(1)
        Dim value As String = Parts(2) & ",N, " & Parts(3)
        If (Parts.Length = 5) Then
            value = value & ",N, " & Parts(4)
        End If

        SyncLock _locations
            _locations.Add(New Location(value, colorCode, machineID))
        End SyncLock

        RaiseEvent OnLocationReceived(value, colorCode, machineID)
    End Sub

    ''' <summary>
    ''' Returns all locations queued since the previous call and empties the queue under the
    ''' parser's lock, so each location is handed out once.
    ''' </summary>
    Public Shared Function GetLocations() As List(Of Location)
        SyncLock _locations
            Dim l As New List(Of Location)(_locations)
            _locations.Clear()
            GetLocations = l
        End SyncLock
    End Function
End Class

End Namespace
