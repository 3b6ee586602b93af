' Manages weekly SQLite archive files and a status-report batch built from the current database,
' with every file name, SQL fragment and column name taken from ResourceStrings and the folders,
' machine id and feature switches taken from My.Settings. GetArchivePaths picks the archive file
' for the current archive week, creating an empty SQLite file when it is absent, and the path of
' the week before. ZipOldArchives moves the oldest archive files into a zip in a subfolder until
' two remain. BuildAndSendStatusReport first adds any missing columns through the Ensure helpers
' and then runs one combined SQL batch against dbPath. In archive mode it can follow that with an
' accelerometer import, guarded by TableExists.
#Region "Imports"
Imports VALVOBEX
Imports VALVOBEX.Config
Imports VALVOBEX.NMEA
Imports System.IO
Imports System.Data
Imports System.Text

Imports System.Data.SQLite
Imports System.Math

Imports C1.Win.C1FlexGrid

Imports System.Configuration ' Pour la gestion du fichier de config App.Config

Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries

Imports Microsoft.Win32

Imports System.Net.Sockets
Imports System.Threading.Thread

Imports System.Management


Imports NORMENIA.GeoLib

Imports wclCommon
Imports wclCommunication

Imports System.ServiceProcess
Imports System.IO.Ports


Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.SpatialReferences
Imports Support
#End Region

Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

#Region "Instanciate Mobile Architecture"

