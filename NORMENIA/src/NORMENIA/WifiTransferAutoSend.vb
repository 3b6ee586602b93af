Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Text
Imports System.ComponentModel
Imports Support

Namespace NORMENIA
''' <summary>
''' Runs a background loop that pushes the archive directory's files to a device over Wi-Fi. Each
''' pass of the worker waits until the directory exists and holds files, then waits for a UDP
''' datagram whose sender address is the target. It opens TCP to that address on two ports at once
''' and keeps whichever answers, then sends every file as a length, a 256-byte name and the content,
''' followed by a nine-byte end marker. After a full transfer it deletes the files matching a
''' resource pattern and writes a timestamp file. The Completed handler starts a new pass while
''' _doRun stays set, and Stop only clears that flag, so the loop ends at its next poll.
''' </summary>
Public Class WifiTransferAutoSend

    ''' <summary>
    ''' progress is a 0 to 100 percentage of the files sent so far, and file is the path that was
    ''' just sent.
    ''' </summary>
    Public Event OnTransferProgress(progress As Integer, file As String)
    Public Event OnFinish()
    Public Event OnError(message As String)

    ''' <summary>
    ''' BackgroundWorker raises ProgressChanged and RunWorkerCompleted on the synchronization
    ''' context that called RunWorkerAsync, when there is one, so the public events reach that
    ''' thread.
    ''' </summary>
    Private WithEvents _backgroudWorker As New BackgroundWorker
    Public Sub New()
        _backgroudWorker.WorkerReportsProgress = True
    End Sub
    Public ReadOnly Property IsRunning As Boolean
        Get
            Return _backgroudWorker.IsBusy
        End Get
    End Property

    ''' <summary>
    ''' Written by Start and Stop and polled by the worker thread: every 5 s while waiting for
    ''' files, every 500 ms while waiting for UDP, every 200 ms while connecting, and between files.
    ''' </summary>
    Private _doRun As Boolean
    Public Sub Start()
        _doRun = True
        ' When a pass is already running, setting the flag is enough, because the Completed
        ' handler will start the next pass.
        If _backgroudWorker.IsBusy = False Then
            _backgroudWorker.RunWorkerAsync()
        End If
    End Sub

    Public Sub [Stop]()
        _doRun = False
    End Sub

    Private Sub _backgroudWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles _backgroudWorker.DoWork
        Try
            Dim dirWifi = Path.Combine(SettingsModule.Settings.PathProjet, SettingsModule.Settings.DirWifi)
            dirWifi = SettingsModule.Settings.ArchDir
            While Not Directory.Exists(dirWifi) OrElse Directory.GetFiles(dirWifi).Length = 0
                Threading.Thread.Sleep(5000)
                If Not _doRun Then Exit Sub
            End While

            ' Blocks until a datagram arrives, and returns Nothing if Stop is called first.
            Dim ipAddress = WaitPushApplication()

            If ipAddress IsNot Nothing Then
                Dim cxConnexion = Connexion(ipAddress)
                ' The Using block disposes the socket even when Transfer throws, but the end
                ' marker is sent only after every file has gone out.
                Using cxConnexion.Socket 'Socket ferme a la fin automatiquement
                    Transfer(cxConnexion)
                    CloseConnexion(cxConnexion.Socket)
                End Using

                ' A Stop during the transfer skips both the deletion and the timestamp file, so
                ' the same files are sent again on a later pass.
                If Not _doRun Then Exit Sub
                Dim files = Directory.GetFiles(SettingsModule.Settings.ArchDir, ResourceStrings.GetString(68652))
                For Each fileName In files
                    File.Delete(fileName)
                Next

                'Ecriture du fichier d'archive
                Dim fileSent As String
                ' The file name and its contents each format Now separately, so the two timestamps
                ' can differ if the clock ticks between the calls.
                fileSent = Now.ToString(ResourceStrings.GetString(74899))
                fileSent = Path.Combine(dirWifi, fileSent + ResourceStrings.GetString(130030))
                Using writer As StreamWriter = File.CreateText(fileSent)
                    writer.WriteLine(Now.ToString(ResourceStrings.GetString(74899)))
                End Using
            End If
        Catch ex As Exception
            ' A progress value of -1 marks an error, which ProgressChanged turns into OnError. The
            ' sleep stops the restart in Completed from retrying at full speed.
            _backgroudWorker.ReportProgress(-1, ex.Message)
            If _doRun Then
                Threading.Thread.Sleep(5000)
            End If
        End Try
    End Sub

    Private Sub _backgroudWorker_Completed(sender As Object, e As RunWorkerCompletedEventArgs) Handles _backgroudWorker.RunWorkerCompleted
        RaiseEvent OnFinish()
        If _doRun Then _backgroudWorker.RunWorkerAsync()
    End Sub

    Private Sub _backgroudWorker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles _backgroudWorker.ProgressChanged
        If e.ProgressPercentage = -1 Then
            RaiseEvent OnError(CStr(e.UserState))
        Else
            RaiseEvent OnTransferProgress(e.ProgressPercentage, CStr(e.UserState))
        End If
    End Sub

    Private Function WaitPushApplication() As IPAddress
        ' Listens on all interfaces. Only the sender's address is used and the payload is ignored,
        ' because EndReceive overwrites endPoint with the remote endpoint.
        Dim endPoint As New IPEndPoint(IPAddress.Any, 62308)
        Using udpClient As New UdpClient(endPoint)
            Dim receiveAsync = udpClient.BeginReceive(Nothing, udpClient)
            While Not receiveAsync.IsCompleted
                Threading.Thread.Sleep(500)
                If Not _doRun Then
                    ' Closing the client ends the pending receive, so EndReceive throws
                    ' ObjectDisposedException and the function returns Nothing.
                    udpClient.Close()
                    Exit While
                End If
            End While
            Try
                udpClient.EndReceive(receiveAsync, endPoint)
                Return endPoint.Address
            Catch ex As ObjectDisposedException
                Return Nothing
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Starts both connects in parallel: port 62310 maps to Local and port 62314 to Ftp. The loop
    ''' exits as soon as either connect completes, or throws after 100 polls of 200 ms, about 20 s.
    ''' </summary>
    Private Function Connexion(address As IPAddress) As TransferConnection
        Dim socketFiles = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        Dim asyncFiles = socketFiles.BeginConnect(address, 62310, Nothing, Nothing)
        Dim socketLogicChannel = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        Dim asyncLogicChannel = socketLogicChannel.BeginConnect(address, 62314, Nothing, Nothing)
        Dim connCount As Integer = 0
        While Not asyncFiles.IsCompleted And Not asyncLogicChannel.IsCompleted
            connCount += 1
            Threading.Thread.Sleep(200)
            If Not _doRun Or connCount > 100 Then
                socketFiles.Close()
                socketLogicChannel.Close()
                Throw New Exception()
            End If
        End While
        Try
            ' The files port wins when it has completed and succeeded. Otherwise EndConnect on the
            ' logic channel waits for that connect if it is still pending, and throws if it
            ' failed.
            If asyncFiles.IsCompleted AndAlso TryEndConnect(socketFiles, asyncFiles) Then
                socketLogicChannel.Close()
                Return New TransferConnection(socketFiles, TransferApplication.Local)
            ElseIf asyncLogicChannel.IsCompleted OrElse asyncFiles.IsCompleted Then
                socketLogicChannel.EndConnect(asyncLogicChannel)
                socketFiles.Close()
                Return New TransferConnection(socketLogicChannel, TransferApplication.Ftp)
            Else
                Throw New NotSupportedException
            End If
        Catch ex As Exception
            ' Both sockets are closed before the exception is passed up, where DoWork reports it.
            Try
                socketFiles.Close()
                socketLogicChannel.Close()
            Catch ex1 As Exception
            End Try
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Only a SocketException counts as a failed connect; any other exception still propagates.
    ''' </summary>
    Private Function TryEndConnect(socket As Socket, asyncResult As IAsyncResult) As Boolean
        Try
            socket.EndConnect(asyncResult)
            Return True
        Catch ex As SocketException
            Return False
        End Try
    End Function

    Private Sub Transfer(connexion As TransferConnection)

        Dim dir As String
        If connexion.Application = TransferApplication.Local Then
            dir = SettingsModule.Settings.ArchDir
        ElseIf connexion.Application = TransferApplication.Ftp Then
            Dim infos = Ftp.PrepareUploadTables()
            dir = Path.Combine(SettingsModule.Settings.ArchDir, ResourceStrings.GetString(95339))
        Else
            Throw New NotSupportedException
        End If


        ' Takes only the top-level files of dir, then optionally appends the files of two
        ' subdirectories. The send order is the list order.
        Dim filesToTransfers As List(Of String) = Directory.GetFiles(dir).ToList
        Dim dirWpts = Path.Combine(dir, ResourceStrings.GetString(36919))
        If SettingsModule.Settings.UseAccelerometer AndAlso Directory.Exists(dirWpts) Then
            filesToTransfers.AddRange(Directory.GetFiles(dirWpts))
        End If
        Dim dirArch As String
        If SettingsModule.Settings.ArchiveWPTS Then
            dirArch = Path.Combine(dir, ResourceStrings.GetString(68592))
            If Directory.Exists(dirArch) Then
                filesToTransfers.AddRange(Directory.GetFiles(dirArch))
            End If
        End If
        For i As Integer = 0 To filesToTransfers.Count - 1
            If Not _doRun Then Exit For
            SendFile(filesToTransfers(i), connexion.Socket)
            ' Example: with 5 files the divisor is max(4,1)=4, so the reports are 0, 25, 50, 75
            ' and 100. With a single file the divisor is 1 and the only report is 0.
            _backgroudWorker.ReportProgress(Convert.ToInt32(Convert.ToDouble(i) / Convert.ToDouble(Math.Max(filesToTransfers.Count - 1, 1)) * 100), filesToTransfers(i))
        Next
    End Sub

    ''' <summary>
    ''' The receiver must read each record in this order: the length, then the name, then the
    ''' content.
    ''' </summary>
    Private Sub SendFile(filename As String, socket As Socket)
        Dim file As New FileStream(filename, FileMode.Open)
        Using file
            SendFileLength(file, socket)
            SendFileName(filename, socket)
            SendfileContent(file, socket)
        End Using
    End Sub

    Private Sub SendFileLength(file As FileStream, socket As Socket)
        Dim fileLengthBuffer As Byte() = New Byte(7) {}
        Dim fileLengthByteSrc As Byte() = BitConverter.GetBytes(file.Length)
        fileLengthByteSrc.CopyTo(fileLengthBuffer, 0)
        If BitConverter.IsLittleEndian Then
            Array.Reverse(fileLengthBuffer)
        End If
        ' Sends the eight bytes of file.Length as BitConverter.GetBytes produced them, in the
        ' machine's byte order.
        Dim sent = socket.Send(fileLengthByteSrc)
    End Sub

    Private Sub SendFileName(filename As String, socket As Socket)
        ' The name is zero-padded to 256 bytes. A UTF-8 name longer than that makes CopyTo throw,
        ' which ends the pass through the catch in DoWork.
        Dim fileNameBuffer As Byte() = New Byte(255) {}
        Dim byteName As Byte() = UTF8Encoding.UTF8.GetBytes(Path.GetFileName(filename))
        byteName.CopyTo(fileNameBuffer, 0)
        Dim sent = socket.Send(fileNameBuffer)
    End Sub

    Private Sub SendfileContent(file As FileStream, socket As Socket)
        ' Example: a 5000-byte file reads and sends 4096 bytes, then 904. The third Read returns
        ' 0, which ends the loop after a zero-length send.
        Dim buffer As Byte() = New Byte(4095) {}
        Dim size As Integer
        Dim sizeToRead = file.Length
        Do
            size = file.Read(buffer, 0, Math.Min(sizeToRead, 4096L))
            Dim read = socket.Send(buffer, 0, Math.Min(sizeToRead, 4096L), SocketFlags.None)
            sizeToRead -= size
        Loop While size <> 0
    End Sub

    Private Sub CloseConnexion(socket As Socket)
        ' New Byte(8) is nine zero bytes, sent once after the last file as the end marker.
        Dim sent = socket.Send(New Byte(8) {})
    End Sub

    ''' <summary>
    ''' Pairs the connected socket with the port that answered, and that port decides which
    ''' directory Transfer sends.
    ''' </summary>
    Private Class TransferConnection
        Public Sub New(socket As Socket, application As TransferApplication)
            _socket = socket
            _application = application
        End Sub
        Private ReadOnly _socket As Socket
        Public ReadOnly Property Socket As Socket
            Get
                Return _socket
            End Get
        End Property
        Private ReadOnly _application As TransferApplication
        Public ReadOnly Property Application As TransferApplication
            Get
                Return _application
            End Get
        End Property
    End Class

    Private Enum TransferApplication
        Local
        Ftp
    End Enum
End Class
End Namespace
