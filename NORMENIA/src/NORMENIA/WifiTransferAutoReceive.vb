Imports Support
Imports System.ComponentModel
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.IO

Namespace NORMENIA
Public Class WifiTransferAutoReceive

    Public Event OnFileReceived(filename As String)
    Public Event OnError(message As String)

    Public Shared Event OnFileReceivedProgress(filename As String, progress As Long, maxProgress As Long)

    Private _closeSignal As Boolean
    Private WithEvents _backgroudWorker As New BackgroundWorker With {
        .WorkerReportsProgress = True
    }

    ReadOnly Property IsRunning As Boolean
        Get
            Return _backgroudWorker.IsBusy
        End Get
    End Property

#Region "Open / Close"

    ''' <summary>
    ''' `_closeSignal` True means "keep running", and Stop clears it. The worker is started only
    ''' when idle, so calling Start twice does not start a second worker.
    ''' </summary>
    Public Sub Start()
        _closeSignal = True
        If Not _backgroudWorker.IsBusy Then _backgroudWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Only clears the flag. The worker finishes at its next check of `_closeSignal` (polling
    ''' loops, the file loop or the retry wait), and RunWorkerCompleted then does not restart it.
    ''' </summary>
    Public Sub [Stop]()
        _closeSignal = False
    End Sub

#End Region

#Region "Thread Communication"

    ''' <summary>
    ''' Each run handles one session: it waits for a UDP datagram, connects to its sender on TCP
    ''' 62309, accepts one connection on 62310 and reads files from it. Any exception becomes an
    ''' OnError through ReportProgress(-1). A 5-second pause before returning keeps
    ''' RunWorkerCompleted from retrying at once while the receiver is still meant to run.
    ''' </summary>
    Private Sub _backgroudWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles _backgroudWorker.DoWork
        Try
            Dim serverEndPoint As IPAddress = GetServerEndPoint()
            If serverEndPoint Is Nothing Then
                Exit Sub
            End If
            Exchange(serverEndPoint)

            Using sktWait As Socket = GetSocketWait()
                ReceiveFiles(sktWait)
            End Using

        Catch ex As Exception
            _backgroudWorker.ReportProgress(-1, ex.Message)
            If _closeSignal Then
                Thread.Sleep(5000)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Restarting here turns single sessions into a loop that lasts until Stop is called.
    ''' </summary>
    Private Sub _backgroudWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles _backgroudWorker.RunWorkerCompleted
        If _closeSignal Then
            _backgroudWorker.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' The value -1 is reserved for errors. Any other value carries a received file name in
    ''' UserState.
    ''' </summary>
    Private Sub _backgroudWorker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles _backgroudWorker.ProgressChanged
        If e.ProgressPercentage = -1 Then
            RaiseEvent OnError(e.UserState)
        Else
            RaiseEvent OnFileReceived(e.UserState)
        End If
    End Sub

#End Region

#Region "Wifi Part (Receive File)"

    ''' <summary>
    ''' Blocks on UDP port 62307 until any datagram arrives, polling every 500 ms. The datagram's
    ''' content is ignored, and `endpoint` is overwritten by EndReceive with the sender's address.
    ''' If the flag is cleared while waiting, closing the client makes EndReceive throw
    ''' ObjectDisposedException, and Nothing is returned so DoWork exits quietly.
    ''' </summary>
    Private Function GetServerEndPoint() As System.Net.IPAddress
        Dim endpoint = New IPEndPoint(IPAddress.Any, 62307)

        Using client As New UdpClient(endpoint)
            Dim asyncResult = client.BeginReceive(Nothing, client)

            While Not asyncResult.IsCompleted
                Thread.Sleep(500)
                If Not _closeSignal Then
                    client.Close()
                End If
            End While

            Try
                client.EndReceive(asyncResult, endpoint)
                Return endpoint.Address
            Catch e As ObjectDisposedException
                Return Nothing
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Retries the TCP connect and send every 200 ms. On the 51st attempt it throws, which ends the
    ''' session through DoWork's error path.
    ''' </summary>
    Private Sub Exchange(serverIP As IPAddress)
        Dim cpt = 0
        Dim success = False

        Do
            cpt += 1
            If cpt > 50 Then
                Throw New Exception

            End If

            Try
                Using startWifi As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                    startWifi.Connect(serverIP, 62309)
                    Dim buffer As Byte() = Encoding.UTF8.GetBytes(ResourceStrings.GetString(30539))
                    Dim byteCount = startWifi.Send(buffer)
                End Using
                success = True
            Catch e As Exception
                Thread.Sleep(200)
            End Try
        Loop Until success

    End Sub

    ''' <summary>
    ''' Listens on port 62310 for one incoming connection and returns the accepted socket. The
    ''' listening socket itself is disposed when the Using block exits. The wait polls every 200 ms
    ''' and throws after 100 polls (about 20 s) or when Stop is called.
    ''' </summary>
    Private Function GetSocketWait() As Socket
        Using client As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            client.Blocking = True
            client.Bind(New IPEndPoint(IPAddress.Any, 62310))
            client.Listen(100)
            client.ReceiveTimeout = 30000

            Dim asyncResult = client.BeginAccept(Nothing, client)

            Dim cpt = 0
            While Not asyncResult.IsCompleted
                cpt += 1
                Thread.Sleep(200)
                If Not _closeSignal Or cpt > 100 Then
                    Throw New Exception
                End If
            End While

            Try
                Return client.EndAccept(asyncResult)
            Catch e As ObjectDisposedException
                Return Nothing
            End Try
        End Using
    End Function

    Private Sub ReceiveFiles(sockWait As Socket)
        While _closeSignal AndAlso ReceiveNextFile(sockWait)
        End While
    End Sub

    ''' <summary>
    ''' Each file arrives as an 8-byte size, a 256-byte name field, then exactly that many content
    ''' bytes. A size of 0 ends the batch: a single byte &amp;HFF is sent back, and False stops
    ''' ReceiveFiles.
    ''' </summary>
    Private Function ReceiveNextFile(sockWait As Socket) As Boolean
        Dim longSize As Long = ReceiveLong(sockWait)
        If longSize = 0 Then
            sockWait.Send(New Byte() {&HFF})
            Return False
        End If

        Dim filename As String = ReceiveString(sockWait)
        ReceiveFile(longSize, filename, sockWait)
        _backgroudWorker.ReportProgress(100, filename)
        Return True
    End Function

    ''' <summary>
    ''' Receive may return fewer bytes than asked for, so the loop fills the 8 bytes at increasing
    ''' offsets. A return of 0 means the peer closed the connection. The value is big-endian: the
    ''' bytes 00 00 00 00 00 00 04 00 give 1024 after the reversal on a little-endian host.
    ''' </summary>
    Private Function ReceiveLong(sockWait As Socket) As Long
        Dim byteCount As Int32 = 0
        Dim bytes As Byte() = New Byte(7) {}
        Dim remaining As Int32 = 8

        While remaining <> 0
            byteCount = sockWait.Receive(bytes, 8 - remaining, remaining, SocketFlags.None)
            If byteCount = 0 Then Throw New Exception
            remaining -= byteCount
        End While

        If BitConverter.IsLittleEndian Then
            Array.Reverse(bytes)
        End If

        Return BitConverter.ToInt64(bytes, 0)

    End Function

    ''' <summary>
    ''' Always reads the full fixed 256-byte field, whatever the name's length. After UTF-8
    ''' decoding, every occurrence of resource string 86284 is removed.
    ''' </summary>
    Private Function ReceiveString(sockWait As Socket) As Object
        Dim byteCount As Int32 = 0
        Dim bytes() As Byte = New Byte(255) {}
        Dim remaining As Int32 = 256

        While remaining <> 0
            byteCount = sockWait.Receive(bytes, 256 - remaining, remaining, SocketFlags.None)
            If byteCount = 0 Then Throw New Exception
            remaining -= byteCount
        End While

        If Not BitConverter.IsLittleEndian Then
            Array.Reverse(bytes)
        End If

        Return Encoding.UTF8.GetString(bytes).Replace(ResourceStrings.GetString(86284), "")

    End Function

    Private Sub ReceiveFile(size As Long, filename As String, socket As Socket)
        Dim projectPath As String = IO.Path.Combine(SettingsModule.Settings.PathProjet, SettingsModule.Settings.ImportWifi)

        If Not Directory.Exists(projectPath) Then
            Directory.CreateDirectory(projectPath)
        End If

        ' The resolved full path must stay inside the import folder. With base C:\P\Import\, the
        ' name "..\a.txt" resolves to C:\P\a.txt and is rejected before any file is created.
        Dim sizeRemain As Long = size
        Dim filepath = IO.Path.Combine(projectPath, filename)
        Dim basePath As String = IO.Path.GetFullPath(projectPath).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        If Not IO.Path.GetFullPath(filepath).StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("Invalid file name: " & filename)
        End If
        Try
            Using outputStream As New FileStream(filepath, FileMode.Create)
                Dim buffer(4095) As Byte
                Dim byteCount As Int32 = 0
                Dim lastTime = DateTime.Now
                Do
                    ' Asking for at most the remaining count keeps the read from consuming the
                    ' next file's header. For example, 10000 bytes arrive as reads of 4096, 4096
                    ' and 1808.
                    byteCount = socket.Receive(buffer, 0, Math.Min(sizeRemain, 4096), SocketFlags.None)
                    sizeRemain -= byteCount
                    outputStream.Write(buffer, 0, byteCount)
                    ' The event is Shared and raised directly on the worker thread, not through
                    ' ReportProgress.
                    RaiseEvent OnFileReceivedProgress(filename, size - sizeRemain, size)
                    If Not socket.Connected Then
                        Throw New Exception
                    End If

                    ' Zero-byte reads are tolerated until 30 s have passed since the last data
                    ' arrived.
                    If byteCount = 0 Then
                        If (DateTime.Now - lastTime) > TimeSpan.FromSeconds(30) Then Throw New Exception
                    Else
                        lastTime = DateTime.Now
                    End If

                Loop While sizeRemain <> 0
            End Using
        Catch e As Exception
            Throw
        Finally
            ' Any incomplete transfer shows the count of missing bytes and deletes the partial
            ' file. Errors here are swallowed, so the original exception still reaches DoWork.
            If sizeRemain <> 0 Then
                Try
                    If SettingsModule.Settings.UseFrench Then
                        MsgBox(ResourceStrings.GetString(129819) & sizeRemain.ToString & ResourceStrings.GetString(129864), MsgBoxStyle.Information)
                    Else
                        MsgBox(ResourceStrings.GetString(129885) & sizeRemain.ToString & ResourceStrings.GetString(129930), MsgBoxStyle.Information)
                    End If
                    File.Delete(filepath)
                Catch e As Exception
                End Try
            End If
        End Try
    End Sub

#End Region

End Class
End Namespace
