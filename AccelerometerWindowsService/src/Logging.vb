' Runs on a timer and stores, per tick, the accelerometer counters gathered since the previous
' tick plus any recent position in two SQLite files. The current file is named after the machine
' and pruned to its newest 120000 rows. The backup file lives in a Backup subfolder, is named by
' creation day and machine, and is zipped and replaced once it passes 30 MB. Start validates
' settings, prepares folders and schemas, then starts the timer. Each tick re-reads the registry,
' takes and resets the counters, and writes to both files. All state is shared, and backup file
' switching is serialized by a lock.
Imports System.Data.SQLite
Imports System.IO
Imports System.IO.Compression
Imports System.Threading

Public Class Logging

    ''' <summary>
    ''' WithEvents ties Elapsed to OnTick. Setting the field to Nothing in Stop detaches that
    ''' handler.
    ''' </summary>
    Private Shared WithEvents _timer As Timers.Timer
    Private Shared _outputFolder As String
    Private Shared ReadOnly Property BackupFolder As String
        Get
            Return Path.Combine(_outputFolder, "Backup")
        End Get
    End Property
    ''' <summary>
    ''' Holds the backup database written by every tick. It stays until its file disappears or
    ''' ZipBackupIfNeeded rotates it.
    ''' </summary>
    Private Shared _backupPath As String
    Private Shared _machine As String

    ''' <summary>
    ''' Timers.Timer raises Elapsed on pool threads, so a slow tick can overlap the next one. This
    ''' lock keeps the backup path, write and rotation from interleaving.
    ''' </summary>
    Private Shared _backupLock As New Object
    ''' <summary>
    ''' Date.MinValue makes the first tick check the backup size immediately.
    ''' </summary>
    Private Shared _lastBackupFileCheck As DateTime = Date.MinValue

    Public Shared Sub Start(interval As Integer, machine As String, outputFolder As String)
        ' Stopping first means a repeated Start never leaves an older timer firing.
        [Stop]()

        _machine = machine
        _outputFolder = outputFolder

        If _outputFolder = "" Then
            Throw New ApplicationException("L'emplacement pour la base n'est pas spécifié.")
        End If

        If Not Directory.Exists(_outputFolder) Then
            Throw New ApplicationException("Impossible de trouver l'emplacement pour le résultat : " & _outputFolder)
        End If

        If Not Directory.Exists(BackupFolder) Then
            Directory.CreateDirectory(BackupFolder)
        End If
        SetBackupPath()

        Try
            ' A failure on the backup file is only logged as information, and startup continues.
            UpgradeDatabaseIfNeeded(_backupPath)
        Catch ex As Exception
            EventLog.LogInfo(String.Format("Backup database upgrade : {0}.", ex.Message))
        End Try

        If _machine = "" Then
            Throw New ApplicationException("Le nom de la machine n'est pas spécifié.")
        End If

        EventLog.LogInfo(String.Format("Current database path : {0}.", GetDatabasePath()))

        Try
            Dim databasePath As String = GetDatabasePath()
            CreateDatabaseIfNeeded(databasePath)
            UpgradeDatabaseIfNeeded(databasePath)
        Catch ex As Exception
            ' The original exception is replaced, so upgrade errors also surface as this "cannot
            ' create" message.
            Throw New ApplicationException("Impossible de créer le fichier : " & GetDatabasePath())
        End Try

        ' Elapsed repeats every interval in milliseconds. With the default of 10000, a row is
        ' written every 10 seconds.
        _timer = New Timers.Timer(interval)
        _timer.Start()
    End Sub

    Public Shared Sub [Stop]()
        If _timer IsNot Nothing Then
            _timer.Stop()
            _timer = Nothing
        End If
    End Sub

    Private Shared Sub OnTick() Handles _timer.Elapsed
        Try
            ' While the accelerometer is stopped, ticks neither read nor reset counters, so
            ' nothing is lost or written.
            If Not Accelerometer.IsStarted Then
                Return
            End If

            ' Read again on every tick, so registry changes to the folder or machine name take
            ' effect without a restart. The keys are closed once read: Mono keeps an open key's
            ' values cached.
            Using software = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE", True), valvobex = software.CreateSubKey("VALVOBEX"), key = valvobex.CreateSubKey("ACCELEROMETER")
                _outputFolder = CType(key.GetValue("databasePath"), String)
                _machine = CType(key.GetValue("machine"), String)
            End Using
            ' Because the counters are reset here, each row holds only the events since the
            ' previous successful read.
            Dim shake As Accelerometer.Shake = Accelerometer.GetAccelerometerShakesAndReset()

            Dim location As Location = Location.CurrentLocation

            Dim databasePath As String = GetDatabasePath()
            ' If the current file was deleted between ticks, it is recreated with the schema
            ' before writing.
            CreateDatabaseIfNeeded(databasePath)

            WriteShakeInDatabase(shake, location, databasePath)

            SyncLock _backupLock
                SetBackupPath() ' necessaire car refaire la sauvegarde de la veille quand une nouvelle a commence.

                WriteShakeInBackupDatabase(shake, location, _backupPath)
                ZipBackupIfNeeded()
            End SyncLock
        Catch ex As Exception
            EventLog.LogError(ex.Message + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    Private Shared Sub SetBackupPath()
        ' An existing *.accelerometer file in Backup is reused, namely the first that GetFiles
        ' returns. A day's file therefore keeps growing past midnight until rotation. A dated file
        ' is created only when none exists.
        If _backupPath Is Nothing OrElse Not File.Exists(_backupPath) Then
            _backupPath = Directory.GetFiles(BackupFolder, "*.accelerometer").FirstOrDefault()
            If _backupPath Is Nothing Then
                _backupPath = GetBackupDatabasePath()
                CreateDatabaseIfNeeded(_backupPath)
            End If
        End If
    End Sub

    Private Shared Sub ZipBackupIfNeeded()
        ' The size is checked at most once per 24 hours since the last check, not on every tick.
        If Date.Now - _lastBackupFileCheck < New TimeSpan(1, 0, 0, 0) Then
            Return
        End If
        _lastBackupFileCheck = Date.Now

        Dim backupFileInfo As New FileInfo(_backupPath)
        ' 30 * 1024 * 1024 = 31457280 bytes.
        If backupFileInfo.Length > 30 * 1024 * 1024 Then
            Dim zipPath = Path.ChangeExtension(_backupPath, ".zip")
            Dim i As Integer = 2
            ' On a name clash the zip gets a numbered suffix: name.zip, then name_2.zip,
            ' name_3.zip, and so on.
            While File.Exists(zipPath)
                zipPath = Path.Combine(Path.GetDirectoryName(_backupPath), Path.GetFileNameWithoutExtension(_backupPath) & "_" & i.ToString() & ".zip")
                i += 1
            End While

            Using zipArchive = ZipFile.Open(zipPath, ZipArchiveMode.Create)
                zipArchive.CreateEntryFromFile(_backupPath, Path.GetFileName(_backupPath))
            End Using
            ' The file is deleted only after the archive is closed, and a new backup named with
            ' the current day takes its place.
            File.Delete(_backupPath)
            _backupPath = GetBackupDatabasePath()
            CreateDatabaseIfNeeded(_backupPath)
        End If
    End Sub

    Private Shared Sub WriteShakeInDatabase(shake As Accelerometer.Shake, location As Location, databasePath As String)
        Dim connectionStringBuilder As New SQLiteConnectionStringBuilder()
        connectionStringBuilder.DataSource = databasePath
        Using sqLiteCon = New SQLiteConnection(connectionStringBuilder.ToString())
            sqLiteCon.Open()
            Using sqLiteTransaction = sqLiteCon.BeginTransaction()
                ExecuteInsertCommand(shake, location, sqLiteTransaction)
                Dim pragma As String = "PRAGMA auto_vacuum=FULL;"
                ' The newest 120000 rows are kept by rowid. At a 10-second interval that is
                ' 1200000 s, about 13.9 days. The pruning runs in the same transaction as the
                ' insert, so both commit together.
                Dim script As String = "DELETE FROM accelerometer WHERE rowid NOT IN (SELECT rowid FROM accelerometer ORDER BY rowid DESC LIMIT 120000);"
                Using sqlCmd = New SQLiteCommand(pragma & script, sqLiteCon, sqLiteTransaction)
                    sqlCmd.ExecuteNonQuery()
                End Using
                sqLiteTransaction.Commit()
            End Using
        End Using
    End Sub

    Private Shared Sub ExecuteInsertCommand(shake As Accelerometer.Shake, location As Location, sqLiteTransaction As SQLiteTransaction)
        Using insertCmd As New SQLiteCommand("INSERT INTO accelerometer (dtime, machine, gps_time, latitude, longitude, SErreur, SNull, S00, S05, S10, S15, S20, S30, S40, S50, S75, S100, shakeX, shakeY, shakeZ) " & _
                                             "VALUES (@dtime,@machine, @gps_time, @latitude, @longitude, @SErreur, @SNull, @S00, @S05, @S10, @S15, @S20, @S30, @S40, @S50, @S75, @S100, @shakeX, @shakeY, @shakeZ);", sqLiteTransaction.Connection, sqLiteTransaction)
            ' The fixed-width local-time text puts year first, so sorting as text gives
            ' chronological order.
            insertCmd.Parameters.AddWithValue("@dtime", DateTime.Now.ToString("yyyy MM dd HH:mm:ss"))
            insertCmd.Parameters.AddWithValue("@machine", _machine)
            Dim gpsTime As String = Nothing
            Dim latitude As Double? = Nothing
            Dim longitude As Double? = Nothing

            ' Position is used only if it was refreshed under 20 seconds ago. A fix from 25
            ' seconds earlier leaves gps_time, latitude and longitude as Nothing. The GPS time can
            ' be missing even when coordinates are present.
            If location IsNot Nothing AndAlso (DateTime.Now - location.WindowsTimeStamp).TotalSeconds < 20 Then
                If location.GPSTimeStamp IsNot Nothing Then
                    gpsTime = location.GPSTimeStamp.Value.ToString("yyyy MM dd HH:mm:ss")
                End If
                latitude = location.Latitude
                longitude = location.Longitude
            End If

            insertCmd.Parameters.AddWithValue("@gps_time", gpsTime)
            insertCmd.Parameters.AddWithValue("@latitude", latitude)
            insertCmd.Parameters.AddWithValue("@longitude", longitude)

            insertCmd.Parameters.AddWithValue("@SErreur", shake.SErreur)
            insertCmd.Parameters.AddWithValue("@SNull", shake.SNull)
            insertCmd.Parameters.AddWithValue("@S00", shake.S00)
            insertCmd.Parameters.AddWithValue("@S05", shake.S05)
            insertCmd.Parameters.AddWithValue("@S10", shake.S10)
            insertCmd.Parameters.AddWithValue("@S15", shake.S15)
            insertCmd.Parameters.AddWithValue("@S20", shake.S20)
            insertCmd.Parameters.AddWithValue("@S30", shake.S30)
            insertCmd.Parameters.AddWithValue("@S40", shake.S40)
            insertCmd.Parameters.AddWithValue("@S50", shake.S50)
            insertCmd.Parameters.AddWithValue("@S75", shake.S75)
            insertCmd.Parameters.AddWithValue("@S100", shake.S100)
            insertCmd.Parameters.AddWithValue("@shakeX", shake.ShakeX)
            insertCmd.Parameters.AddWithValue("@shakeY", shake.ShakeY)
            insertCmd.Parameters.AddWithValue("@shakeZ", shake.ShakeZ)

            insertCmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' The backup is never pruned. Its growth is bounded only by the 30 MB rotation.
    ''' </summary>
    Private Shared Sub WriteShakeInBackupDatabase(shake As Accelerometer.Shake, location As Location, databasePath As String)
        Dim connectionStringBuilder As New SQLiteConnectionStringBuilder()
        connectionStringBuilder.DataSource = databasePath
        Using sqLiteCon = New SQLiteConnection(connectionStringBuilder.ToString())
            sqLiteCon.Open()
            Using sqLiteTransaction = sqLiteCon.BeginTransaction()
                ExecuteInsertCommand(shake, location, sqLiteTransaction)
                sqLiteTransaction.Commit()
            End Using
        End Using
    End Sub

    Private Shared Function GetDatabasePath() As String
        ' When the registry machine name changes, the next tick writes to a different file in the
        ' output folder.
        Return Path.Combine(_outputFolder, _machine & ".accelerometer")
    End Function

    Private Shared Function GetBackupDatabasePath() As String
        Dim [date] As DateTime = DateTime.Now
        ' For machine "M1" the name is eight date digits, "_M1", then ".accelerometer".
        Dim templateBackupName As String = [date].ToString("yyyyMMdd") & "_" & _machine
        Dim dbExtension As String = ".accelerometer"
        Dim templateBackup As String = templateBackupName & dbExtension
        Dim fullName As String = Path.Combine(BackupFolder, templateBackup)
        Return fullName
    End Function

    Private Shared Sub CreateDatabaseIfNeeded(databasePath As String)
        ' An existing file is assumed to be usable, and only new files get the schema. Older
        ' schemas are handled by UpgradeDatabaseIfNeeded.
        If File.Exists(databasePath) Then Return

        SQLiteConnection.CreateFile(databasePath)
        EventLog.LogInfo(String.Format("Création de la base de données : {0}.", databasePath))

        Dim connectionStringBuilder As New SQLiteConnectionStringBuilder()
        connectionStringBuilder.DataSource = databasePath
        Using sqLiteCon = New SQLiteConnection(connectionStringBuilder.ToString())
            sqLiteCon.Open()
            Using createCmd = New SQLiteCommand("CREATE TABLE IF NOT EXISTS accelerometer (dtime TEXT, machine TEXT, gps_time TEXT, latitude DOUBLE, longitude DOUBLE, SErreur INTEGER, SNull INTEGER, S00 INTEGER, S05 INTEGER, S10 INTEGER, S15 INTEGER, S20 INTEGER, S30 INTEGER, S40 INTEGER, S50 INTEGER, S75 INTEGER, S100 INTEGER, shakeX DOUBLE, shakeY DOUBLE, shakeZ DOUBLE);", sqLiteCon)
                createCmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Shared Sub UpgradeDatabaseIfNeeded(databasePath As String)
        Dim connectionStringBuilder As New SQLiteConnectionStringBuilder()
        connectionStringBuilder.DataSource = databasePath
        Using sqLiteCon = New SQLiteConnection(connectionStringBuilder.ToString())
            sqLiteCon.Open()
            Dim dt As New DataTable()
            Using cmd As New SQLiteCommand("SELECT * FROM sqlite_master WHERE type='table';", sqLiteCon)
                Using da As New SQLiteDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
            ' A file without the accelerometer table is left untouched.
            If Not (From dataRow As DataRow In dt.Rows.OfType(Of DataRow)() Select n = dataRow("name").ToString()).Contains("accelerometer") Then Return
            Dim dtTableInfo As New DataTable()
            Using cmd As New SQLiteCommand("PRAGMA table_info(""accelerometer"");", sqLiteCon)
                Using da As New SQLiteDataAdapter(cmd)
                    da.Fill(dtTableInfo)
                End Using
            End Using
            Dim columnNames As List(Of String) = (From dataRow As DataRow In dtTableInfo.Rows.OfType(Of DataRow)() Select n = dataRow("name").ToString()).ToList()
            ' Columns are added in two groups. "latitude" stands for all three location columns,
            ' and "shakeX" stands for all three axes, so a partly upgraded table is not detected.
            If Not columnNames.Contains("latitude") Then
                Using createCmd = New SQLiteCommand("ALTER TABLE accelerometer ADD COLUMN latitude DOUBLE;" & _
                                                    "ALTER TABLE accelerometer ADD COLUMN longitude DOUBLE;" & _
                                                    "ALTER TABLE accelerometer ADD COLUMN gps_time TEXT;", sqLiteCon)
                    createCmd.ExecuteNonQuery()
                End Using
            End If
            If Not columnNames.Contains("shakeX") Then
                Using createCmd = New SQLiteCommand("ALTER TABLE accelerometer ADD COLUMN shakeX DOUBLE;" & _
                                                    "ALTER TABLE accelerometer ADD COLUMN shakeY DOUBLE;" & _
                                                    "ALTER TABLE accelerometer ADD COLUMN shakeZ DOUBLE;", sqLiteCon)
                    createCmd.ExecuteNonQuery()
                End Using
            End If
        End Using
    End Sub

End Class