#End Region

    ''' <summary>
    ''' Outputs are written only on success; if anything throws, the message box is shown and any
    ''' ByRef argument not yet assigned keeps the value the caller passed in. Both branches build
    ''' the name the same way: formatted date, separator, machine id, separator, machine serial,
    ''' extension.
    ''' </summary>
    Private Sub GetArchivePaths(ByRef isNewArchive As Boolean, ByRef archivePath As String, ByRef previousArchivePath As String)
        Dim fileName As String = ""
        Try
            Dim archiveDate, previousDate As DateTime
            Dim machineSerial As String = SystemHelper.GetMachineSerial()
            Dim today As DateTime = Now
            ' DayOfWeek runs from Sunday = 0 to Saturday = 6, and the archive weekday is
            ' JourneArchivage + 1. This test asks whether that weekday has already come this week,
            ' today included.
            If Not (today.DayOfWeek < My.Settings.JourneArchivage + 1) Then
                today = Now
                ' Steps back to this week's archive day, keeping the current time of day. Example:
                ' JourneArchivage = 0 gives Monday (1); on a Wednesday (3) it subtracts 3 - 1 = 2
                ' days and lands on Monday.
                archiveDate = today.AddDays(-(Now.DayOfWeek - (My.Settings.JourneArchivage + 1)))
                fileName = archiveDate.ToString(ResourceStrings.GetString(38377)) & ResourceStrings.GetString(33592) & My.Settings.IdMAchine & ResourceStrings.GetString(33592) & machineSerial
                Dim fullPath As String = Path.Combine(My.Settings.ArchDir, fileName & ResourceStrings.GetString(38398))
                fileName = fullPath
                ' CreateFile leaves an empty database. isNewArchive lets the caller tell a file
                ' created here from one that already existed.
                If Not File.Exists(fileName) Then
                    SQLiteConnection.CreateFile(fileName)
                    isNewArchive = True
                Else
                    isNewArchive = False
                End If
                archivePath = fileName
                ' The previous week's path is only computed here; it is neither checked for
                ' existence nor created.
                previousDate = archiveDate.AddDays(-7)
                previousArchivePath = Path.Combine(My.Settings.ArchDir, previousDate.ToString(ResourceStrings.GetString(38377)) & ResourceStrings.GetString(33592) & My.Settings.IdMAchine & ResourceStrings.GetString(33592) & machineSerial & ResourceStrings.GetString(38398))
            Else
                today = Now
                ' The archive day is still ahead this week, so the method goes back to last week's
                ' one. Example: JourneArchivage = 0 on a Sunday (0) subtracts 0 - 1 + 7 = 6 days,
                ' reaching the previous Monday.
                archiveDate = today.AddDays(-(Now.DayOfWeek - (My.Settings.JourneArchivage + 1) + 7))
                fileName = archiveDate.ToString(ResourceStrings.GetString(38377)) & ResourceStrings.GetString(33592) & My.Settings.IdMAchine & ResourceStrings.GetString(33592) & machineSerial
                Dim fullPath As String = Path.Combine(My.Settings.ArchDir, fileName & ResourceStrings.GetString(38398))
                fileName = fullPath
                If Not File.Exists(fileName) Then
                    SQLiteConnection.CreateFile(fileName)
                    isNewArchive = True
                Else
                    isNewArchive = False
                End If
                archivePath = fileName
                previousDate = archiveDate.AddDays(-7)
                previousArchivePath = Path.Combine(My.Settings.ArchDir, previousDate.ToString(ResourceStrings.GetString(38377)) & ResourceStrings.GetString(33592) & My.Settings.IdMAchine & ResourceStrings.GetString(33592) & machineSerial & ResourceStrings.GetString(38398))
            End If
        Catch ex As Exception
            MsgBox(ResourceStrings.GetString(68608) & ex.Message, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
        End Try
    End Sub

    ''' <summary>
    ''' Works only on files matching the resource pattern in ArchDir and never reduces their count
    ''' below two. The zip is created lazily, only when the first file is actually added.
    ''' </summary>
    Private Sub ZipOldArchives()
        Dim fileInfo As FileInfo
        Dim referenceDate As DateTime = Now
        Dim archiveFiles As String()
        Dim minFileCount As Integer = 2
        Dim zipCreated As Boolean = False
        archiveFiles = Directory.GetFiles(My.Settings.ArchDir, ResourceStrings.GetString(38242))
        Dim fileCount As Integer = archiveFiles.Length
        Dim machineSerial As String = SystemHelper.GetMachineSerial()
        Dim zipName As String
        Dim existingZip As String
        Dim existingZips As String()
        Dim zipDir As String
        zipName = Now.ToString(ResourceStrings.GetString(38377)) & My.Settings.IdMAchine & ResourceStrings.GetString(33592) & machineSerial & ResourceStrings.GetString(68643)
        existingZip = ""
        ' If a zip already sits in ArchDir, its creation time becomes the cutoff. Only archive
        ' files last written before that moment are moved.
        existingZips = Directory.GetFiles(My.Settings.ArchDir, ResourceStrings.GetString(68652))
        If existingZips.Length > 0 Then
            existingZip = existingZips(0)
            fileInfo = New FileInfo(existingZip)
            referenceDate = fileInfo.CreationTime
        End If
        ' Example: a zip created 40 days ago gives Days = 40 > 30, so the cutoff resets to now and
        ' every file is eligible. A zip created 10 days ago keeps the 10-day-old cutoff.
        If Now.Subtract(referenceDate).Days > 30 Then referenceDate = Now
        zipDir = Path.Combine(My.Settings.ArchDir, ResourceStrings.GetString(58820))
        If Not Directory.Exists(zipDir) Then Directory.CreateDirectory(zipDir)
        If fileCount > minFileCount Then
            Dim zip As New C1.C1Zip.C1ZipFile()
            zipName = Path.Combine(zipDir, zipName)
            ' Each pass prefixes the index to the current name, so the prefixes pile up. Example:
            ' if "X" exists, the next name is "0X"; if that exists too, it becomes "10X".
            If File.Exists(zipName) Then
                Dim index As Integer = 0
                While File.Exists(zipName)
                    zipName = Path.Combine(zipDir, index.ToString() & Path.GetFileName(zipName))
                    index += 1
                End While
            End If
            If fileCount > 2 Then
                Dim filesTable As New DataTable()
                filesTable.Columns.Add(ResourceStrings.GetString(68673), GetType(String))
                filesTable.Columns.Add(ResourceStrings.GetString(68682), GetType(String))
                filesTable.AcceptChanges()
                Dim row As DataRow
                For Each archiveFile As String In archiveFiles
                    fileInfo = New FileInfo(archiveFile)
                    row = filesTable.NewRow()
                    row(ResourceStrings.GetString(68673)) = archiveFile
                    ' Last write times are stored as text in a resource-defined format. The sort
                    ' at the Select call therefore orders by that text, not by a DateTime value.
                    row(ResourceStrings.GetString(68682)) = fileInfo.LastWriteTime.ToString(ResourceStrings.GetString(21968))
                    filesTable.Rows.Add(row)
                Next
                filesTable.AcceptChanges()
                Dim sortedRows As DataRow() = filesTable.Select("", ResourceStrings.GetString(68697))
                For Each sortedRow As DataRow In sortedRows
                    ' Errors are swallowed file by file. A file that cannot be added or deleted
                    ' stays in place and does not lower the count, and the loop carries on with
                    ' the next one.
                    Try
                        If existingZip <> "" Then
                            fileInfo = New FileInfo(CStr(sortedRow(ResourceStrings.GetString(68673))))
                            If DateTime.Compare(referenceDate, fileInfo.LastWriteTime) > 0 Then
                                If Not zipCreated Then
                                    zip.Create(zipName)
                                    zipCreated = True
                                End If
                                CallByName(zip.Entries, ResourceStrings.GetString(68720), CallType.Method, sortedRow(ResourceStrings.GetString(68673)))
                                File.Delete(CStr(sortedRow(ResourceStrings.GetString(68673))))
                                fileCount -= 1
                            End If
                        Else
                            If Not zipCreated Then
                                zip.Create(zipName)
                                zipCreated = True
                            End If
                            CallByName(zip.Entries, ResourceStrings.GetString(68720), CallType.Method, sortedRow(ResourceStrings.GetString(68673)))
                            File.Delete(CStr(sortedRow(ResourceStrings.GetString(68673))))
                            fileCount -= 1
                        End If
                    Catch ex As Exception
                    End Try
                    ' The count drops only after a file has been added, so the zip exists by the
                    ' time this runs. Setting it to Nothing keeps the close after the loop from
                    ' running a second time.
                    If Not (fileCount > 2) Then
                        zip.Close()
                        zip = Nothing
                        Exit For
                    End If
                Next
                ' Covers the case where the loop ended with more than two files still left but
                ' some were zipped.
                If zipCreated AndAlso zip IsNot Nothing Then zip.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the main batch fails, after a message box has been shown. Failures in the
    ''' accelerometer step are ignored and still return True.
    ''' </summary>
    Private Function BuildAndSendStatusReport(ByVal attachDbPath As String, ByVal dbPath As String, ByVal unusedName As String, ByVal tableName As String, ByVal fromArchive As Boolean, ByVal unusedFlag As Boolean, ByVal accelerometerDbPath As String) As Boolean
        Dim result As Boolean
        ' This value is read before the Try block, so an exception raised here reaches the caller
        ' instead of the message box.
        Dim factoryCode As Integer = MobileCache1.SpatialReference.FactoryCode
        Try
            ' Keeps the part of tableName before the first resource separator. If the separator is
            ' missing, IndexOf returns -1, Substring throws, and the method returns False.
            tableName = tableName.Substring(0, tableName.IndexOf(ResourceStrings.GetString(14608)))
            Dim lastValue As String
            Dim sql As String = ""
            sql = sql & ResourceStrings.GetString(14641) & attachDbPath & ResourceStrings.GetString(14676)
            sql &= ResourceStrings.GetString(68727)
            ' Archive mode takes its last id from GetArchiveLastIdPrefix. Live mode first adds any
            ' missing columns to dbPath and then reads the last id with GetLastId; both feed the
            ' same import query.
            If fromArchive Then
                sql &= BuildSensorQuery(False)
                lastValue = GetArchiveLastIdPrefix(dbPath, True)
                sql &= BuildImportQuery(ResourceStrings.GetString(38413) & tableName & ResourceStrings.GetString(14608), False, lastValue, dbPath, fromArchive)
            Else
                If My.Settings.UseBluetoothSensor Then
                    EnsureBluetoothColumn(dbPath)
                End If
                EnsureDeviceColumn(dbPath)
                EnsureAccelerometerColumns(dbPath)
                EnsureTableColumn(dbPath)
                lastValue = GetLastId(dbPath, True)
                sql &= BuildImportQuery(ResourceStrings.GetString(38413) & tableName & ResourceStrings.GetString(14608), False, lastValue, dbPath, fromArchive)
            End If
            Dim machineSerial As String = SystemHelper.GetMachineSerial()
            sql = sql & ResourceStrings.GetString(68766) & factoryCode.ToString() & ResourceStrings.GetString(68938) & machineSerial & ResourceStrings.GetString(68973)
            sql &= ResourceStrings.GetString(69046)
            sql &= ResourceStrings.GetString(69228)
            ' The FTP settings are joined in a fixed order with a resource separator: host, port,
            ' user, password, directory, client.
            Dim ftpInfo As String = String.Join(ResourceStrings.GetString(22007), New String() {My.Settings.ftpHost, My.Settings.ftpPort.ToString(), My.Settings.ftpUser, My.Settings.ftpPassword, My.Settings.ftpDirectory, My.Settings.FTPInfo_Client})
            sql = sql & ResourceStrings.GetString(69345) & ftpInfo & ResourceStrings.GetString(69511)
            Dim version As String = My.Settings.NORMENIA_Version.Replace(ResourceStrings.GetString(11418), "")
            sql = sql & ResourceStrings.GetString(69518) & version & ResourceStrings.GetString(69511)
            sql &= ResourceStrings.GetString(16994)
            ' The attach statement, the imports, the spatial reference, the serial, the FTP string
            ' and the version all run together in this one command against dbPath.
            ExecuteSqliteCommand(dbPath, sql)
            If fromArchive Then
                Try
                    ' Runs only when the file exists, the accelerometer setting is on, and
                    ' TableExists finds its table. The import reuses lastValue from the main
                    ' batch.
                    If File.Exists(accelerometerDbPath) Then
                        If My.Settings.UseAccelerometer Then
                            If TableExists(accelerometerDbPath) Then
                                sql = ResourceStrings.GetString(14641) & accelerometerDbPath & ResourceStrings.GetString(14676)
                                sql &= ResourceStrings.GetString(16219)
                                sql &= ResourceStrings.GetString(69724)
                                sql = sql & ResourceStrings.GetString(69940) & lastValue & ResourceStrings.GetString(70184)
                                sql &= ResourceStrings.GetString(16994)
                                ExecuteSqliteCommand(dbPath, sql)
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
            result = True
        Catch ex As Exception
            MsgBox(ex.Message & ResourceStrings.GetString(16069), MsgBoxStyle.Critical, "")
            result = False
        Finally
            ' Runs on both the success and the failure path.
            GC.Collect()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' The name of the table checked for comes from a resource string, not from a parameter. Any
    ''' error, including one while opening the database, yields False, and the connection is
    ''' disposed either way.
    ''' </summary>
    Private Function TableExists(ByVal dbPath As String) As Boolean
        Dim result As Boolean
        Dim tableNames As New ArrayList()
        Dim schema As DataTable
        Dim connectionString As String
        Dim connection As SQLiteConnection = Nothing
        Try
            connectionString = ResourceStrings.GetString(14581) & dbPath
            connection = New SQLiteConnection()
            connection.ConnectionString = connectionString
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            schema = connection.GetSchema(ResourceStrings.GetString(17549))
            For Each schemaRow As DataRow In schema.Rows
                ' Names are lowercased before IndexOf, which then compares them exactly.
                tableNames.Add(schemaRow(ResourceStrings.GetString(17562)).ToString().ToLower())
            Next
            result = tableNames.IndexOf(ResourceStrings.GetString(70189)) > -1
        Catch ex As Exception
            result = False
        Finally
            If connection IsNot Nothing Then connection.Dispose()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' The column is detected from the column set of the query result. The ALTER is issued only
    ''' when the column is missing, so repeated calls change nothing.
    ''' </summary>
    Private Sub EnsureBluetoothColumn(ByVal dbPath As String)
        Dim table As DataTable = QueryDataTable(ResourceStrings.GetString(70216), dbPath)
        If table.Columns.IndexOf(ResourceStrings.GetString(53726)) < 0 Then ExecuteSqliteCommand(dbPath, ResourceStrings.GetString(70327))
    End Sub

    Private Sub EnsureDeviceColumn(ByVal dbPath As String)
        Dim table As DataTable = QueryDataTable(ResourceStrings.GetString(70216), dbPath)
        If table.Columns.IndexOf(ResourceStrings.GetString(70412)) < 0 Then ExecuteSqliteCommand(dbPath, ResourceStrings.GetString(70433))
    End Sub

    ''' <summary>
    ''' Both columns are checked against the same snapshot taken before either ALTER runs, and each
    ''' one is added on its own.
    ''' </summary>
    Private Sub EnsureAccelerometerColumns(ByVal dbPath As String)
        Dim table As DataTable = QueryDataTable(ResourceStrings.GetString(70216), dbPath)
        If table.Columns.IndexOf(ResourceStrings.GetString(70532)) < 0 Then ExecuteSqliteCommand(dbPath, ResourceStrings.GetString(70547))
        If table.Columns.IndexOf(ResourceStrings.GetString(70640)) < 0 Then ExecuteSqliteCommand(dbPath, ResourceStrings.GetString(70655))
    End Sub

    ''' <summary>
    ''' Uses the library's column check rather than reading a query result, with the last two
    ''' arguments passed as empty strings.
    ''' </summary>
    Private Sub EnsureTableColumn(ByVal dbPath As String)
        If Not VALVOBEX.SQLiteEditor.ColumnExistsInTable(dbPath, ResourceStrings.GetString(18455), ResourceStrings.GetString(70748), "", "") Then ExecuteSqliteCommand(dbPath, ResourceStrings.GetString(70767))
    End Sub

    ''' <summary>
    ''' Runs the same check as EnsureBluetoothColumn but only reports the result, without changing
    ''' the schema.
    ''' </summary>
    Private Function HasBluetoothColumn(ByVal dbPath As String) As Boolean
        Dim table As DataTable = QueryDataTable(ResourceStrings.GetString(70216), dbPath)
        If table.Columns.IndexOf(ResourceStrings.GetString(53726)) < 0 Then
            Return False
        Else
            Return True
        End If
    End Function
End Class
End Namespace
