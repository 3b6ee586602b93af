Imports System.ComponentModel
Imports System.Net
Imports Rebex.Net

Namespace NORMENIA
''' <summary>
''' Runs a shared polling loop that sends the archive files once the configured number of hours has
''' passed since the last successful send. It keeps its schedule in the settings, so the timing
''' carries across restarts.
''' </summary>
Public Class FtpTransferAuto
    ''' <summary>
    ''' Stays Nothing until Start runs and goes back to Nothing in Stop, which is how Start tells
    ''' whether a loop is already running.
    ''' </summary>
    Private Shared WithEvents _backgroundWorker As BackgroundWorker

    Public Shared Sub Start()
        ' A second call while a worker exists returns here, so only one polling loop runs at a
        ' time.
        If (Not _backgroundWorker Is Nothing) Then Return
        _backgroundWorker = New BackgroundWorker()
        ' Stop calls CancelAsync only when this flag is set.
        _backgroundWorker.WorkerSupportsCancellation = True
        _backgroundWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Each pass is one check. The loop ends when cancellation is pending or when UseFTPTansfer is
    ''' turned off in the settings.
    ''' </summary>
    Private Shared Sub _backgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _backgroundWorker.DoWork
        Dim bFtp As Boolean = False
        While (Not CType(sender, BackgroundWorker).CancellationPending) AndAlso Support.SettingsModule.Settings.UseFTPTansfer

            Try
                Dim dateInst As DateTime = Now
                ' Suppose LastSendFTP is 10:00 and FreqSendFTP is 6. At 16:30 TotalHours is 6.5,
                ' which is greater than 6, so a send is attempted. At exactly 16:00 the value is
                ' 6.0, which is not greater, so the pass waits.
                If dateInst.Subtract(Support.SettingsModule.Settings.LastSendFTP).TotalHours > CDbl(Support.SettingsModule.Settings.FreqSendFTP) Then
                    bFtp = True
                Else
                    ' Exit Try goes on to the 2-second sleep, so a pass that is not yet due costs
                    ' no ping.
                    Exit Try
                End If
                Dim ping As New System.Net.NetworkInformation.Ping
                Dim pingStatus As System.Net.NetworkInformation.PingReply
                ' The network check uses an ICMP echo to a host named in the resources. Any status
                ' other than Success skips the transfer for this pass.
                pingStatus = ping.Send(Support.ResourceStrings.GetString(101217))
                If pingStatus.Status = System.Net.NetworkInformation.IPStatus.Success Then
                    If (bFtp) Then
                        If (Support.SettingsModule.Settings.FtpAuto) Then
                            ' The timestamp moves only when SendArchiveFiles reports success. A
                            ' failed send is tried again on the next pass.
                            If Ftp.SendArchiveFiles(True) Then
                                If (Support.SettingsModule.Settings.MsfTransReusi) Then
                                    ' MsgBox blocks this background thread until the user closes
                                    ' the box, so polling stops while it is shown. UseFrench only
                                    ' chooses which message text is used.
                                    If (Support.SettingsModule.Settings.UseFrench) Then
                                        Dim response As MsgBoxResult = MsgBox(Support.ResourceStrings.GetString(56779), MsgBoxStyle.Information, Support.SettingsModule.Settings.NORMENIA_Version)
                                    Else
                                        MsgBox(Support.ResourceStrings.GetString(101232), MsgBoxStyle.Information, Support.SettingsModule.Settings.NORMENIA_Version)
                                    End If
                                End If
                                ' Saving right away writes the new timestamp to disk, so a restart
                                ' does not send again before the interval has passed.
                                Support.SettingsModule.Settings.LastSendFTP = Now 'Update SuccessFtp Conn
                                Support.SettingsModule.Settings.Save()
                            End If
                        End If
                    End If
                Else
                    ' This goes straight to the next pass, without the 2-second pause.
                    Continue While
                End If
            Catch ex As Exception
                ' Errors are only written to the console, and the loop keeps going.
                Console.WriteLine(ex)
            Finally

            End Try
            Threading.Thread.Sleep(2000)
        End While
    End Sub

    ''' <summary>
    ''' CancelAsync only raises a flag, which the loop reads at its next check. Clearing the field
    ''' lets Start create a new worker even while the old loop is still ending.
    ''' </summary>
    Public Shared Sub [Stop]()
        If _backgroundWorker Is Nothing Then Return
        If (_backgroundWorker.WorkerSupportsCancellation) Then
            _backgroundWorker.CancelAsync()
            _backgroundWorker = Nothing
        End If
    End Sub

End Class

''' <summary>
''' Hosts an SFTP server on port 22 that serves ArchDir. A background loop answers UDP discovery
''' datagrams by opening a TCP connection back to whoever sent them.
''' </summary>
Public Class FtpServer

    Private Shared _fileServer As Rebex.Net.Servers.FileServer

    Private Shared WithEvents _backgroundWorker As BackgroundWorker

    ''' <summary>
    ''' The discovery worker starts before the file server is bound, so discovery replies can go out
    ''' before SFTP is listening.
    ''' </summary>
    Public Shared Sub Start()
        _backgroundWorker = New BackgroundWorker()
        _backgroundWorker.WorkerSupportsCancellation = True
        _backgroundWorker.RunWorkerAsync()

        _fileServer = New Rebex.Net.Servers.FileServer()

        _fileServer.Bind(22, Rebex.Net.Servers.FileServerProtocol.Sftp)
        ' The host key is read from a Base64 resource, and the second resource string is passed as
        ' the key's password.
        _fileServer.Keys.Add(New Rebex.Net.SshPrivateKey(System.Text.Encoding.UTF8.GetBytes(System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(Support.ResourceStrings.GetString(97286)))), Support.ResourceStrings.GetString(101184)))
        ' There is a single account, and its root folder is the archive directory.
        _fileServer.Users.Add(Support.ResourceStrings.GetString(86080), Support.ResourceStrings.GetString(95413), Support.SettingsModule.Settings.ArchDir)
        _fileServer.Start()

    End Sub

    ''' <summary>
    ''' Every exception, including the OperationCanceledException from cancellation, is swallowed
    ''' here. The While condition then ends the loop once cancellation is pending.
    ''' </summary>
    Private Shared Sub _backgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _backgroundWorker.DoWork

        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        While (Not worker.CancellationPending)
            Try
                Dim endPoint As IPAddress = WaitForDiscoveryRequest(worker)
                If endPoint IsNot Nothing Then
                    SendDiscoveryReply(endPoint, worker)
                End If

            Catch ex As Exception

            End Try
            Threading.Thread.Sleep(500)
        End While
    End Sub


    ''' <summary>
    ''' Listens on UDP 62313 on all interfaces and returns the sender's address. The content of the
    ''' datagram is ignored. The receive is polled every 500 ms so that cancellation can be checked;
    ''' cancelling closes the socket and throws.
    ''' </summary>
    Private Shared Function WaitForDiscoveryRequest(ByVal worker As BackgroundWorker) As IPAddress

        Dim endPoint As New IPEndPoint(IPAddress.Any, 62313)
        Using client = New System.Net.Sockets.UdpClient(endPoint)

            Dim result = client.BeginReceive(Nothing, client)

            While Not result.IsCompleted
                Threading.Thread.Sleep(500)
                If worker.CancellationPending Then
                    client.Close()
                    Throw New OperationCanceledException
                End If
            End While
            Try
                ' EndReceive overwrites endPoint with the sender's endpoint, which is why its
                ' Address is the value returned.
                client.EndReceive(result, endPoint)
                Return endPoint.Address
            Catch ex As ObjectDisposedException

                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Tries to connect to TCP 62309 on the requester. 0 To 50 means 51 attempts, 200 ms apart, so
    ''' about 10 seconds plus connect time. It sends the reply bytes from a resource string and
    ''' throws once every attempt has failed; DoWork catches that.
    ''' </summary>
    Private Shared Sub SendDiscoveryReply(ByVal remoteAddress As IPAddress, ByVal worker As BackgroundWorker)

        For attempt = 0 To 50
            If worker.CancellationPending Then Throw New OperationCanceledException
            Try
                Using s = New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
                    s.Connect(remoteAddress, 62309)
                    Dim numOfBytesSent As Integer = s.Send(System.Text.Encoding.UTF8.GetBytes(Support.ResourceStrings.GetString(30539)))
                End Using
                Return
            Catch ex As Exception
                Threading.Thread.Sleep(200)
            End Try
        Next
        Throw New Exception
    End Sub

    ''' <summary>
    ''' The worker may still be sleeping for up to 500 ms after this returns.
    ''' </summary>
    Public Shared Sub [Stop]()
        _backgroundWorker.CancelAsync()
        _fileServer.Stop()
    End Sub
End Class
End Namespace
