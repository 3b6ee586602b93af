Imports System.Data.SQLite
Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports Microsoft.Win32
Imports Xunit
Imports AccelerometerManager
Imports Service = AccelerometerWindowsService

''' <summary>
''' The accelerometer service (AccelerometerWindowsService) and its manager (AccelerometerManager). Both use the key
''' HKLM\SOFTWARE\VALVOBEX\ACCELEROMETER; under Mono the registry is kept in files, and writing
''' LocalMachine needs root.
''' </summary>
Public Class AccelerometerTests

    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static

    Private Const Schema As String = "CREATE TABLE accelerometer (dtime TEXT, machine TEXT, gps_time TEXT, latitude DOUBLE, longitude DOUBLE, SErreur INTEGER, SNull INTEGER, S00 INTEGER, S05 INTEGER, S10 INTEGER, S15 INTEGER, S20 INTEGER, S30 INTEGER, S40 INTEGER, S50 INTEGER, S75 INTEGER, S100 INTEGER, shakeX DOUBLE, shakeY DOUBLE, shakeZ DOUBLE);"

    <Fact>
    Public Sub EachTickWritesOneRowToTheMachineDatabase()
        Dim folder As String = NewFolder()
        Dim database As String = Path.Combine(folder, "M1.accelerometer")
        StartLogging(folder, "M1")
        Try
            Assert.True(File.Exists(database))
            Assert.Empty(ReadRows(database).Rows)

            Tick()
            Dim rows As DataTable = ReadRows(database)
            Assert.Single(rows.Rows)
            Assert.Equal("M1", rows.Rows(0)("machine"))
            ' No accelerometer and no GPS here: nothing counted, no position.
            Assert.Equal(0L, rows.Rows(0)("S00"))
            Assert.Equal(DBNull.Value, rows.Rows(0)("latitude"))

            Tick()
            Assert.Equal(2, ReadRows(database).Rows.Count)
        Finally
            StopLogging()
        End Try
    End Sub

    <Fact>
    Public Sub EachRowReachesTheDailyBackupWhichIsZippedPast30MiB()
        Dim folder As String = NewFolder()
        Dim database As String = Path.Combine(folder, "M2.accelerometer")
        Dim backupFolder As String = Path.Combine(folder, "Backup")
        ' A backup left from an earlier day, already past 30 MiB.
        Directory.CreateDirectory(backupFolder)
        Dim oldBackup As String = Path.Combine(backupFolder, "20000101_M2.accelerometer")
        Execute(oldBackup, Schema & "CREATE TABLE padding (b BLOB); INSERT INTO padding VALUES (zeroblob(31 * 1024 * 1024));")

        StartLogging(folder, "M2")
        Try
            Tick()
            ' The row went into the old backup, which was then zipped and deleted.
            Dim rows As DataTable = ReadRows(database)
            Assert.Single(rows.Rows)
            Assert.False(File.Exists(oldBackup))
            Dim unzipped As String = Path.Combine(NewFolder(), "unzipped.accelerometer")
            Using archive As ZipArchive = ZipFile.OpenRead(Path.Combine(backupFolder, "20000101_M2.zip"))
                Assert.Equal("20000101_M2.accelerometer", Assert.Single(archive.Entries).FullName)
                archive.Entries(0).ExtractToFile(unzipped)
            End Using
            AssertSameRow(rows.Rows(0), Assert.Single(ReadRows(unzipped).Rows))

            ' The next row goes to a new backup named with today's date.
            Tick()
            rows = ReadRows(database)
            Assert.Equal(2, rows.Rows.Count)
            Dim backup As String = Assert.Single(Directory.GetFiles(backupFolder, "*.accelerometer"))
            Assert.Equal(Date.Now.ToString("yyyyMMdd") & "_M2.accelerometer", Path.GetFileName(backup))
            AssertSameRow(rows.Rows(1), Assert.Single(ReadRows(backup).Rows))
        Finally
            StopLogging()
        End Try
    End Sub

    <Fact>
    Public Sub ServiceReadsAMachineNameChangedBetweenTwoTicks()
        Dim folder As String = NewFolder()
        Using key As RegistryKey = ServiceKey()
            key.SetValue("databasePath", folder)
            key.SetValue("machine", "VE1")
            ' The longest interval AccelerometerManager offers: the timer doesn't fire during the test.
            key.SetValue("interval", 10000000)
        End Using
        ' The service runs in a domain of its own, as in its own process: Mono's registry cache
        ' there is not this one's.
        Dim service As AppDomain = AppDomain.CreateDomain("service", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            service.DoCallBack(AddressOf StartServiceAndTick)
            Using key As RegistryKey = ServiceKey()
                key.SetValue("machine", "VE2")
            End Using
            service.DoCallBack(AddressOf Tick)
            service.DoCallBack(AddressOf StopService)
        Finally
            AppDomain.Unload(service)
        End Try
        Assert.Equal({"VE1"}, ReadRows(Path.Combine(folder, "VE1.accelerometer")).Rows.Cast(Of DataRow)().Select(Function(row) CStr(row("machine"))))
        Assert.Equal({"VE2"}, ReadRows(Path.Combine(folder, "VE2.accelerometer")).Rows.Cast(Of DataRow)().Select(Function(row) CStr(row("machine"))))
    End Sub

    <Fact>
    Public Sub ServiceStartFailsWhenItsDatabaseFolderIsMissing()
        Using key As RegistryKey = ServiceKey()
            key.SetValue("databasePath", Path.Combine(NewFolder(), "absent"))
            key.SetValue("machine", "VE3")
        End Using
        Dim service As AppDomain = AppDomain.CreateDomain("service", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            Assert.ThrowsAny(Of Exception)(Sub() service.DoCallBack(AddressOf StartService))
        Finally
            AppDomain.Unload(service)
        End Try
    End Sub

    Private Shared Sub StartService()
        GetType(Service.AccelerometerService).GetMethod("OnStart", Flags).Invoke(New Service.AccelerometerService(), {New String() {}})
    End Sub

    Private Shared Sub StartServiceAndTick()
        GetType(Service.AccelerometerService).GetMethod("OnStart", Flags).Invoke(New Service.AccelerometerService(), {New String() {}})
        Tick()
    End Sub

    Private Shared Sub StopService()
        GetType(Service.AccelerometerService).GetMethod("OnStop", Flags).Invoke(New Service.AccelerometerService(), Nothing)
    End Sub

    <Fact>
    Public Sub ManagerSavesItsSettingsAndItsDataViewReadsTheNewestFile()
        Dim folder As String = NewFolder()
        Dim older As String = Path.Combine(folder, "older.accelerometer")
        Execute(older, Schema & "INSERT INTO accelerometer (machine) VALUES ('older');")
        File.SetLastWriteTime(older, Date.Now.AddDays(-1))
        Execute(Path.Combine(folder, "newer.accelerometer"), Schema & "INSERT INTO accelerometer (machine) VALUES ('newer'); INSERT INTO accelerometer (machine) VALUES ('newer');")

        Dim manager As New Form1()
        Dim reloaded As New Form1()
        Try
            manager.Show()
            Member(Of TextBox)(manager, "txtDatabase").Text = folder
            Member(Of NumericUpDown)(manager, "NumericUpDown1").Value = 2500
            Member(Of TextBox)(manager, "txtMachineName").Text = "M3"
            Dim dialogs As List(Of String) = CloseDialogsDuring(Sub() CallPrivate(manager, "btnSave_Click"))
            Assert.NotEmpty(dialogs)

            Using key As RegistryKey = ServiceKey()
                Assert.Equal(folder, key.GetValue("databasePath"))
                Assert.Equal(2500, key.GetValue("interval"))
                Assert.Equal(RegistryValueKind.DWord, key.GetValueKind("interval"))
                Assert.Equal("M3", key.GetValue("machine"))
            End Using

            ' A new window reads them back when it loads.
            reloaded.Show()
            Assert.Equal(folder, Member(Of TextBox)(reloaded, "txtDatabase").Text)
            Assert.Equal(2500D, Member(Of NumericUpDown)(reloaded, "NumericUpDown1").Value)
            Assert.Equal("M3", Member(Of TextBox)(reloaded, "txtMachineName").Text)

            ' The data view opens the file written last.
            Dim before As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
            CallPrivate(reloaded, "btnShowData_Click")
            Dim view As Form = Assert.Single(Application.OpenForms.Cast(Of Form)().Except(before))
            Try
                Dim grid As DataGridView = view.Controls.OfType(Of DataGridView)().Single()
                Dim table As DataTable = Assert.IsType(Of DataTable)(grid.DataSource)
                Assert.Equal({"newer", "newer"}, table.Rows.Cast(Of DataRow)().Select(Function(row) CStr(row("machine"))))
                ' The grid itself shows every column and both rows, sized to their cells.
                Application.DoEvents()
                Assert.Equal(20, grid.Columns.Count)
                Assert.Equal({"newer", "newer"}, grid.Rows.Cast(Of DataGridViewRow)().Where(Function(row) Not row.IsNewRow).Select(Function(row) CStr(row.Cells("machine").Value)))
            Finally
                view.Dispose()
            End Try
        Finally
            manager.Dispose()
            reloaded.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ManagerLoadsBeforeTheServiceHasWrittenToTheEventLog()
        ' A log folder where no Application log exists yet.
        Dim logType As String = Environment.GetEnvironmentVariable("MONO_EVENTLOG_TYPE")
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & NewFolder())
        Dim errors As New List(Of Exception)
        Dim onError As Threading.ThreadExceptionEventHandler = Sub(sender, e) errors.Add(e.Exception)
        AddHandler Application.ThreadException, onError
        Dim manager As New Form1()
        Try
            manager.Show()
            Assert.Empty(errors)
            Assert.Empty(Member(Of ListBox)(manager, "ListBox1").Items)
        Finally
            manager.Dispose()
            RemoveHandler Application.ThreadException, onError
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", logType)
        End Try
    End Sub

    Private Shared Function ServiceKey() As RegistryKey
        Return Registry.LocalMachine.OpenSubKey("SOFTWARE", True).CreateSubKey("VALVOBEX").CreateSubKey("ACCELEROMETER")
    End Function

    ''' <summary>
    ''' Starts the service's logging as OnStart does, with a timer that does not fire during a
    ''' test: the test runs each tick itself. The shared backup path and the daily zip check are
    ''' cleared first, as in a new service process.
    ''' </summary>
    Private Shared Sub StartLogging(folder As String, machine As String)
        Using key As RegistryKey = ServiceKey()
            key.SetValue("databasePath", folder)
            key.SetValue("machine", machine)
        End Using
        GetType(Service.Logging).GetField("_backupPath", Flags).SetValue(Nothing, Nothing)
        GetType(Service.Logging).GetField("_lastBackupFileCheck", Flags).SetValue(Nothing, Date.MinValue)
        Service.Accelerometer.Start()
        Service.Location.Start()
        Service.Logging.Start(Integer.MaxValue, machine, folder)
    End Sub

    Private Shared Sub StopLogging()
        Service.Accelerometer.Stop()
        Service.Location.Stop()
        Service.Logging.Stop()
    End Sub

    ''' <summary>
    ''' One tick of the service's timer (its Elapsed handler).
    ''' </summary>
    Private Shared Sub Tick()
        GetType(Service.Logging).GetMethod("OnTick", Flags).Invoke(Nothing, Nothing)
    End Sub

    Private Shared Function Member(Of T)(form As Form, name As String) As T
        Return DirectCast(form.GetType().GetProperty(name, Flags).GetValue(form), T)
    End Function

    ''' <summary>
    ''' Same row in both files; dtime is taken for each file in turn, so it may differ by a second.
    ''' </summary>
    Private Shared Sub AssertSameRow(expected As DataRow, actual As DataRow)
        Assert.Equal(expected.ItemArray.Skip(1), actual.ItemArray.Skip(1))
        Dim format As String = "yyyy MM dd HH:mm:ss"
        Dim difference As TimeSpan = Date.ParseExact(CStr(actual("dtime")), format, Nothing) - Date.ParseExact(CStr(expected("dtime")), format, Nothing)
        Assert.InRange(difference.TotalSeconds, 0, 1)
    End Sub

    Private Shared Function ReadRows(database As String) As DataTable
        Dim table As New DataTable
        Using connection As New SQLiteConnection("Data Source=" & database)
            connection.Open()
            Using adapter As New SQLiteDataAdapter("SELECT * FROM accelerometer", connection)
                adapter.Fill(table)
            End Using
        End Using
        Return table
    End Function
End Class
