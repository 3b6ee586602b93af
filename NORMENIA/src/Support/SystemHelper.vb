Imports System.Management

Namespace Support
Module SystemHelper

    Public DefaultSpatialRef As ESRI.ArcGIS.Mobile.SpatialReferences.SpatialReference
    Public ReadyFlag As Boolean
    ''' <summary>
    ''' The ByRef Long receives the pointer-sized old value. A 32-bit process writes only 4 bytes of
    ''' it.
    ''' </summary>
    Public Declare Function Wow64DisableWow64FsRedirection _
  Lib "kernel32" Alias "Wow64DisableWow64FsRedirection" _
  (ByRef oldValue As Long) As Boolean

    Public Declare Function Wow64EnableWow64FsRedirection _
      Lib "kernel32" Alias "Wow64EnableWow64FsRedirection" _
      (ByRef oldValue As Long) As Boolean

    Private Declare Function Wow64RevertWow64FsRedirection _
      Lib "kernel32" Alias "Wow64RevertWow64FsRedirection" _
      (ByVal oldValue As IntPtr) As Boolean

    ''' <summary>
    ''' Turns back on the redirection that Wow64DisableWow64FsRedirection turned off, from the
    ''' value it wrote; a 32-bit process reads only its low four bytes.
    ''' </summary>
    Public Sub RevertFsRedirection(ByVal oldValue As Long)
        If IntPtr.Size = 4 Then
            ' BitConverter is little-endian here, so ToInt32 at offset 0 takes the low four bytes.
            ' New IntPtr(Long) would throw OverflowException in a 32-bit process if the value were
            ' outside the Int32 range.
            Wow64RevertWow64FsRedirection(New IntPtr(BitConverter.ToInt32(BitConverter.GetBytes(oldValue), 0)))
        Else
            Wow64RevertWow64FsRedirection(New IntPtr(oldValue))
        End If
    End Sub

    Declare Function GetSystemFirmwareTable Lib "kernel32.dll" Alias "GetSystemFirmwareTable" _
   (ByVal firmwareTableProviderSignature As Integer, _
   ByVal firmwareTableId As Integer, _
   ByVal firmwareTableBuffer As IntPtr, _
   ByVal bufferSize As Integer) As Integer

    Public LaunchPending As Boolean = False
    Public IsDirty As Boolean = False

    Public CachedValue As String = ""
    Public HasCheckedSerial As Boolean = False
    Public RetryCount As Integer = 0
    ''' <summary>
    ''' Read once when the module initializes. RestartProcess starts this path.
    ''' </summary>
    Dim ProcessPath As String = ResourceStrings.GetString(30999)
    Public Verified As Boolean = False


    Public ConfigFileName As String = ResourceStrings.GetString(101409)

    ''' <summary>
    ''' Redirection is turned off so that a 32-bit process on 64-bit Windows resolves ProcessPath
    ''' against the real system folders, and it is turned back on after the launch. If disabling
    ''' fails, the launch is done without it. Returns False when Process.Start returns Nothing.
    ''' </summary>
    Public Function RestartProcess() As Boolean

        Dim prev As Long
        If Wow64DisableWow64FsRedirection(prev) Then
            Dim p As Process = Process.Start(ProcessPath)


            Dim status As Boolean = Wow64EnableWow64FsRedirection(prev)
            Return p IsNot Nothing
        End If
        Dim p1 As Process = Process.Start(ProcessPath)
        Return p1 IsNot Nothing

    End Function

    ''' <summary>
    ''' Returns the shared settings file under CommonApplicationData. The first time, it creates
    ''' that file by copying the template from the executable's folder. Later calls keep the
    ''' existing file, so changes to it persist. If the template is missing, CopyFile throws.
    ''' </summary>
    Function GetSharedSettingsPath() As String

        Dim _appDataPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)

        _appDataPath = System.IO.Path.Combine(_appDataPath, ResourceStrings.GetString(13773))
        Dim _dbPath As String = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)
        Dim _dbName As String = System.IO.Path.Combine(_dbPath, ResourceStrings.GetString(101259))

        If Not System.IO.File.Exists(_appDataPath) Then

            My.Computer.FileSystem.CopyFile(_dbName, _appDataPath)

        End If
        Return _appDataPath
    End Function

    ''' <summary>
    ''' Only builds the path. It neither checks that the folder exists nor creates it.
    ''' </summary>
    Friend Function GetDataFolderPath() As String
        Dim _appDataPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
        _appDataPath = System.IO.Path.Combine(_appDataPath, ResourceStrings.GetString(101300))
        Return _appDataPath
    End Function

    Public CachedSerialNumber As String = ""
    ''' <summary>
    ''' Looks for the serial in three places, in this order: the memory cache, the file next to the
    ''' executable, then WMI. If WMI fails, the fallback resource string is cached for this run only
    ''' and not saved, so the next launch queries WMI again.
    ''' </summary>
    Function GetMachineSerial() As String
        If CachedSerialNumber <> "" Then Return CachedSerialNumber

        Dim storedSerial As String = ReadStoredSerial()
        If storedSerial IsNot Nothing Then
            CachedSerialNumber = storedSerial
            Return storedSerial
        End If

        Dim serialNumber As String = ""
        Try

            Dim query As New SelectQuery(ResourceStrings.GetString(101339))
            Dim Searcher As New ManagementObjectSearcher(query)
            ' When WMI returns several objects, the last one wins. When it returns none, "" is
            ' saved. Later calls then read "" back from the file, which is not Nothing, so they
            ' return "" without querying WMI again.
            For Each WmiObj As ManagementObject In Searcher.Get()
                serialNumber = WmiObj(ResourceStrings.GetString(81647)).ToString
            Next

            SaveSerial(serialNumber)
            CachedSerialNumber = serialNumber

            Return serialNumber

        Catch ex As Exception

            CachedSerialNumber = ResourceStrings.GetString(101360)
            Return CachedSerialNumber

        End Try

    End Function

    Private Function ReadStoredSerial() As String
        Try
            Dim serialFilePath As String = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, ResourceStrings.GetString(101379))
            ' Verifica se il file esiste
            If System.IO.File.Exists(serialFilePath) Then

                ' Legge il contenuto del file (serial number)
                Return System.IO.File.ReadAllText(serialFilePath)

            Else
                ' Se il file non esiste, restituisci null
                Return Nothing
            End If
        Catch ex As Exception
            ' In caso di errore restituisci null
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A failed write is ignored, so the serial is looked up through WMI again on every launch.
    ''' </summary>
    Private Sub SaveSerial(ByVal serialNumber As String)
        Try
            Dim serialFilePath As String = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, ResourceStrings.GetString(101379))
            ' Scrive il serial number nel file
            System.IO.File.WriteAllText(serialFilePath, serialNumber)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns only a file name, not a path. Because baseName is ByRef, the caller's variable gets
    ''' the suffix appended once the plain name is already taken.
    ''' </summary>
    Function BuildUniqueFileName(ByRef folderPath As String,
                                 Optional ByRef baseName As String = "Temp",
                                 Optional ByRef extension As String = "") As String
        Dim found As Boolean, counter As Integer, candidate As String
        found = False
        counter = 1

        Dim folder As String = folderPath
        If Right(folderPath, 1) = ResourceStrings.GetString(19239) Then folder = Left(folderPath, Len(folderPath) - 1)

        If System.IO.File.Exists(folder & ResourceStrings.GetString(19239) & baseName & extension) = False Then Return baseName & extension

        baseName = baseName & ResourceStrings.GetString(33592)
        Do While found = False
            ' Str(3) gives " 3" with a leading space for the sign. Right(..., Len - 1) removes it,
            ' giving "3", so the candidates are the base, the suffix, then 1, 2, 3, and so on.
            candidate = baseName & Right(Str(counter), Len(Str(counter)) - 1) & extension
            ' Dir returns "" when no matching file exists, and that first free candidate is
            ' returned.
            If Dir(folder & ResourceStrings.GetString(19239) & candidate, FileAttribute.Normal) = "" Then Return candidate
            counter = counter + 1
        Loop

        Return ""

    End Function

    Public Sub ApplyCultureSetting()
        ' GetSetting reads the user's VB registry settings. The last argument is the default, so a
        ' missing entry equals the first comparison value and selects the invariant culture.
        Dim cultureSetting As String = GetSetting(ResourceStrings.GetString(30539), ResourceStrings.GetString(11605), ResourceStrings.GetString(30552), ResourceStrings.GetString(11627))

        If cultureSetting = ResourceStrings.GetString(11627) Then
            ' CreateSpecificCulture("") returns the invariant culture.
            System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.CreateSpecificCulture("")
            System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("")
        Else
            ' Any other stored value leaves the thread cultures as they are.
            If cultureSetting = ResourceStrings.GetString(30565) Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.CreateSpecificCulture(ResourceStrings.GetString(101398))
                System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture(ResourceStrings.GetString(101398))
            End If
        End If

    End Sub


    ''' <summary>
    ''' False on the old systems (Windows 9x, Windows CE) on which the automatic archiving and the
    ''' proximity alerts don't run; the callers switch those features off silently there.
    ''' </summary>
    Public Function IsSupported() As Boolean
        Select Case Environment.OSVersion.Platform
            Case PlatformID.Win32S, PlatformID.Win32Windows, PlatformID.WinCE
                Return False
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Returns True without any prompt when the password option is off. Otherwise it shows the form
    ''' modally and reads its result before disposing it.
    ''' </summary>
    Friend Function RequirePasswordDialog() As Boolean

        If SettingsModule.Settings.UseSettingPassWord Then
            Dim passwordAccepted As Boolean = False

            Dim passwordForm = New NORMENIA.FrmPasssWord()
            passwordForm.ShowDialog()
            passwordAccepted = passwordForm._passwordAccepted
            passwordForm.Dispose()
            GC.Collect()

            Return passwordAccepted
        End If
        Return True

    End Function

End Module
End Namespace
