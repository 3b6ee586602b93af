Imports System.Net.Sockets.Socket
Imports System.Net
Imports System.Net.Sockets

Namespace NORMENIA
''' <summary>
''' Runs one receive cycle per background-worker run: wait for a UDP broadcast, connect back to the
''' sender over TCP to announce itself, accept one TCP connection on the message port, read a
''' length-prefixed UTF-8 text and report it, then wait for SendMessageRead before acknowledging.
''' RunWorkerCompleted starts the next cycle while m_isRunning stays True.
''' </summary>
Public Class WifiMessageAutoReceive
    ''' <summary>
    ''' Both events are raised from ProgressChanged, not directly from the worker thread's code.
    ''' </summary>
    Public Shared Event OnMessage(message As String)
    Public Shared Event OnError(message As String)

    ''' <summary>
    ''' The only stop signal the worker sees; each wait loop checks it between sleeps, so Stop takes
    ''' effect at the next poll rather than at once.
    ''' </summary>
    Private Shared m_isRunning As Boolean
    Public Shared ReadOnly Property IsRunning As Boolean
        Get
            Return m_isRunning
        End Get
    End Property

    ''' <summary>
    ''' Set by the public SendMessageRead and read and reset by the private overload on the worker
    ''' thread.
    ''' </summary>
    Private Shared m_sendMessageRead = False
    Private Shared WithEvents _backgroudWorker As New System.ComponentModel.BackgroundWorker() With {.WorkerReportsProgress = True}

    Public Shared Sub Start()
        m_isRunning = True
        ' If a cycle is already running, Start only sets the flag, and that cycle restarts itself
        ' on completion.
        If Not _backgroudWorker.IsBusy Then
            _backgroudWorker.RunWorkerAsync()
        End If
    End Sub

    Public Shared Sub [Stop]()
        m_isRunning = False
    End Sub

    Private Shared Sub _backgroudWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles _backgroudWorker.DoWork
        Try
            Dim ip As IPAddress = WaitForBroadcast()
            If ip IsNot Nothing Then
                ConnectToserver(ip)
                Using messageSocket As Socket = GetSocketForQuickMessages()
                    GetFileStatus(messageSocket)
                    SendMessageRead(messageSocket)
                End Using
            End If
        Catch ex As Exception
            ' Progress -1 marks an error, which ProgressChanged turns into OnError; any other
            ' value, here 100, carries a received message.
            _backgroudWorker.ReportProgress(-1, ex.Message)
            If m_isRunning Then
                ' Delays the automatic restart after a failure so a failing peer is not retried in
                ' a tight loop; skipped when stopping.
                System.Threading.Thread.Sleep(5000)
            End If
        End Try
    End Sub

    Public Shared Sub SendMessageRead()
        m_sendMessageRead = True
    End Sub

    Private Shared Sub _backgroudWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _backgroudWorker.RunWorkerCompleted
        If m_isRunning Then
            ' Restarts the whole cycle, beginning again with waiting for a new broadcast.
            _backgroudWorker.RunWorkerAsync()
        End If
    End Sub

    Private Shared Sub _backgroudWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles _backgroudWorker.ProgressChanged
        If e.ProgressPercentage = -1 Then
            RaiseEvent OnError(CStr(e.UserState))
        Else
            RaiseEvent OnMessage(CStr(e.UserState))
        End If
    End Sub

    Private Shared Function WaitForBroadcast() As System.Net.IPAddress
        Dim remoteIpEndPoint As New System.Net.IPEndPoint(IPAddress.Any, WifiTransfer.BROADCAST_PORT_MESSAGE)
        Using udpClient As New Sockets.UdpClient(remoteIpEndPoint)
            ' The receive is polled every 500 ms so that a Stop can close the client; the Catch
            ' below then maps the ObjectDisposedException from EndReceive to Nothing.
            Dim ar As IAsyncResult = udpClient.BeginReceive(Nothing, udpClient)
            Do Until ar.IsCompleted
                System.Threading.Thread.Sleep(500)
                If Not m_isRunning Then
                    udpClient.Close()
                End If
            Loop
            Try
                ' EndReceive overwrites remoteIpEndPoint with the sender's endpoint; the payload
                ' is ignored and only that sender's address is used.
                Dim recivedData As Byte() = udpClient.EndReceive(ar, remoteIpEndPoint)
                Return remoteIpEndPoint.Address
            Catch ex As ObjectDisposedException
                Return Nothing
            End Try
        End Using
        Return Nothing
    End Function
    Private Shared Sub ConnectToserver(address As IPAddress)
        Dim connectionCounter As Integer = 0
        Dim isConnected = False
        Do
            connectionCounter += 1
            ' Up to 50 attempts 200 ms apart, roughly 10 seconds plus connect time, before the
            ' exception reaches DoWork's error handling.
            If connectionCounter > 50 Then
                Throw New Exception
            End If
            Try
                Using socket As New Sockets.Socket(Sockets.AddressFamily.InterNetwork, Sockets.SocketType.Stream, Sockets.ProtocolType.Tcp)
                    ' Connecting to the response port and sending BROADCAST_MESSAGE tells the
                    ' broadcaster to reach this side; the socket is closed right after.
                    socket.Connect(address, WifiTransfer.BROADCAST_RESPONSE_PORT)

                    Dim buf As Byte() = System.Text.Encoding.UTF8.GetBytes(WifiTransfer.BROADCAST_MESSAGE)
                    Dim receivedByteSize As Integer = socket.Send(buf)
                End Using
                isConnected = True
            Catch ex As Exception
                Threading.Thread.Sleep(200)
            End Try
        Loop Until isConnected
    End Sub

    Private Shared Function GetSocketForQuickMessages() As Socket
        Using socket As New Sockets.Socket(Sockets.AddressFamily.InterNetwork, Sockets.SocketType.Stream, Sockets.ProtocolType.Tcp)
            socket.Blocking = True
            ' The listener is created per cycle and disposed by the Using on return, leaving only
            ' the accepted socket open for the caller.
            socket.Bind(New IPEndPoint(IPAddress.Any, WifiTransfer.MESSAGE_PORT))
            socket.Listen(100)
            socket.ReceiveTimeout = 30000
            Dim ar As IAsyncResult = socket.BeginAccept(Nothing, socket)
            Dim counter As Int32 = 0
            ' Polls every 200 ms and throws after 100 polls, about 20 seconds, or as soon as Stop
            ' clears m_isRunning.
            Do Until ar.IsCompleted
                counter += 1
                Threading.Thread.Sleep(200)
                If Not m_isRunning Or counter > 100 Then
                    Throw New Exception
                End If
            Loop
            Try
                Return socket.EndAccept(ar)
            Catch ex As ObjectDisposedException
                Return Nothing
            End Try
        End Using
        Return Nothing
    End Function

    Private Shared Sub GetFileStatus(socket As Socket)
        Dim size As Long = GetFileSize(socket)
        Dim remainingBytes As Long = size
        Dim buffer As Byte() = New Byte(4095) {}
        Dim receivedBytes As Integer = 0
        Dim startTime = Date.Now
        Dim sb As New System.Text.StringBuilder
        Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
        ' Sized for the largest number of characters one full 4096-byte buffer can decode to.
        Dim chars As Char() = New Char(System.Text.Encoding.UTF8.GetMaxCharCount(buffer.Length) - 1) {}
        Do
            ' Never asks for more than the bytes still announced, so reading stops exactly at the
            ' message end.
            receivedBytes = socket.Receive(buffer, 0, Math.Min(remainingBytes, WifiTransfer.FILE_CONTENT_BUFFER_SIZE), SocketFlags.None)
            remainingBytes -= receivedBytes
            ' The Decoder keeps incomplete multibyte sequences between calls, so a UTF-8 character
            ' split across two receives still decodes once.
            sb.Append(chars, 0, decoder.GetChars(buffer, 0, receivedBytes, chars, 0))
            ' A zero-byte receive while bytes remain means the peer closed before the announced
            ' length arrived.
            If Not socket.Connected OrElse (receivedBytes = 0 AndAlso remainingBytes > 0) Then
                Throw New Exception
            End If
        Loop Until remainingBytes = 0

        _backgroudWorker.ReportProgress(100, sb.ToString)
    End Sub

    Private Shared Function GetFileSize(socket As Socket) As Long
        Dim receivedBytes As Integer = 0
        Dim remainingBytes As Integer = WifiTransfer.FILE_SIZE_LENGTH
        Dim size As Byte() = New Byte(WifiTransfer.FILE_SIZE_LENGTH - 1) {}
        Do Until remainingBytes = 0
            ' Fills the next unfilled offset each time; with 8 bytes and a first receive of 3, the
            ' next call asks for 5 bytes at offset 3.
            receivedBytes = socket.Receive(size, WifiTransfer.FILE_SIZE_LENGTH - remainingBytes, remainingBytes, SocketFlags.None)
            If receivedBytes = 0 Then Throw New Exception
            remainingBytes -= receivedBytes
        Loop
        ' The prefix is read as big-endian: with 8 bytes 00 00 00 00 00 00 01 00, reversing on a
        ' little-endian host makes ToInt64 return 256.
        If BitConverter.IsLittleEndian Then
            Array.Reverse(size)
        End If
        Return BitConverter.ToInt64(size, 0)
    End Function

    Private Shared Sub SendMessageRead(socket As Socket)
        ' Polls every 500 ms until SendMessageRead is called or Stop clears m_isRunning; only the
        ' first case sends the single 0xFF acknowledgement byte.
        Do While m_isRunning
            If m_sendMessageRead Then
                m_sendMessageRead = False
                Dim rtn As Integer = socket.Send(New Byte() {&HFF})
                Exit Do
            Else
                System.Threading.Thread.Sleep(500)
            End If
        Loop
    End Sub

End Class
End Namespace
