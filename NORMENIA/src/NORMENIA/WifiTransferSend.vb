Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Namespace NORMENIA
''' <summary>
''' Sends a list of files over TCP on a background thread, reporting progress, errors and completion
''' through events. It first finds a receiving server by waiting for a UDP broadcast packet, then
''' streams each file's header and contents over one connection.
''' </summary>
Public Class WifiTransferSend
    Public Event OnTransferProgress(ByVal progress As Integer, ByVal file As String)
    Public Event OnFinish()
    Public Event OnError(ByVal message As String)

    Private WithEvents _backgroundWorker As BackgroundWorker = New BackgroundWorker()
    Private _isrunning As Boolean
    ''' <summary>
    ''' Replaced by the constructor's list, which the worker thread reads during the transfer.
    ''' </summary>
    Private _listofFiles As List(Of String) = New List(Of String)()

    Public Sub New(listOfFilesToSend As List(Of String))
        _listofFiles = listOfFilesToSend
        _backgroundWorker.WorkerReportsProgress = True
    End Sub

    Public ReadOnly Property IsRunning As Boolean
        Get
            Return (_isrunning)
        End Get
    End Property

    ''' <summary>
    ''' The flag must be set before the worker starts, because the worker exits its loops as soon as
    ''' it sees the flag cleared.
    ''' </summary>
    Public Sub Start()
        _isrunning = True
        _backgroundWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Only clears the flag: the worker notices it while waiting for the broadcast (within about
    ''' 200 milliseconds) or before the next file, never in the middle of a file.
    ''' </summary>
    Public Sub [Stop]()
        _isrunning = False
    End Sub

    ''' <summary>
    ''' Runs on the worker thread in a fixed order: discover the server, connect, send every file,
    ''' then the closing block. When discovery is cancelled it returns Nothing and the transfer is
    ''' skipped without an error.
    ''' </summary>
    Private Sub _backgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles _backgroundWorker.DoWork

        Try
            Dim serverAddress As IPAddress = GetIpForUdpBroadcastingTcpServer()
            If serverAddress Is Nothing Then
                Exit Try
            End If
            
            Using tcpServerSocket As Socket = CreateSocketAndConntectToTcpServer(serverAddress)
                    SendFiles(tcpServerSocket)
                    SendZeroBytesToNotifyTcpServerWeFinished(tcpServerSocket)
                End Using
            
        Catch ex As Exception
            ' Exceptions are passed on as progress -1 instead of through RunWorkerCompleted's
            ' error, so callers get them as OnError.
            _backgroundWorker.ReportProgress(-1, ex.Message)
        End Try
        
    End Sub

    Private Sub _backgroundWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles _backgroundWorker.RunWorkerCompleted
        _isrunning = False
        ' Raised after success, cancellation and error alike, so OnError comes before OnFinish
        ' when a failure occurs.
        RaiseEvent OnFinish()
    End Sub

    Private Sub _backgroundWorker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles _backgroundWorker.ProgressChanged
        ' Real percentages are 0 to 100, so -1 is free to mean an error message in UserState.
        If e.ProgressPercentage = -1 Then
            RaiseEvent OnError(CStr(e.UserState))
        Else
            RaiseEvent OnTransferProgress(e.ProgressPercentage, CStr(e.UserState))
        End If

    End Sub

    Private Function GetIpForUdpBroadcastingTcpServer() As IPAddress

        Const udpBroadcastingPort As Integer = 62308

        ' Accepts UDP broadcast packets sent from any network address on port 62308
        Dim anyIp As New IPEndPoint(IPAddress.Any, udpBroadcastingPort)

        Using server As New UdpClient(anyIp)
            Dim receive As IAsyncResult = server.BeginReceive(Nothing, server)

            ' Loops until a UDP broadcasting packet is received on port 62308
            ' Checking every 200 miliseconds
            While Not receive.IsCompleted
                System.Threading.Thread.Sleep(200)
                ' Checks every 200 miliseconds if the user cancelled the operation
                If (Not _isrunning) Then
                    ' Closing the client completes the pending receive, which ends the loop;
                    ' EndReceive then throws ObjectDisposedException.
                    server.Close()
                End If
            End While

            Try
                ' EndReceive overwrites anyIp with the sender's endpoint, which is why
                ' anyIp.Address is the server address below.
                Dim receivedBytes As Byte() = server.EndReceive(receive, anyIp)
            Catch exObjectDisposed As ObjectDisposedException
                ' The user cancelled file transfer
                Return Nothing
            End Try

            ' Returns the ip address from which the UDP broadcasting packet was sent. 
            Return anyIp.Address
        End Using

    End Function

    Private Function CreateSocketAndConntectToTcpServer(tcpServer As IPAddress) As Socket
        Const tcpServerPort As Integer = 62310
        ' Only IPv4 connections are created.
        Dim tcpServerSocket As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        Try
            tcpServerSocket.Connect(tcpServer, tcpServerPort)
        Catch
            tcpServerSocket.Close()
            Throw
        End Try
        Return tcpServerSocket
    End Function

    Private Sub SendFiles(tcpServerSocket As Socket)

        For i = 0 To _listofFiles.Count - 1
            If (Not _isrunning) Then
                Exit For
            End If
            SendFile(_listofFiles(i), tcpServerSocket)
            Dim percentage As Integer = 100
            If _listofFiles.Count > 1 Then
                ' Reports progress after each file finishes, scaled so that the first file gives 0
                ' and the last gives 100. With 3 files, i = 0, 1 and 2 give 0, 50 and 100. A
                ' single file always reports 100.
                percentage = Convert.ToInt32((Convert.ToDouble(i) / Convert.ToDouble((_listofFiles.Count - 1))) * 100)
            End If
            _backgroundWorker.ReportProgress(percentage, _listofFiles(i))
        Next

    End Sub

    Private Sub SendFile(fileName As String, tcpServerSocket As Socket)

        ' FileMode.Open throws if the file is missing, and DoWork reports that as an error. Each
        ' file is sent as size, then name, then contents.
        Using sourceStream As New FileStream(fileName, FileMode.Open)

            SendFileSize(sourceStream, tcpServerSocket)

            SendFilename(fileName, tcpServerSocket)

            SendFileContents(sourceStream, tcpServerSocket)

        End Using

    End Sub

    Private Sub SendFileSize(sourceStream As FileStream, tcpServerSocket As Socket)

        ' Sends 8 bytes with the file size.

        Dim fileSize_8bytes(7) As Byte
        Dim fileSize_bytes() As Byte = BitConverter.GetBytes(sourceStream.Length)

        fileSize_bytes.CopyTo(fileSize_8bytes, 0)
        If (BitConverter.IsLittleEndian) Then
            Array.Reverse(fileSize_8bytes)
        End If

        Dim i As Integer = tcpServerSocket.Send(fileSize_bytes)

    End Sub

    Private Sub SendFilename(fileName As String, tcpServerSocket As Socket)
        ' Sends 256 bytes with the file name.
        Dim fileName_256bytes(255) As Byte
        ' Only the file name is sent, with no directory. It is UTF-8 encoded and zero-padded to
        ' 256 bytes. CopyTo throws if the encoded name is longer than 256 bytes.
        Dim fileName_bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(Path.GetFileName(fileName))

        fileName_bytes.CopyTo(fileName_256bytes, 0)

        Dim i As Integer = tcpServerSocket.Send(fileName_256bytes)

    End Sub

    Private Sub SendFileContents(sourceStream As FileStream, tcpServerSocket As Socket)

        Dim bytesRead As Integer
        Dim bytesReadAndSend_4096bytes(4095) As Byte
        Dim fileSize_Remaining As Long = sourceStream.Length
        Do
            ' The read size is capped by the bytes still remaining. The loop ends on the first
            ' read that returns 0 bytes.
            bytesRead = sourceStream.Read(bytesReadAndSend_4096bytes, 0, CInt(Math.Min(fileSize_Remaining, 4096)))

            tcpServerSocket.Send(bytesReadAndSend_4096bytes, 0, CInt(Math.Min(fileSize_Remaining, 4096)), SocketFlags.None)

            fileSize_Remaining -= bytesRead
        Loop While bytesRead <> 0

    End Sub

    Private Sub SendZeroBytesToNotifyTcpServerWeFinished(tcpServerSocket As Socket)
        ' After the last file, a zero-filled block is sent where the next file's size header would
        ' begin.
        Dim i As Integer = tcpServerSocket.Send(New Byte(8) {})
    End Sub
End Class
End Namespace
