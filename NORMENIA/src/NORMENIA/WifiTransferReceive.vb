Imports System.ComponentModel
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.IO

Namespace NORMENIA
''' <summary>
''' Receiving side of WifiTransferSend: broadcasts on the Wi-Fi network until the sender connects,
''' then writes each file it sends into the folder given to New.
''' </summary>
Public Class WifiTransferReceive

    Public Event OnFileReceived(filename As String)
    Public Event OnError(message As String)
    Public Event OnFinish(files As List(Of String))

    Private ReadOnly _folder As String
    Private ReadOnly _receivedFiles As New List(Of String)
    Private _isrunning As Boolean
    Private WithEvents _backgroudWorker As New BackgroundWorker With {
        .WorkerReportsProgress = True
    }

    Public Sub New(folder As String)
        _folder = folder
    End Sub

    ReadOnly Property IsRunning As Boolean
        Get
            Return _backgroudWorker.IsBusy
        End Get
    End Property

#Region "Open / Close"

    Public Sub Start()
        _isrunning = True
        If Not _backgroudWorker.IsBusy Then _backgroudWorker.RunWorkerAsync()
    End Sub

    Public Sub [Stop]()
        _isrunning = False
    End Sub

#End Region

#Region "Thread Communication"

    Private Sub _backgroudWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles _backgroudWorker.DoWork
        Try
            Using sktWait As Socket = GetSocketWait()
                If sktWait Is Nothing Then
                    Exit Sub
                End If
                ReceiveFiles(sktWait)
            End Using
        Catch ex As Exception
            _backgroudWorker.ReportProgress(-1, ex.Message)
        End Try
    End Sub

    Private Sub _backgroudWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles _backgroudWorker.RunWorkerCompleted
        _isrunning = False
        RaiseEvent OnFinish(_receivedFiles)
    End Sub

    Private Sub _backgroudWorker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles _backgroudWorker.ProgressChanged
        If e.ProgressPercentage = -1 Then
            RaiseEvent OnError(CStr(e.UserState))
        Else
            RaiseEvent OnFileReceived(CStr(e.UserState))
        End If
    End Sub

#End Region

#Region "Wifi Part (Receive File)"

    ''' <summary>
    ''' Listens on the connection port and, every second until the sender connects, broadcasts the
    ''' message that WifiTransferSend waits for. Returns Nothing when the user stops.
    ''' </summary>
    Private Function GetSocketWait() As Socket
        Using client As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            client.Blocking = True
            client.Bind(New IPEndPoint(IPAddress.Any, WifiTransfer.CONNECTION_PORT))
            client.Listen(100)

            Dim asyncResult = client.BeginAccept(Nothing, client)

            Using broadcaster As New UdpClient()
                broadcaster.EnableBroadcast = True
                Dim broadcastEndPoint As New IPEndPoint(IPAddress.Parse(SettingsModule.Settings.WifiBroadcastAddress), WifiTransfer.BROADCAST_PORT_SEND)
                Dim message As Byte() = Encoding.UTF8.GetBytes(WifiTransfer.BROADCAST_MESSAGE)

                Dim cpt = 0
                While Not asyncResult.IsCompleted
                    If Not _isrunning Then
                        Return Nothing
                    End If
                    If cpt Mod 5 = 0 Then
                        Try
                            broadcaster.Send(message, message.Length, broadcastEndPoint)
                        Catch ex As SocketException
                            ' The ad hoc network may not be up yet; the next broadcast tries again.
                        End Try
                    End If
                    cpt += 1
                    Thread.Sleep(200)
                End While
            End Using

            Return client.EndAccept(asyncResult)
        End Using
    End Function

    Private Sub ReceiveFiles(sockWait As Socket)
        While _isrunning And ReceiveNextFile(sockWait)
        End While
    End Sub

    ''' <summary>
    ''' Each file comes as 8 bytes of size, 256 bytes of UTF-8 name padded with zeros, then the
    ''' contents. A size of 0 ends the transfer.
    ''' </summary>
    Private Function ReceiveNextFile(sockWait As Socket) As Boolean
        Dim longSize As Long = ReceiveLong(sockWait)
        If longSize = 0 Then
            Return False
        End If

        Dim filename As String = ReceiveString(sockWait)
        Dim filepath As String = ReceiveFile(longSize, filename, sockWait)
        _receivedFiles.Add(filepath)
        _backgroudWorker.ReportProgress(100, filepath)
        Return True
    End Function

    Private Function ReceiveLong(sockWait As Socket) As Long
        ' WifiTransferSend sends BitConverter.GetBytes(size) as it is (not its reversed copy), so
        ' the bytes are read back in the same order.
        Return BitConverter.ToInt64(ReceiveBytes(sockWait, WifiTransfer.FILE_SIZE_LENGTH), 0)
    End Function

    Private Function ReceiveString(sockWait As Socket) As String
        Return Encoding.UTF8.GetString(ReceiveBytes(sockWait, WifiTransfer.FILE_NAME_LENGTH)).TrimEnd(ChrW(0))
    End Function

    ''' <summary>
    ''' Receives exactly length bytes; a connection closed before that is an error.
    ''' </summary>
    Private Function ReceiveBytes(sockWait As Socket, length As Int32) As Byte()
        Dim bytes As Byte() = New Byte(length - 1) {}
        Dim remaining As Int32 = length

        While remaining <> 0
            Dim byteCount As Int32 = sockWait.Receive(bytes, length - remaining, remaining, SocketFlags.None)
            If byteCount = 0 Then
                Throw New IOException("Connection closed")
            End If
            remaining -= byteCount
        End While

        Return bytes
    End Function

    Private Function ReceiveFile(size As Long, filename As String, socket As Socket) As String
        If Not Directory.Exists(_folder) Then
            Directory.CreateDirectory(_folder)
        End If

        Dim sizeRemain As Long = size
        Dim filepath = IO.Path.Combine(_folder, filename)
        Dim basePath As String = IO.Path.GetFullPath(_folder).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        If Not IO.Path.GetFullPath(filepath).StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("Invalid file name: " & filename)
        End If
        Try
            Using outputStream As New FileStream(filepath, FileMode.Create)
                Dim buffer(WifiTransfer.FILE_CONTENT_BUFFER_SIZE - 1) As Byte
                Dim byteCount As Int32 = 0
                Do
                    byteCount = socket.Receive(buffer, 0, CInt(Math.Min(sizeRemain, WifiTransfer.FILE_CONTENT_BUFFER_SIZE)), SocketFlags.None)
                    If byteCount = 0 Then
                        Throw New IOException("Connection closed")
                    End If
                    sizeRemain -= byteCount
                    outputStream.Write(buffer, 0, byteCount)
                Loop While sizeRemain <> 0
            End Using
        Finally
            ' A file cut short is not kept.
            If sizeRemain <> 0 Then
                Try
                    File.Delete(filepath)
                Catch e As Exception
                End Try
            End If
        End Try
        Return filepath
    End Function

#End Region

End Class
End Namespace
