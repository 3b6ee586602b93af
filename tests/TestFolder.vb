Imports System.Data.SQLite
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports NORMENIA

' Windows Forms under Mono keeps one state per process (open forms, settings): the tests run one
' at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The helpers that the tests share: a new empty folder under the system temp folder for one
''' test's files, a project from the template opened behind the licence check, the windows that a
''' job opens, waits.
''' </summary>
Public Module TestFolder
    Public Function NewFolder() As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "normenia-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(path)
        Return path
    End Function

    ''' <summary>The project template that the program ships.</summary>
    Public Function Template() As String
        Return Path.Combine(Path.GetDirectoryName(GetType(Frm_NORMENIA).Assembly.Location), "MapFiles", "Lambert 93")
    End Function

    ''' <summary>A new project folder under folder, made from the template the program ships.</summary>
    Public Function ProjectFromTemplate(folder As String, name As String) As String
        Dim project As String = Path.Combine(folder, name)
        My.Computer.FileSystem.CopyDirectory(Template(), project)
        Return project
    End Function

    ''' <summary>
    ''' A project "Parcelle" from the template in a new PathProjet, as Nouveau projet makes it; with
    ''' lastOpen, also the last opened.
    ''' </summary>
    Public Function NewProject(Optional lastOpen As Boolean = False) As String
        Support.SettingsModule.Settings.PathProjet = NewFolder()
        If lastOpen Then Support.SettingsModule.Settings.LastOpen = "Parcelle"
        Return ProjectFromTemplate(Support.SettingsModule.Settings.PathProjet, "Parcelle")
    End Function

    ''' <summary>
    ''' Opens the project folder the way Frm_NORMENIA.OpenProject does once its licence check has
    ''' passed: the cache of the folder, on the map, wrapped in the project's map; with
    ''' enableControls, the tools enabled.
    ''' </summary>
    Public Sub OpenProjectBehindLicenceCheck(main As Frm_NORMENIA, projectFolder As String, Optional enableControls As Boolean = False)
        main.Map1.MapLayers.Clear()
        main.MobileCache1.StoragePath = projectFolder
        main.MobileCache1.Open()
        main.Map1.MapLayers.Add(main.MobileCache1)
        main._valvobexMobileMap = New ValvobexMobileMap(main.MobileCache1, main.Map1, main, main.Timer1)
        If enableControls Then GetType(Frm_NORMENIA).GetMethod("EnableControls", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, Nothing)
    End Sub

    ''' <summary>Runs a private event handler of the target as its control does.</summary>
    Public Sub CallPrivate(target As Object, method As String)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, New Object() {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Runs the action while a timer closes every window that it opens, such as a message box, and
    ''' returns the titles of the windows it closed. Windows open before are left alone.
    ''' </summary>
    Public Function CloseDialogsDuring(action As Action) As List(Of String)
        Dim closed As New List(Of String)
        Dim before As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If before.Contains(form) Then Continue For
                                           closed.Add(form.Text)
                                           form.Close()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return closed
    End Function

    ''' <summary>
    ''' Runs the action while a timer answers each window that it opens, once, as soon as the window
    ''' is shown and takes input (a window that opens a dialog from its Load waits for it): answer
    ''' acts on the window, which may open others that are answered in turn, then the window is
    ''' closed if it is still shown. Returns, in the order the windows were answered, the message of
    ''' each message box (Mono's message box keeps it in msgbox_text) and the title of each other
    ''' window.
    ''' </summary>
    Public Function AnswerDialogsDuring(action As Action, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim failure As Exception = Nothing
        Dim answered As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        Dim message As FieldInfo = GetType(MessageBox).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm").GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If answered.Contains(form) OrElse Not form.Enabled OrElse Not form.Visible Then Continue For
                                           answered.Add(form)
                                           texts.Add(If(message.DeclaringType.IsInstanceOfType(form), CStr(message.GetValue(form)), form.Text))
                                           ' Answered after the tick, so that the timer answers the windows that the answer opens.
                                           form.BeginInvoke(Sub()
                                                                Try
                                                                    If answer IsNot Nothing Then answer(form)
                                                                Catch ex As Exception
                                                                    failure = If(failure, ex)
                                                                End Try
                                                                If form.Visible Then form.Close()
                                                            End Sub)
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        If failure IsNot Nothing Then Throw New Exception("While a window was answered", failure)
        Return texts
    End Function

    ''' <summary>
    ''' Answers Yes to a message box (Mono's Yes button has no DialogResult of its own) and closes
    ''' any other window.
    ''' </summary>
    Public Sub ClickYes(form As Form)
        Dim yes As Button = form.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.Yes OrElse b.Text = "Yes")
        If yes IsNot Nothing Then yes.PerformClick() Else form.Close()
    End Sub

    ''' <summary>
    ''' Pumps the window messages until the condition holds or the seconds have passed, and returns
    ''' the condition.
    ''' </summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Double = 5) As Boolean
        Dim until As Date = Date.Now.AddSeconds(seconds)
        While Not condition() AndAlso Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function

    ''' <summary>Runs SQL on an SQLite database file, made when missing.</summary>
    Public Sub Execute(database As String, sql As String)
        Using connection As New SQLiteConnection("Data Source=" & database)
            connection.Open()
            Using command As New SQLiteCommand(sql, connection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>A port of this machine that nothing listens on.</summary>
    Public Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    ''' <summary>
    ''' Stops a closed main window's poll of the positions received by IP: its timer goes on ticking
    ''' and would take the positions meant for a window opened after it.
    ''' </summary>
    Public Sub StopReceivePolling(main As NORMENIA.Frm_NORMENIA)
        CType(GetType(NORMENIA.Frm_NORMENIA).GetProperty("_timerTransfertIP", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main), Timer).Stop()
    End Sub
End Module

''' <summary>
''' A GPS receiver on a pseudo-terminal: it sends a fix (GGA) at Longitude, Latitude every 200 ms,
''' and ZYLGPS_COM3 names its device, which the program's port search finds (the serial GPS
''' stand-in reads it as port COM3).
''' </summary>
Public NotInheritable Class NmeaFeed
    Implements IDisposable

    <DllImport("libc", SetLastError:=True)> Private Shared Function posix_openpt(flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function grantpt(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function unlockpt(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function ptsname(fd As Integer) As IntPtr
    End Function
    <DllImport("libc")> Private Shared Function write(fd As Integer, buffer As Byte(), count As UIntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Shared Function close(fd As Integer) As Integer
    End Function

    Private ReadOnly _master As Integer
    Private _running As Boolean = True
    Public Property Longitude As Double
    Public Property Latitude As Double

    Public Sub New(longitude As Double, latitude As Double)
        Me.Longitude = longitude
        Me.Latitude = latitude
        _master = posix_openpt(&H2 Or &H100) ' O_RDWR | O_NOCTTY
        Xunit.Assert.True(_master >= 0 AndAlso grantpt(_master) = 0 AndAlso unlockpt(_master) = 0, "pseudo-terminal")
        Dim device As String = Marshal.PtrToStringAnsi(ptsname(_master))
        Process.Start("stty", "-F " & device & " raw -echo").WaitForExit()
        Environment.SetEnvironmentVariable("ZYLGPS_COM3", device)
        Support.SettingsModule.Settings.port = ""
        Support.SettingsModule.Settings.baudrate = "4800"
        Dim sender As New Threading.Thread(AddressOf Send) With {.IsBackground = True}
        sender.Start()
    End Sub

    Private Sub Send()
        While _running
            Dim lat As Double = Math.Abs(Latitude), lon As Double = Math.Abs(Longitude)
            Dim body As String = String.Format(Globalization.CultureInfo.InvariantCulture,
                "GPGGA,{0:HHmmss}.00,{1:00}{2:00.000000},{3},{4:000}{5:00.000000},{6},1,08,0.9,100.0,M,46.9,M,,",
                Date.UtcNow, Math.Floor(lat), (lat - Math.Floor(lat)) * 60, If(Latitude < 0, "S", "N"),
                Math.Floor(lon), (lon - Math.Floor(lon)) * 60, If(Longitude < 0, "W", "E"))
            Dim sum As Integer = 0
            For Each c As Char In body
                sum = sum Xor AscW(c)
            Next
            Dim bytes As Byte() = Encoding.ASCII.GetBytes("$" & body & "*" & sum.ToString("X2") & vbCrLf)
            write(_master, bytes, New UIntPtr(CUInt(bytes.Length)))
            Threading.Thread.Sleep(200)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _running = False
        Threading.Thread.Sleep(250)
        close(_master)
        Environment.SetEnvironmentVariable("ZYLGPS_COM3", Nothing)
    End Sub
End Class
