Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.SQLite
Imports Rebex.IO
Imports Rebex.Net
Imports Support

Namespace NORMENIA
''' <summary>
''' Shared helpers that move archive files between the local archive folder and a remote server over
''' SFTP or plain FTP, build the SQLite archives that get uploaded, and estimate clock offset. All
''' state lives in SettingsModule.Settings and the shared TransferProgress event.
''' </summary>
Public Class Ftp

    ''' <summary>
    ''' Occurs when the file is being transferred.
    ''' </summary>
    Public Shared Event TransferProgress As EventHandler(Of TransferProgressEventArgs)


    ''' <summary>
    ''' Declared with Unicode so the server name is passed as a wide string. On success lpBuffer
    ''' receives a system-allocated TIME_OF_DAY_INFO block that must be released with
    ''' NetApiBufferFree.
    ''' </summary>
    Private Declare Unicode Function NetRemoteTOD Lib "netapi32" (<MarshalAs(UnmanagedType.LPWStr)> ByVal lpServer As String, ByRef lpBuffer As IntPtr) As Integer

    Private Declare Function NetApiBufferFree Lib "netapi32" (ByVal lpBuffer As IntPtr) As Integer

    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByVal pDest As Object, ByVal pSource As Object, ByVal lLength As Long)

    ''' <summary>
    ''' Opens its own SFTP session for one file and uploads it into ftpDirectory under the same file
    ''' name. Returns True only if connect, login and upload all succeed. Any exception is shown in
    ''' a message box and yields False, so SendArchiveFiles can keep going with the next file.
    ''' </summary>
    Shared Function SendFile_SFTP(ByVal filePath As String) As Boolean
        Try
            Using sftp As Rebex.Net.Sftp = New Rebex.Net.Sftp()
                AddHandler sftp.TransferProgressChanged, AddressOf TransferProgressChanged

                ' A port of 21 is rewritten to 22 and saved, so every later call in this session
                ' and later runs also use 22.
                If SettingsModule.Settings.ftpPort = 21 Then
                    SettingsModule.Settings.ftpPort = 22
                    SettingsModule.Settings.Save()
                End If
                sftp.Connect(SettingsModule.Settings.ftpHost, SettingsModule.Settings.ftpPort)
                ' The stored password is passed through DESEncryption.DecryptString before login,
                ' so the settings must hold it in the form that method accepts.
                sftp.Login(SettingsModule.Settings.ftpUser, DESEncryption.DecryptString(SettingsModule.Settings.ftpPassword))

                Dim remoteDirectory As String = Path.Combine(SettingsModule.Settings.ftpDirectory, Path.GetFileName((filePath)))
                ' Path.Combine inserts Windows separators; SFTP paths need forward slashes, e.g.
                ' "out\data" plus "a.zip" becomes "out/data/a.zip".
                remoteDirectory = Replace(remoteDirectory, "\", "/")
                Dim res As Long = sftp.PutFile(filePath, remoteDirectory)

                ' Reached only on success; on an exception the Using block still disposes the
                ' client, which drops the handler with it.
                RemoveHandler sftp.TransferProgressChanged, AddressOf TransferProgressChanged
            End Using
            Return True
        Catch ex As Exception
            Dim reponse As MsgBoxResult = MsgBox(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' First rebuilds the Archiv_Zip and Archiv_SQLite folders, then lists the remote directory and
    ''' uploads only the local archives that are missing there or whose size differs by more than
    ''' 100 bytes. The first two names of each local list are always re-sent. Returns False only
    ''' when the connection block throws; failures while comparing single files are swallowed.
    ''' </summary>
    Shared Function NewSendFile_SFTP() As Boolean
        ' Must run before getDataArchiv_Zip, because it deletes and regenerates the Archiv_Zip
        ' folder that the listing reads.
        Dim dtX As DataTable = PrepareUploadTables()
        Dim remoteDirectory As String
        Dim s As String = Path.Combine(SettingsModule.Settings.ArchDir, "Archiv_Zip")
        Dim localfilePath As String
        Try
            ' A failure while building the SQLite archives is swallowed so the zip upload still
            ' proceeds; the SQLite list then holds whatever the folder contains at that moment.
            Dim dtY As DataTable = PrepareSecondaryUploadTables()
        Catch ex As Exception

        End Try
        'on recupere ce qui est deja arhciver
        Dim mlst_Titzip As New ArrayList
        Dim mlst_Tit As New ArrayList
        ' Both lists hold upper-case base names without extension, sorted descending by name.
        mlst_Titzip = getDataArchiv_Zip()
        mlst_Tit = getDataArchiv_SQL()

        Try
            Using sftp As Rebex.Net.Sftp = New Rebex.Net.Sftp()
                AddHandler sftp.TransferProgressChanged, AddressOf TransferProgressChanged


                If SettingsModule.Settings.ftpPort = 21 Then
                    SettingsModule.Settings.ftpPort = 22
                    SettingsModule.Settings.Save()
                End If
                sftp.Connect(SettingsModule.Settings.ftpHost, SettingsModule.Settings.ftpPort)
                sftp.Login(SettingsModule.Settings.ftpUser, DESEncryption.DecryptString(SettingsModule.Settings.ftpPassword))

                ' GetList without arguments lists the session's current remote directory, while
                ' uploads below go to ftpDirectory.
                Dim sftpItemsList As Rebex.Net.SftpItemCollection = sftp.GetList()

                Dim lstext As New ArrayList
                Dim ListNo As New ArrayList
                Dim idx As Integer


                ' ListNo and lstext are parallel lists: the same index gives one remote item's
                ' size and its upper-cased base name. Directory entries are included, and a remote
                ' "A.zip" and "A.sqlite" both become "A", so IndexOf finds whichever was listed
                ' first.
                For Each sftpItem As Rebex.Net.SftpItem In sftpItemsList
                    idx = ListNo.Add(sftpItem.Length)
                    idx = lstext.Add(Path.GetFileNameWithoutExtension(sftpItem.Name).ToUpper)

                Next


                Dim ir As Integer = 0
                Dim ztrasn As New ArrayList
                Dim suitrasn As New ArrayList
                ' The first two entries of each descending list are queued without any check, so
                ' the two highest-sorted archives are uploaded on every run.
                If mlst_Titzip.Count > 0 Then
                    ztrasn.Add(mlst_Titzip(0))
                    If mlst_Titzip.Count > 1 Then
                        ztrasn.Add(mlst_Titzip(1))
                    End If
                End If

                If mlst_Tit.Count > 0 Then
                    suitrasn.Add(mlst_Tit(0))
                    If mlst_Tit.Count > 1 Then
                        idx = suitrasn.Add(mlst_Tit(1))
                    End If
                End If

                ' A local zip with no remote name match is queued. With a match, sizes are
                ' compared with a 100-byte tolerance: a local 10,250-byte file against a remote
                ' 10,180 differs by 70 and is skipped, against 10,100 it differs by 150 and is
                ' queued. The IndexOf guard keeps names already queued from being added twice.
                For ij As Integer = 0 To mlst_Titzip.Count - 1
                    Dim ir1 = lstext.IndexOf((mlst_Titzip(ij)))
                    If lstext.IndexOf((mlst_Titzip(ij))) = -1 Then
                        If ztrasn.IndexOf((mlst_Titzip(ij))) = -1 Then
                            idx = ztrasn.Add(mlst_Titzip(ij))
                        End If
                    Else
                        Try
                            ' If the local length cannot be read, the exception is swallowed and
                            ' that name is simply not queued.
                            Dim infFile As New FileInfo(Path.Combine(s, mlst_Titzip(ij) + ".ZIP"))
                            Dim ir2 = lstext.IndexOf((mlst_Titzip(ij)))
                            If Math.Abs(infFile.Length - ListNo(ir2)) > 100 Then
                                If ztrasn.IndexOf((mlst_Titzip(ij))) = -1 Then
                                    idx = ztrasn.Add(mlst_Titzip(ij))
                                End If
                            End If

                        Catch ex As Exception

                        End Try
                    End If

                Next
                Dim sarchsql As String = Path.Combine(SettingsModule.Settings.ArchDir, "Archiv_SQLite")
                ' Applies the same missing-or-size-differs rule to the SQLite archives, but
                ' matched against the same remote name list.
                For ij As Integer = 0 To mlst_Tit.Count - 1
                    Dim ir1 = lstext.IndexOf((mlst_Tit(ij)))
                    If lstext.IndexOf((mlst_Tit(ij))) = -1 Then
                        If suitrasn.IndexOf((mlst_Tit(ij))) = -1 Then
                            idx = suitrasn.Add(mlst_Tit(ij))
                        End If
                    Else
                        Try
                            Dim infFile As New FileInfo(Path.Combine(sarchsql, mlst_Tit(ij) + ".sqlite"))
                            Dim ir2 = lstext.IndexOf((mlst_Tit(ij)))
                            If Math.Abs(infFile.Length - ListNo(ir2)) > 100 Then
                                If suitrasn.IndexOf((mlst_Tit(ij))) = -1 Then
                                    suitrasn.Add(mlst_Tit(ij))
                                End If
                            End If

                        Catch ex As Exception

                        End Try
                    End If

                Next
                ' Local paths are rebuilt from the upper-cased names; this resolves on a
                ' case-insensitive Windows file system, and the remote copy is stored under the
                ' upper-cased name.
                For ir = 0 To ztrasn.Count - 1
                    remoteDirectory = Path.Combine(SettingsModule.Settings.ftpDirectory, ztrasn(ir) + ".ZIP")
                    remoteDirectory = Replace(remoteDirectory, "\", "/")
                    localfilePath = Path.Combine(s, ztrasn(ir) + ".ZIP")
                    sftp.PutFile(localfilePath, remoteDirectory)

                Next
                ' The variable s is reused here so the second loop reads from the SQLite archive
                ' folder.
                s = Path.Combine(SettingsModule.Settings.ArchDir, "Archiv_SQLite")

                For ir = 0 To suitrasn.Count - 1
                    remoteDirectory = Path.Combine(SettingsModule.Settings.ftpDirectory, suitrasn(ir) + ".sqlite")
                    remoteDirectory = Replace(remoteDirectory, "\", "/")
                    localfilePath = Path.Combine(s, suitrasn(ir) + ".sqlite")
                    ' An exception from any PutFile leaves the remaining queued files unsent and
                    ' makes the method return False through the outer handler.
                    Dim rs = sftp.PutFile(localfilePath, remoteDirectory)
                Next
                RemoveHandler sftp.TransferProgressChanged, AddressOf TransferProgressChanged
            End Using
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Downloads the recognised archive file types from the server's current directory into
    ''' ArchDir\Archiv_Rasn and returns their local paths. Returns Nothing when the connection fails
    ''' or anything else throws, discarding the partial list although downloaded files stay on disk.
    ''' milli receives the clock difference from GetTimeGSF, and Pb1 acts as a cycling busy
    ''' indicator.
    ''' </summary>
    Shared Function GetFile_SFTP(ByVal fileExt As String, ByRef Pb1 As ProgressBar, ByRef milli As Double) As ArrayList
        Pb1.Visible = True
        Dim _list As New ArrayList
        Dim waitForm As New FrmWait
        Dim sftp As Rebex.Net.Sftp = New Rebex.Net.Sftp()
        Try
            waitForm.Show()
            Dim fileName As String
            ' Despite its name this is the local download folder, created here if missing.
            Dim remoteDirectory As String = Path.Combine(SettingsModule.Settings.ArchDir, "Archiv_Rasn")
            If Directory.Exists(remoteDirectory) = False Then
                Dim fold As DirectoryInfo = Directory.CreateDirectory(remoteDirectory)
            End If

            AddHandler sftp.TransferProgressChanged, AddressOf TransferProgressChanged
            sftp.Settings.SshParameters.PreferredHostKeyAlgorithm = SshHostKeyAlgorithm.RSA

            ' A connection failure returns Nothing right away; the Finally block still runs, so
            ' the wait form closes and the bar is hidden.
            Try
                sftp.Connect(SettingsModule.Settings.ftpHost, SettingsModule.Settings.ftpPort)
            Catch ex As Exception
                Try
                    RemoveHandler sftp.TransferProgressChanged, AddressOf TransferProgressChanged
                Catch ex1 As Exception
                End Try

                Return Nothing
            End Try

            sftp.Login("sftpuser", "YOUR_PASSWORD")

            ' RemoteEndPoint text is "host:port"; cutting at the last colon keeps only the host
            ' part, e.g. "server:22" becomes "server".
            Dim s As String = sftp.RemoteEndPoint.ToString()
            s = s.Substring(0, s.LastIndexOf(":"))

            If s <> "" Then

                SettingsModule.Settings.Save()
            End If


            If sftp.IsConnected = False Then
                Return Nothing
            End If

            ' Must run before GetList: the .gsf probe file it uploads then appears in the listing
            ' and is deleted by the ".gsf" case below.
            milli = GetTimeGSF(sftp)
            Pb1.Value = 0
            Pb1.Maximum = 5


            ' Only files are handled; directories neither download nor advance the bar.
            For Each sftpItem As Rebex.Net.SftpItem In sftp.GetList()
                If sftpItem.IsFile = True Then

                    fileName = sftpItem.Name
                    '.kerMovr, .kerMovfr, .FPMOV
                    Select Case Path.GetExtension(fileName).ToLower
                        ' The extension is lower-cased first, so the match is case-insensitive.
                        Case ".zip", ".sqlite", ".rasn", ".imh", ".img", ".htm", ".ctl", ".kermovr", ".kermovfr", ".fpmov"
                            ' Rejects server names that would resolve outside the download folder,
                            ' such as one containing "..\"; such items are skipped without a
                            ' message.
                            If IsInsideFolder(remoteDirectory, Path.Combine(remoteDirectory, fileName)) = False Then
                                Exit Select
                            End If
                            ' When a local file of that name already exists, getFilenameinc picks
                            ' name_1, name_2 and so on, so earlier downloads are never
                            ' overwritten.
                            If System.IO.File.Exists(Path.Combine(remoteDirectory, fileName)) = True Then

                                Dim fNamewh = Path.GetFileNameWithoutExtension(fileName)
                                Dim fext = Path.GetExtension(fileName)
                                fileName = getFilenameinc(remoteDirectory, fNamewh, fext)
                            End If
                            Dim res1 As Long = sftp.GetFile(sftpItem.Name, Path.Combine(remoteDirectory, fileName))
                            Dim re = _list.Add(Path.Combine(remoteDirectory, fileName))
                        Case ".gsf", ".tmp"
                            Try
                                ' Probe and temporary files are removed from the server instead of
                                ' downloaded; a delete failure is shown but the loop continues.
                                sftp.DeleteFile(fileName)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                            End Try
                        Case Else

                    End Select

                    ' The bar counts 1 to 5 and then drops back to 0; DoEvents lets the form
                    ' repaint during the blocking transfers.
                    If Pb1.Value < Pb1.Maximum Then
                        Pb1.Value += 1
                        Application.DoEvents()
                    Else
                        Pb1.Value = 0
                    End If
                End If
            Next

            RemoveHandler sftp.TransferProgressChanged, AddressOf TransferProgressChanged
            Return _list
        Catch ex As Exception

            Return Nothing
        Finally
            If sftp IsNot Nothing Then
                sftp.Dispose()
            End If
            waitForm.Close()
            waitForm.Dispose()
            System.GC.Collect()
            Pb1.Visible = False
        End Try

    End Function

    ''' <summary>
    ''' Both paths are normalised with GetFullPath, and the base gets exactly one trailing separator
    ''' so "C:\A" does not accept "C:\AB\f.zip". The comparison ignores case, matching Windows
    ''' paths. Relative inputs are resolved against the process's current directory.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal folder As String, ByVal filePath As String) As Boolean
        Dim baseFull As String = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim full As String = Path.GetFullPath(filePath)
        Return full.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Returns the local paths that are absent from remoteList, differ in length from the remote
    ''' item, or were written locally later than the remote item. Name matching is exact and
    ''' case-sensitive. If the remote write time is Nothing, the lifted "&gt;" comparison yields
    ''' Nothing, which If treats as False, so only the size check applies.
    ''' </summary>
    Private Function GetFilesToDownload(ByVal filesOnServer As List(Of String), ByVal remoteList As SftpItemCollection) As List(Of String)
        'remove elements from source that exist on target with same datetime
        Dim toDownload As List(Of String) = New List(Of String)()
        Dim remoteNames As List(Of String) = New List(Of String)()

        For Each remote In remoteList
            remoteNames.Add(remote.Name)
        Next

        For Each source As String In filesOnServer
            Dim sourceName As String = Path.GetFileName(source)
            Dim exists As Boolean = False
            For Each remote In remoteList
                If remote.Name = sourceName Then
                    'file exists on in target, check time
                    exists = True
                    Dim sourceLength As Long = (New FileInfo(source)).Length
                    Dim remoteLength As Long = remote.Length
                    If sourceLength <> remoteLength Then
                        'size is different, overwrite on target
                        toDownload.Add(source)
                        Exit For
                    End If
                    Dim local As DateTime = File.GetLastWriteTime(source)
                    Dim remoteWriteTime As System.Nullable(Of DateTime) = remote.LastWriteTime
                    If local > remoteWriteTime Then
                        'file time is different, overwrite on target
                        toDownload.Add(source)
                        Exit For
                    End If
                    Exit For
                End If
            Next
            If Not exists Then
                'file does not exist on in target, copy
                toDownload.Add(source)
            End If

        Next


        Return toDownload
    End Function

    ''' <summary>
    ''' Connects the given client on fixed port 22 and returns the same instance, or Nothing if
    ''' connecting throws; the caller keeps ownership and must dispose it.
    ''' </summary>
    Private Shared Function SFTP_Connect(ByVal add As String, ByVal sftp As Rebex.Net.Sftp) As Rebex.Net.Sftp
        Try
            sftp.Connect(add, 22)
            Return sftp
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing if constructing the client throws; the caller owns the returned instance.
    ''' </summary>
    Private Shared Function NTP_Connect(ByVal add As String) As Rebex.Net.Ntp
        Try
            Dim _NTP As Rebex.Net.Ntp = New Rebex.Net.Ntp(add)
            Return _NTP
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes the current local time to a temp file, uploads it as a .gsf file, and reads back the
    ''' server's modification time. It returns local now minus that stamp in minutes, e.g. local
    ''' 14:05:00 and stamp 14:02:30 give 2.5. Any exception is swallowed and the Double result
    ''' defaults to 0. The temp file is always deleted locally, but the uploaded probe stays on the
    ''' server.
    ''' </summary>
    Public Shared Function GetTimeGSF(ByVal sftp As Rebex.Net.Sftp) As Double
        Dim fi1 As String = ""
        Try
            fi1 = System.IO.Path.GetTempFileName

            Using sw As StreamWriter = File.CreateText(fi1)
                sw.WriteLine(Now.ToString("yyyy-MM-dd HH:mm:ss"))
            End Using

            ' The name has one-second resolution, so two calls within the same second write to the
            ' same remote file.
            Dim srv_fi2 As String = Now.ToString("HHmmss") & ".gsf"
            Dim U1 = sftp.PutFile(fi1, srv_fi2)
            Dim datf = sftp.GetFileDateTime(srv_fi2)
            ' Comparing a DateTime with Nothing tests against DateTime.MinValue, so an empty stamp
            ' returns 0 instead of a huge offset.
            If datf <> Nothing Then
                Return Now.Subtract(datf).TotalMinutes

            Else
                Return 0
            End If

        Catch ex As Exception

        Finally
            If fi1 <> "" Then
                File.Delete(fi1)
            End If
        End Try
    End Function

    Public Shared Function Getserveurtime() As Double
        Return 0
    End Function

    ''' <summary>
    ''' Queries the remote time of day through NetRemoteTOD and returns local now minus that time in
    ''' seconds. A non-zero API result is thrown as an exception carrying the error code, so callers
    ''' must handle it.
    ''' </summary>
    Private Shared Function GetServerTime(ByVal sLocalInfo As String) As Double
        Dim pServerInfo As IntPtr = Nothing
        Dim Result As Integer = NetRemoteTOD(sLocalInfo + "\\BDD", pServerInfo)
        If Result = 0 Then
            Dim tod As TimeOfDayInfo = CType(Marshal.PtrToStructure(pServerInfo, GetType(TimeOfDayInfo)), TimeOfDayInfo)
            ' Freed right after copying into the managed structure, which no longer depends on the
            ' native buffer.
            NetApiBufferFree(pServerInfo)
            ' The API reports UTC hours and a TimeZone offset in minutes, so subtracting it gives
            ' the server's local time. TimeSerial normalises overflow: Minutes 30 with TimeZone
            ' -60 becomes TimeSerial(h, 90, s), one hour later. The string is parsed back to Date
            ' with the current culture.
            Dim dtServer As DateTime = CType(DateSerial(tod.Year, tod.Month, tod.Day) & " " & TimeSerial(tod.Hours, tod.Minutes - tod.TimeZone, tod.Seconds), Date)
            Return (DateTime.Now - dtServer).TotalSeconds
        Else
            Throw New System.Exception("Warning! Cannot Access Location! " + "Error Code:" + Result.ToString())
        End If
    End Function

    ''' <summary>
    ''' Uploads one file over plain FTP with SslMode.None into ftpDirectory. Returns False without
    ''' connecting when the host is blank, and False with a message box on any exception. When
    ''' UseSecureFTP is set, a port of 21 is first changed to 22 and saved.
    ''' </summary>
    Public Shared Function SendFile_FTP(ByVal filePath As String) As Boolean
        Try

            If SettingsModule.Settings.ftpHost.Trim = "" Then
                Return False
            End If


            Using ftp As Rebex.Net.Ftp = New Rebex.Net.Ftp()
                AddHandler ftp.TransferProgressChanged, AddressOf TransferProgressChanged

                If SettingsModule.Settings.UseSecureFTP = True AndAlso SettingsModule.Settings.ftpPort = 21 Then
                    SettingsModule.Settings.ftpPort = 22
                    SettingsModule.Settings.Save()
                End If

                Dim s As String = ftp.Connect(SettingsModule.Settings.ftpHost, SettingsModule.Settings.ftpPort, SslMode.None)
                Dim msg As String = ftp.Login(SettingsModule.Settings.ftpUser, DESEncryption.DecryptString(SettingsModule.Settings.ftpPassword))
                Dim remoteDirectory As String = Path.Combine(SettingsModule.Settings.ftpDirectory, Path.GetFileName(filePath))
                remoteDirectory = Replace(remoteDirectory, "\", "/")
                ftp.PutFile(filePath, remoteDirectory)

                RemoveHandler ftp.TransferProgressChanged, AddressOf TransferProgressChanged
            End Using
            Return True
        Catch ex As Exception
            Dim reponse As MsgBoxResult = MsgBox(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Two overloads let the FTP and SFTP clients share one handler name; AddressOf picks the one
    ''' whose argument type matches each client's event. Both re-raise the shared TransferProgress
    ''' with sender Nothing, so subscribers cannot tell which transfer reported.
    ''' </summary>
    Private Shared Sub TransferProgressChanged(ByVal sender As Object, ByVal e As Rebex.Net.FtpTransferProgressChangedEventArgs)
        RaiseEvent TransferProgress(Nothing, New TransferProgressEventArgs(CInt(e.CurrentFileProgressPercentage)))
    End Sub
    Private Shared Sub TransferProgressChanged(ByVal sender As Object, ByVal e As Rebex.Net.SftpTransferProgressChangedEventArgs)
        RaiseEvent TransferProgress(Nothing, New TransferProgressEventArgs(CInt(e.CurrentFileProgressPercentage)))
    End Sub


    ''' <summary>
    ''' Entry point for uploading the archive. Returns False when ArchDir is empty or missing. With
    ''' useZip and secure FTP it delegates to NewSendFile_SFTP; with useZip and plain FTP nothing is
    ''' sent and the Boolean result defaults to False. Without useZip, every top-level file in
    ''' ArchDir is sent on its own connection.
    ''' </summary>
    Shared Function SendArchiveFiles(ByVal useZip As Boolean) As Boolean
        Try
            If SettingsModule.Settings.ArchDir <> "" Then
                If Directory.Exists(SettingsModule.Settings.ArchDir) = False Then Return False
            Else : Return False
            End If
            If useZip = True Then
                If SettingsModule.Settings.UseSecureFTP = True Then


                    Return NewSendFile_SFTP()

                End If
            Else

                Dim resSend As Boolean = True

                If SettingsModule.Settings.UseSecureFTP = True Then

                    For Each fileName In Directory.GetFiles(SettingsModule.Settings.ArchDir)
                        ' And, unlike AndAlso, evaluates both sides, so each remaining file is
                        ' still attempted after a failure while the overall result stays False.
                        resSend = resSend And SendFile_SFTP(fileName)
                    Next
                Else
                    For Each fileName In Directory.GetFiles(SettingsModule.Settings.ArchDir)
                        If SettingsModule.Settings.UseSecureFTP = True Then

                        Else
                            resSend = resSend And SendFile_FTP(fileName)
                        End If
                    Next
                End If
                Return resSend
            End If


        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Ensures the Archiv_Zip subfolder exists under ArchDir.
    ''' </summary>
    Private Function Createdirectoryarch() As String
        Dim Path1 = Path.Combine(SettingsModule.Settings.ArchDir, "Archiv_Zip")
        If Directory.Exists(Path1) = False Then
            Dim fold As DirectoryInfo = Directory.CreateDirectory(Path1)
        End If
    End Function
    ''' <summary>
    ''' Lists the *.zip files directly in ArchDir and returns the full paths of the two most
    ''' recently written, or fewer if there are fewer files. PrepareUploadTables opens each returned
    ''' path as a SQLite database.
    ''' </summary>
    Private Shared Function getDataArchivCreate() As ArrayList
        Dim dar As New ArrayList
        Dim dtCov1 As New DataTable
        Dim col3 As DataColumn = dtCov1.Columns.Add("FilePath", GetType(String))
        Dim col3Cov As DataColumn = dtCov1.Columns.Add("DateString", GetType(String))
        dtCov1.AcceptChanges()
        Dim filenames As String() = Directory.GetFiles(SettingsModule.Settings.ArchDir, "*.zip")
        Dim row2Rasn As DataRow
        Dim finfo As FileInfo
        For Each FiNr In filenames
            finfo = New FileInfo(FiNr)
            row2Rasn = dtCov1.NewRow()
            row2Rasn("FilePath") = FiNr
            ' The "yyyy-MM-dd HH:mm:ss" format sorts as text in the same order as chronologically,
            ' which the DESC sort relies on.
            row2Rasn("DateString") = finfo.LastWriteTime.ToString("yyyy-MM-dd HH:mm:ss")
            dtCov1.Rows.Add(row2Rasn)
        Next
        dtCov1.AcceptChanges()
        Dim re As Integer = 0
        For Each dr1 As DataRow In dtCov1.Select("", "DateString DESC")

            If re < 2 Then
                Dim result = dar.Add(dr1("FilePath"))
            End If
            re += 1
        Next

        Return dar
    End Function

    ''' <summary>
    ''' Returns the upper-cased base names of the *.ZIP files in ArchDir\Archiv_Zip, sorted
    ''' descending. The DataTable only serves to sort; FilePath is stored but not returned. A
    ''' missing folder makes Directory.GetFiles throw.
    ''' </summary>
    Private Shared Function getDataArchiv_Zip() As ArrayList
        Dim dar_zip As New ArrayList
        Dim dtCov1 As New DataTable
        Dim col3 As DataColumn = dtCov1.Columns.Add("FilePath", GetType(String))
        Dim col3Cov As DataColumn = dtCov1.Columns.Add("TitreRAsn", GetType(String))
        dtCov1.AcceptChanges()
        Dim Pathzip = Path.Combine(SettingsModule.Settings.ArchDir, "Archiv_Zip")

        Dim filenames As String() = Directory.GetFiles(Pathzip, "*.ZIP")
        Dim row2Rasn As DataRow
        Dim finfo As FileInfo
        For Each FiNr In filenames
            finfo = New FileInfo(FiNr)
            row2Rasn = dtCov1.NewRow()
            row2Rasn("FilePath") = FiNr
            row2Rasn("TitreRAsn") = Path.GetFileNameWithoutExtension(FiNr).ToUpper
            dtCov1.Rows.Add(row2Rasn)
        Next
        dtCov1.AcceptChanges()

        For Each dr1 As DataRow In dtCov1.Select("", "TitreRAsn DESC")

            Dim result = dar_zip.Add(dr1("TitreRAsn"))

        Next


        Return dar_zip
    End Function

    ''' <summary>
    ''' Same as getDataArchiv_Zip but for the *.sqlite files in ArchDir\Archiv_SQLite, feeding the
    ''' second comparison loop in NewSendFile_SFTP.
    ''' </summary>
    Private Shared Function getDataArchiv_SQL() As ArrayList
        Dim dar_sql As New ArrayList
        Dim dtCov1 As New DataTable
        Dim col3 As DataColumn = dtCov1.Columns.Add("FilePath", GetType(String))
        Dim col3Cov As DataColumn = dtCov1.Columns.Add("TitreRAsn", GetType(String))
        dtCov1.AcceptChanges()
        Dim Pathsqlite = Path.Combine(SettingsModule.Settings.ArchDir, "Archiv_SQLite")

        Dim filenames As String() = Directory.GetFiles(Pathsqlite, "*.sqlite")
        Dim row2Rasn As DataRow
        Dim finfo As FileInfo
        For Each FiNr In filenames
            finfo = New FileInfo(FiNr)
            row2Rasn = dtCov1.NewRow()
            row2Rasn("FilePath") = FiNr
            row2Rasn("TitreRAsn") = Path.GetFileNameWithoutExtension(FiNr).ToUpper
            dtCov1.Rows.Add(row2Rasn)
        Next
        dtCov1.AcceptChanges()

        For Each dr1 As DataRow In dtCov1.Select("", "TitreRAsn DESC")

            Dim result = dar_sql.Add(dr1("TitreRAsn"))

        Next


        Return dar_sql
    End Function

    ''' <summary>
    ''' Deletes and recreates ArchDir\Archiv_Zip, then splits the Rasn table of each database from
    ''' getDataArchivCreate into per-range archives. For rows with ids A, B, C it writes file A with
    ''' ids between A and B, file B with B..C, then a trailing file C; BETWEEN is inclusive, so
    ''' boundary rows appear in two files. Each archive also gets the sent/LastSend columns, the
    ''' ftpSend and Managecounters tables, and one marker row in each.
    ''' </summary>
    Friend Shared Function PrepareUploadTables() As DataTable

        Dim strqcov_Rasn As String = ""
        Dim strerb As String = ""
        Dim strprev As String = ""
        Dim strZH As String
        Dim Path1 = Path.Combine(SettingsModule.Settings.ArchDir, "Archiv_Zip")
        If Directory.Exists(Path1) = False Then
            Dim fold1 As DirectoryInfo = Directory.CreateDirectory(Path1)
        Else
            System.IO.Directory.Delete(Path1, True)
            Dim fold1 As DirectoryInfo = Directory.CreateDirectory(Path1)
        End If

        Dim dar_sql As New ArrayList
        dar_sql = getDataArchivCreate()
        Dim n_Title As Integer = dar_sql.Count - 1
        For ii As Integer = 0 To n_Title
            ' Both range variables are reset per source database, so ranges never span two
            ' databases.
            strerb = ""
            strprev = ""
            strZH = dar_sql(ii)
            strqcov_Rasn = "SELECT * FROM Rasn"
            Dim Prg_Rasn As New ProgressBar
            Dim dr1Rasn As New DataTable
            dr1Rasn = CovidecDataBase_Dtable(strqcov_Rasn, strZH)
            Dim dtRasntot As New DataTable

            For Each dr1 As DataRow In dr1Rasn.Rows
                If strprev = "" Then
                    strprev = dr1("Rasn_Id")


                Else
                    strerb = dr1("Rasn_Id")

                    ' Bounds come from consecutive rows in whatever order SELECT * returns them;
                    ' SqlText doubles quotes so ids containing an apostrophe stay inside the
                    ' literal.
                    strqcov_Rasn = "SELECT * FROM Rasn WHERE Rasn.Rasn_Id BETWEEN '" + SqlText(strprev) + "' AND '" + SqlText(strerb) + "'"

                    dtRasntot = CovidecDataBase_Dtable(strqcov_Rasn, strZH)
                    ' The archive is named after the range's lower id, with spaces turned into
                    ' underscores, followed by IdMAchine and the machine serial.
                    Dim Path_Sqlite_Archive As String = System.IO.Path.Combine(Path1, Replace(strprev, " ", "_") + "_" + SettingsModule.Settings.IdMAchine + "_" + SystemHelper.GetMachineSerial() + ".ZIP")
                    Prg_Rasn.Value = 0
                    Prg_Rasn.Maximum = 100
                    Prg_Rasn.Visible = True
                    ' A leftover file of the same name is removed so the new range is not merged
                    ' into it.
                    If System.IO.File.Exists(Path_Sqlite_Archive) Then
                        System.IO.File.Delete(Path_Sqlite_Archive)
                    End If
                    If dtRasntot.Rows.Count > 0 Then
                        Dim result As VALVOBEX.SQLiteEditor.OperationResult = VALVOBEX.SQLiteEditor.UpdateDatabaseTableWithDataTable(Path_Sqlite_Archive, dtRasntot, "Rasn", False, "", "")
                        Try
                            ' Polls the editor's operation until finished, pumping UI messages
                            ' meanwhile; an exception here is shown and then the extra tables are
                            ' still added.
                            While result.IsFinished = False
                                Application.DoEvents()
                                Prg_Rasn.Value = (result.CurrentProgress)
                            End While
                        Catch ex As System.Exception
                            MsgBox(ex.Message)
                        End Try
                        strqcov_Rasn = ""


                        ' The column checks make the ALTER statements conditional, so an archive
                        ' that already has sent or LastSend does not make the whole script fail.
                        If VALVOBEX.SQLiteEditor.ColumnExistsInTable(Path_Sqlite_Archive, "Rasn", "sent", "", "") = False Then
                            strqcov_Rasn += "ALTER TABLE Rasn ADD sent Integer DEFAULT 0; "
                        End If
                        If VALVOBEX.SQLiteEditor.ColumnExistsInTable(Path_Sqlite_Archive, "Rasn", "LastSend", "", "") = False Then
                            strqcov_Rasn += "ALTER TABLE Rasn ADD LastSend TEXT; "
                        End If
                        strqcov_Rasn += FtpSendTable & ManagecountersTable
                        strqcov_Rasn += "INSERT INTO ftpSend (FromTable, KeyField, KeyValue, KeyValueText, Fleetnr, LocalIP, Action, DeviceId) "
                        ' The eight selected values map in order to FromTable through DeviceId,
                        ' giving Action 'Rasn' and DeviceId the machine serial.
                        strqcov_Rasn += "   SELECT 'DataTable', 'value', 'Finished', '', '', ''"
                        strqcov_Rasn = strqcov_Rasn + ", 'Rasn', '" & SqlText(SystemHelper.GetMachineSerial()) & "';"
                        ' The BLOB column receives host, port, user, the password as stored in
                        ' settings, directory and FTPInfo_Client joined with "|".
                        Dim ftpinfo As String = String.Join("|", {SettingsModule.Settings.ftpHost, SettingsModule.Settings.ftpPort.ToString, SettingsModule.Settings.ftpUser, SettingsModule.Settings.ftpPassword, SettingsModule.Settings.ftpDirectory, SettingsModule.Settings.FTPInfo_Client})
                        strqcov_Rasn = strqcov_Rasn + " INSERT INTO Managecounters (IsStored, juliandate, MACAddress, counter, categorymess, sessionnumb, BLOB, gsfnavversion) VALUES ('False', '', '', 1, 'RasnSend', '', '" & SqlText(ftpinfo) & "'"
                        ' Only the text after the "Versoin : " prefix goes into gsfnavversion.
                        Dim version As String = SettingsModule.Settings.NORMENIA_Version.Replace("Versoin : ", "")
                        strqcov_Rasn = strqcov_Rasn + ", '" & SqlText(version) & "');"

                        ExecuteQuery_SqliteDatabase_DB_File(Path_Sqlite_Archive, strqcov_Rasn)
                    End If
                    strprev = strerb

                End If
            Next
            ' With a single source row the loop never closes a range, so the last id equals the
            ' first and only this trailing archive is written; an empty table leaves both ids
            ' blank and writes nothing.
            If strerb = "" Then
                strerb = strprev
            End If
            If strerb <> "" Then

                ' LIKE without wildcards matches the id text, ignoring ASCII case in SQLite, but a
                ' "%" or "_" inside an id would act as a wildcard.
                strqcov_Rasn = "SELECT * FROM Rasn WHERE Rasn_id  like '" + SqlText(strerb) + "'"


                dtRasntot = CovidecDataBase_Dtable(strqcov_Rasn, strZH)
                Dim Path_Sqlite_Archive As String = System.IO.Path.Combine(Path1, Replace(strerb, " ", "_") + "_" + SettingsModule.Settings.IdMAchine + "_" + SystemHelper.GetMachineSerial() + ".ZIP")
                If dtRasntot.Rows.Count > 0 Then
                    Prg_Rasn.Value = 0
                    Prg_Rasn.Maximum = 100
                    Prg_Rasn.Visible = True
                    Dim result As VALVOBEX.SQLiteEditor.OperationResult = VALVOBEX.SQLiteEditor.UpdateDatabaseTableWithDataTable(Path_Sqlite_Archive, dtRasntot, "Rasn", False, "", "")
                    Try
                        While result.IsFinished = False
                            Application.DoEvents()
                            Prg_Rasn.Value = (result.CurrentProgress)
                        End While
                    Catch ex As System.Exception
                        Dim reponse As MsgBoxResult = MsgBox(ex.Message)
                    End Try
                    strqcov_Rasn = ""

                    If VALVOBEX.SQLiteEditor.ColumnExistsInTable(Path_Sqlite_Archive, "Rasn", "sent", "", "") = False Then
                        strqcov_Rasn += "ALTER TABLE Rasn ADD sent Integer DEFAULT 0; "
                    End If
                    If VALVOBEX.SQLiteEditor.ColumnExistsInTable(Path_Sqlite_Archive, "Rasn", "LastSend", "", "") = False Then
                        strqcov_Rasn += "ALTER TABLE Rasn ADD LastSend TEXT; "
                    End If
                    strqcov_Rasn += FtpSendTable & ManagecountersTable
                    strqcov_Rasn += "INSERT INTO ftpSend (FromTable, KeyField, KeyValue, KeyValueText, Fleetnr, LocalIP, Action, DeviceId) "
                    strqcov_Rasn += "   SELECT 'DataTable', 'value', 'Finished', '', '', ''"
                    strqcov_Rasn = strqcov_Rasn + ", 'Rasn', '" & SqlText(SystemHelper.GetMachineSerial()) & "';"

                    Dim ftpinfo As String = String.Join("|", {SettingsModule.Settings.ftpHost, SettingsModule.Settings.ftpPort.ToString, SettingsModule.Settings.ftpUser, SettingsModule.Settings.ftpPassword, SettingsModule.Settings.ftpDirectory, SettingsModule.Settings.FTPInfo_Client})
                    strqcov_Rasn = strqcov_Rasn + " INSERT INTO Managecounters (IsStored, juliandate, MACAddress, counter, categorymess, sessionnumb, BLOB, gsfnavversion) VALUES ('False', '', '', 1, 'RasnSend', '', '" & SqlText(ftpinfo) & "'"
                    Dim version As String = SettingsModule.Settings.NORMENIA_Version.Replace("Versoin : ", "")
                    strqcov_Rasn = strqcov_Rasn + ", '" & SqlText(version) & "');"

                    Dim resexec = ExecuteQuery_SqliteDatabase_DB_File(Path_Sqlite_Archive, strqcov_Rasn)


                End If
            End If

        Next

    End Function

    ''' <summary>
    ''' Deletes and recreates ArchDir\Archiv_SQLite, then splits the Covidec table of the main data
    ''' database into per-range .sqlite archives named after each range's lower COV_Id plus
    ''' IdMAchine. The chunking follows the same consecutive-pair scheme as PrepareUploadTables,
    ''' with AddSendColumns supplying the extra columns and the ftpSend marker row.
    ''' </summary>
    Friend Shared Function PrepareSecondaryUploadTables() As DataTable

        Dim strDB As String = SystemHelper.GetDataFolderPath()
        Dim strqcov_Cov As String = ""
        Dim strprev As String = ""
        Dim strerb As String = ""
        Dim Path1 = Path.Combine(SettingsModule.Settings.ArchDir, "Archiv_SQLite")
        If Directory.Exists(Path1) = False Then
            Dim fold1 As DirectoryInfo = Directory.CreateDirectory(Path1)
        Else
            System.IO.Directory.Delete(Path1, True)
            Directory.CreateDirectory(Path1)
        End If

        Dim strZH As String = "%"
        ' LIKE '%' matches every row whose CH is not NULL, so rows with a NULL CH are excluded
        ' from the split.
        strqcov_Cov = "SELECT * FROM Covidec WHERE CH like '" + strZH + "'"

        Dim Prg_Cov As New ProgressBar
        Dim dr1Cov As New DataTable
        dr1Cov = CovidecDataBase_Dtable(strqcov_Cov, strDB)
        Dim dtCovtot As New DataTable
        Dim Path_Sqlite_Archive As String
        For Each dr1 As DataRow In dr1Cov.Rows
            If strprev = "" Then
                strprev = dr1("COV_Id")


            Else
                strerb = dr1("COV_Id")

                strqcov_Cov = "SELECT * FROM Covidec WHERE Covidec.COV_Id BETWEEN '" + SqlText(strprev) + "' AND '" + SqlText(strerb) + "'"

                dtCovtot = CovidecDataBase_Dtable(strqcov_Cov, strDB)

                Path_Sqlite_Archive = System.IO.Path.Combine(Path1, Replace(strprev, " ", "_") + "_" + SettingsModule.Settings.IdMAchine + ".sqlite")
                Prg_Cov.Value = 0
                Prg_Cov.Maximum = 100
                Prg_Cov.Visible = True

                If System.IO.File.Exists(Path_Sqlite_Archive) Then
                    System.IO.File.Delete(Path_Sqlite_Archive)
                End If
                If dtCovtot.Rows.Count > 0 Then

                    Dim result As VALVOBEX.SQLiteEditor.OperationResult = VALVOBEX.SQLiteEditor.UpdateDatabaseTableWithDataTable(Path_Sqlite_Archive, dtCovtot, "Covidec", False, "", "")
                    Try
                        While result.IsFinished = False
                            Application.DoEvents()
                            Prg_Cov.Value = (result.CurrentProgress)
                        End While
                    Catch ex As System.Exception
                        Dim reponse As MsgBoxResult = MsgBox(ex.Message)
                    End Try
                End If
                strprev = strerb
                ' Runs even when the range returned no rows, against whatever exists at that path.
                Dim added As Boolean = AddSendColumns(Path_Sqlite_Archive)

            End If
        Next
        If strerb = "" Then
            strerb = strprev
        End If
        If strerb <> "" Then

            strqcov_Cov = "SELECT * FROM Covidec WHERE Covidec.CH like '" + SqlText(strerb) + "'"
            dtCovtot = CovidecDataBase_Dtable(strqcov_Cov, strDB)
            Path_Sqlite_Archive = System.IO.Path.Combine(Path1, Replace(strerb, " ", "_") + "_" + SettingsModule.Settings.IdMAchine + ".sqlite")
            If dtCovtot.Rows.Count > 0 Then
                Prg_Cov.Value = 0
                Prg_Cov.Maximum = 100
                Prg_Cov.Visible = True
                Dim result As VALVOBEX.SQLiteEditor.OperationResult = VALVOBEX.SQLiteEditor.UpdateDatabaseTableWithDataTable(Path_Sqlite_Archive, dtCovtot, "Covidec", False, "", "")
                Try
                    While result.IsFinished = False
                        Application.DoEvents()
                        Prg_Cov.Value = (result.CurrentProgress)
                    End While
                Catch ex As System.Exception
                    Dim reponse As MsgBoxResult = MsgBox(ex.Message)
                End Try
                Dim added As Boolean = AddSendColumns(Path_Sqlite_Archive)
            End If
        End If

    End Function

    ' The tables that the archive's INSERTs write, made in the archive when missing.
    Private Const FtpSendTable As String = "CREATE TABLE IF NOT EXISTS ftpSend (FromTable TEXT, KeyField TEXT, KeyValue TEXT, KeyValueText TEXT, Fleetnr TEXT, LocalIP TEXT, Action TEXT, DeviceId TEXT); "
    ''' <summary>
    ''' IF NOT EXISTS lets the same script run on an archive that already has the table; its columns
    ''' match the Managecounters INSERT built in PrepareUploadTables.
    ''' </summary>
    Private Const ManagecountersTable As String = "CREATE TABLE IF NOT EXISTS Managecounters (IsStored TEXT, juliandate TEXT, MACAddress TEXT, counter INTEGER, categorymess TEXT, sessionnumb TEXT, BLOB TEXT, gsfnavversion TEXT); "

    ''' <summary>
    ''' Expects a freshly written Covidec archive: the ALTER statements are not guarded, so an
    ''' archive that already has the sent column stops the script at that statement and
    ''' ExecuteQuery_SqliteDatabase_DB_File shows the error. Unlike the Rasn archives, DeviceId is
    ''' left empty and no Managecounters row is added.
    ''' </summary>
    Private Shared Function AddSendColumns(ByVal Path_Sqlite_Archive As String) As Boolean
        Dim strqcov_Cov As String = "ALTER TABLE Covidec ADD sent Integer DEFAULT 0; "
        strqcov_Cov += "ALTER TABLE Covidec ADD LastSend TEXT; "
        strqcov_Cov += FtpSendTable
        strqcov_Cov += "INSERT INTO ftpSend (FromTable, KeyField, KeyValue, KeyValueText, Fleetnr, LocalIP, Action, DeviceId) "
        strqcov_Cov += "   SELECT 'DataTable', 'value', 'Finished', '', '', '', 'Covidec', '';"
        ExecuteQuery_SqliteDatabase_DB_File(Path_Sqlite_Archive, strqcov_Cov)
    End Function

    ''' <summary>
    ''' Runs a SELECT against the given SQLite file and returns the filled table, which may be
    ''' empty. Open errors are swallowed here; Fill then opens the still-closed connection itself,
    ''' so a real failure surfaces as an exception from Fill to the caller.
    ''' </summary>
    Private Shared Function CovidecDataBase_Dtable(ByVal strQ As String, ByVal dbFile As String) As DataTable
        Dim dtResult As New DataTable
        Dim DB As String = "Data Source=" + dbFile + ";Version=3;"
        Using conn As New SQLiteConnection()
            conn.ConnectionString = DB
            Try
                If conn.State = ConnectionState.Closed Then
                    conn.Open()
                End If
            Catch ex As Exception
            End Try
            Using adapter As New SQLiteDataAdapter(strQ, conn)
                Dim n As Integer = adapter.Fill(dtResult)
            End Using
        End Using
        Return dtResult
    End Function

    ''' <summary>
    ''' Runs the whole semicolon-separated script with one ExecuteNonQuery, which System.Data.SQLite
    ''' executes statement by statement without a surrounding transaction; statements before a
    ''' failing one stay applied. Returns True on success; on error it shows the message and the
    ''' Boolean result defaults to False.
    ''' </summary>
    Private Shared Function ExecuteQuery_SqliteDatabase_DB_File(ByVal dbFile As String, ByVal query As String) As Boolean
        Try
            Dim DB As String = "Data Source=" + dbFile
            Using conn As New SQLiteConnection()
                conn.ConnectionString = DB
                Using cmd As New SQLiteCommand(query)
                    cmd.Connection = conn
                    If conn.State = ConnectionState.Closed Then
                        conn.Open()
                    End If
                    Dim n As Integer = cmd.ExecuteNonQuery()
                    cmd.Connection.Close()
                End Using
            End Using
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
        End Try
    End Function

    ''' <summary>
    ''' Doubles single quotes for embedding in a quoted SQL literal, e.g. O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' create a new filename that do not exist on the folder
    ''' </summary>
    ''' <param name="fPath">Folder Path</param>
    ''' <param name="fName">Filename without extension</param>
    ''' <param name="Fext">Extension of the file</param>
    ''' <returns>a new filename that do not exist on the folder</returns>
    Private Shared Function getFilenameinc(ByRef fPath As String, Optional ByRef fName As String = "Temp", Optional ByRef fext As String = "") As String

        ' One trailing backslash is stripped so the folder and name can be joined with exactly one
        ' separator.
        Dim Filepath As String = fPath
        If Right(fPath, 1) = "\" Then Filepath = Left(fPath, Len(fPath) - 1)

        ' If the plain name is free it is returned unchanged; otherwise numbered variants are
        ' tried.
        Dim notExist As Boolean = Not System.IO.File.Exists(Filepath + "\" + fName + fext)

        If notExist Then
            Return fName + fext
        End If
        ' fName is ByRef, so the caller's variable also gets the "_" suffix.
        fName = fName + "_"
        Dim Nfile As Boolean = False

        Dim c As Integer = 1
        Dim p As String
        While Nfile = False
            ' Str adds a leading space for positive numbers, which Right removes: "report" with
            ' ".zip" tries "report_1.zip", then "report_2.zip", returning only the name, never the
            ' full path.
            p = fName & Right(Str(c), Len(Str(c)) - 1) + fext
            If Dir(Filepath + "\" + p) = "" Then
                Return p
            End If
            c += 1
        End While

    End Function

    ''' <summary>
    ''' Carries one transfer's progress as a whole percentage for the shared TransferProgress event.
    ''' </summary>
    Public Class TransferProgressEventArgs
        Inherits EventArgs

        Public ReadOnly Progress As Integer

        Public Sub New(ByVal percent As Integer)
            Progress = percent
        End Sub
    End Class

    ''' <summary>
    ''' Field order and Integer sizes must match the native TIME_OF_DAY_INFO block that
    ''' Marshal.PtrToStructure copies in GetServerTime; reordering fields would misread every value.
    ''' </summary>
    Private Structure TimeOfDayInfo
        Public Elapsed As Integer
        Public Milliseconds As Integer
        Public Hours As Integer
        Public Minutes As Integer
        Public Seconds As Integer
        Public Hundredths As Integer
        ''' <summary>
        ''' Offset from UTC in minutes, subtracted from Minutes in GetServerTime to obtain the
        ''' server's local time.
        ''' </summary>
        Public TimeZone As Integer
        Public TimeInterval As Integer
        Public Day As Integer
        Public Month As Integer
        Public Year As Integer
        Public Weekday As Integer
    End Structure

End Class


End Namespace
