Imports System.Data.SQLite
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.Geometries
Imports NORMENIA
Imports Xunit

''' <summary>
''' The scarification report button and window, the archives sent by SFTP, and the positions sent
''' by IP to the other machines.
''' </summary>
Public Class ReportAndTransferTests

    Private Shared Sub Run(file As String, arguments As String)
        Using p As Process = Process.Start(New ProcessStartInfo(file, arguments) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub

    <Fact>
    Public Sub ReportButtonIsTheControlUnderItsPlace()
        Support.SettingsModule.Settings.SeeRapScarif = True
        Support.SettingsModule.Settings.UseFTPTansfer = False
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            Application.DoEvents()
            Dim place As Rectangle = main.ButStatScarif.Bounds
            Dim center As New Drawing.Point(place.X + place.Width \ 2, place.Y + place.Height \ 2)
            Assert.Same(main.ButStatScarif, main.ButStatScarif.Parent.GetChildAtPoint(center, GetChildAtPointSkip.Invisible))
        Finally
            main.Close()
            Support.SettingsModule.Settings.SeeRapScarif = False
        End Try
    End Sub

    ''' <summary>
    ''' Two points 100 m apart at noon today and a third 100 m on at 01:00:30: the report opens on
    ''' today's name (from 1 h sharp, up to now) and counts them all.
    ''' </summary>
    <Fact>
    Public Sub ReportForTodaysNameCountsTodaysRows()
        Dim project As String = ProjectFromTemplate(NewFolder(), "Parcelle")
        Dim cache As New MobileCache With {.StoragePath = project}
        cache.Open()
        Dim table As FeatureDataTable = cache.FeatureSources("plg_scar").GetDataTable()
        For Each x As Double In {700000, 700100, 700200}
            Dim row As FeatureDataRow = table.NewRow()
            table.Rows.Add(row)
            row.Geometry = New ESRI.ArcGIS.Mobile.Geometries.Point(New Coordinate(x, 6600000))
            row("DATETIME") = Date.Today.AddHours(If(x = 700200, 1.0 + 30 / 3600, 12)).ToString("yyyy-MM-dd HH:mm:ss")
            row("Longitude") = x
            row("Latitude") = 6600000
        Next
        table.SaveInFeatureSource()

        Using report As New FrmRapportScarifiage(cache.FeatureSources("plg_scar"))
            report.Show()
            Dim today As String = New CultureInfo("fr-FR").DateTimeFormat.GetDayName(Date.Today.DayOfWeek)
            Assert.Equal(today, report.CboDebut.Text, ignoreCase:=True)
            CloseDialogsDuring(Sub() report.btnCalculate.PerformClick())
            Assert.Equal((200.0).ToString("n02") & " m", report.lblLength.Text)
        End Using
        cache.Close()
    End Sub

    ''' <summary>
    ''' The automatic FTP transfer's worker ends when it is stopped, and so does the SFTP server's
    ''' discovery worker, whose port is then free.
    ''' </summary>
    <Fact>
    Public Sub AutomaticFtpTransferEndsWhenStopped()
        Support.SettingsModule.Settings.UseFTPTansfer = True
        Support.SettingsModule.Settings.LastSendFTP = Date.Now
        Support.SettingsModule.Settings.FreqSendFTP = "24"
        Try
            FtpTransferAuto.Start()
            Dim worker As ComponentModel.BackgroundWorker = CType(GetType(FtpTransferAuto).GetProperty("_backgroundWorker", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), ComponentModel.BackgroundWorker)
            FtpTransferAuto.Stop()
            Assert.True(WaitFor(Function() Not worker.IsBusy, 10))

            ' The server's start stops at its hidden key, after the discovery worker has started.
            Try
                FtpServer.Start()
            Catch ex As FormatException
            End Try
            Dim discovery As ComponentModel.BackgroundWorker = CType(GetType(FtpServer).GetProperty("_backgroundWorker", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), ComponentModel.BackgroundWorker)
            WaitFor(Function() False, 1)
            FtpServer.Stop()
            Assert.True(WaitFor(Function() Not discovery.IsBusy, 10))
            Call New Net.Sockets.UdpClient(62313).Close()
        Finally
            Support.SettingsModule.Settings.UseFTPTansfer = False
        End Try
    End Sub

    ''' <summary>
    ''' Starts an SSH server of this machine on a free port of 127.0.0.1, serving SFTP only, that
    ''' lets the user "normenia" in with an empty password (made here when missing).
    ''' </summary>
    Private Shared Function StartSftpServer(port As Integer) As Process
        Dim folder As String = NewFolder()
        Run("/bin/sh", "-c ""id normenia >/dev/null 2>&1 || useradd -M -s /usr/sbin/nologin normenia; passwd -d normenia >/dev/null""")
        Run("ssh-keygen", "-q -t ed25519 -N """" -f " & Path.Combine(folder, "host_key"))
        Directory.CreateDirectory("/run/sshd")
        Dim config As String = Path.Combine(folder, "sshd_config")
        IO.File.WriteAllLines(config, {"Port " & port, "ListenAddress 127.0.0.1", "HostKey " & Path.Combine(folder, "host_key"),
            "PidFile " & Path.Combine(folder, "sshd.pid"), "UsePAM no", "PasswordAuthentication yes", "PermitEmptyPasswords yes",
            "StrictModes no", "Subsystem sftp internal-sftp", "ForceCommand internal-sftp"})
        Dim server As Process = Process.Start(New ProcessStartInfo("/usr/sbin/sshd", "-D -E " & Path.Combine(folder, "sshd.log") & " -f " & config) With {.UseShellExecute = False})
        WaitFor(Function()
                    Try
                        Using client As New TcpClient("127.0.0.1", port)
                            Return True
                        End Using
                    Catch ex As SocketException
                        Return False
                    End Try
                End Function)
        Return server
    End Function

    <Fact>
    Public Sub SftpSendUploadsTheBuiltArchives()
        ' An archive of the day as the program finds it in ArchDir: an SQLite file of two Rasn rows.
        Dim archives As String = NewFolder()
        Using connection As New SQLiteConnection("Data Source=" & Path.Combine(archives, "20261215.zip"))
            connection.Open()
            Using command As New SQLiteCommand("CREATE TABLE Rasn (Rasn_Id TEXT, Weight REAL); INSERT INTO Rasn VALUES ('A1', 1.5); INSERT INTO Rasn VALUES ('B2', 2.5);", connection)
                command.ExecuteNonQuery()
            End Using
        End Using
        Dim remote As String = NewFolder()
        Run("chmod", "777 " & remote)
        Dim port As Integer = FreePort()
        With Support.SettingsModule.Settings
            .ArchDir = archives
            .UseSecureFTP = True
            .ftpHost = "localhost"
            .ftpPort = port
            .ftpUser = "normenia"
            .ftpPassword = ""
            .ftpDirectory = remote
            .IdMAchine = "VE1"
        End With

        Dim server As Process = StartSftpServer(port)
        Try
            Dim sent As Boolean
            Assert.Empty(AnswerDialogsDuring(Sub() sent = Ftp.SendArchiveFiles(True)))
            Assert.True(sent)
            Dim built As String() = Directory.GetFiles(Path.Combine(archives, "Archiv_Zip")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
            Assert.Equal(2, built.Length)
            Assert.Equal(built, Directory.GetFiles(remote).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
            ' Each uploaded archive holds the rows that tell the receiver what it is.
            For Each uploaded As String In Directory.GetFiles(remote)
                Using connection As New SQLiteConnection("Data Source=" & uploaded)
                    connection.Open()
                    Using command As New SQLiteCommand("SELECT (SELECT COUNT(*) FROM ftpSend WHERE FromTable = 'DataTable') || (SELECT COUNT(*) FROM Managecounters WHERE categorymess = 'RasnSend')", connection)
                        Assert.Equal("11", CStr(command.ExecuteScalar()))
                    End Using
                End Using
            Next
        Finally
            server.Kill()
            server.WaitForExit()
        End Try
    End Sub

    ''' <summary>
    ''' Positions go to the other machines by IP (TCP: a UDP receiver, blocked in its receive, never
    ''' ends); the automatic FTP send, which a test before may have left on, stays off.
    ''' </summary>
    Private Shared Sub UseTransferByIp(ip As String)
        With Support.SettingsModule.Settings
            .UseFTPTansfer = False
            .UseMachTranfert = True
            .SendByRadio = False
            .SendByIP = True
            .IpTransferTcp = True
            .RadioTransferIp = ip
            .RadioTransferPort = FreePort()
        End With
    End Sub

    <Fact>
    Public Sub TwoPositionsSentByIpCountTwoOnTheSendButton()
        UseTransferByIp("127.0.0.1")
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            RadioTransferSend.AddLocationToSend("$VALVOBEX1,1,A")
            RadioTransferSend.AddLocationToSend("$VALVOBEX1,1,B")
            WaitFor(Function() main.ButSendRadio.Text = "2")
            Assert.Equal("2", main.ButSendRadio.Text)
        Finally
            main.Close()
            StopReceivePolling(main)
            Support.SettingsModule.Settings.UseMachTranfert = False
        End Try
    End Sub

    <Fact>
    Public Sub BadTransferAddressAtStartIsShownAndTheAutomaticSaveRuns()
        UseTransferByIp("300.1.1.1")
        Dim main As New Frm_NORMENIA
        Try
            ' With its handle made, the window counts as open before the start, so only the message is closed.
            Dim handle As IntPtr = main.Handle
            Dim shown As List(Of String) = CloseDialogsDuring(Sub() main.Show())
            Assert.NotEmpty(shown)
            Assert.True(main.TimerautoSave.Enabled, "automatic save")
        Finally
            main.Close()
            Support.SettingsModule.Settings.UseMachTranfert = False
        End Try
    End Sub
End Class
