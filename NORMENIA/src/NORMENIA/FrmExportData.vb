' Lets the user pick a destination folder and copy field data off the device. Data goes out either
' as archived .clon SQLite files, optionally with header data and a waypoint clone built from the
' project database, or as GPX files made from the open mobile cache's layers. The export button
' drives the work: it moves backed-up .clon files, copies extra text files, checks the chosen
' date, then branches on the selected radio button. The destination folder lives in
' lblFileName.Text and is saved to the shared settings on export, on folder choice and on closing.
' Bluetooth and Wi-Fi transfer objects report through events into the same progress bar and
' labels.
Imports System.Data.SQLite
Imports C1.Win.C1Input
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports System.IO
Imports Support

Namespace NORMENIA
Public Class FrmExportData
    ''' <summary>
    ''' Event source for Bluetooth sending; its three handlers near the end of the class update
    ''' Label1, PBar1 and LabTransfert and report the final result.
    ''' </summary>
    Private WithEvents _sendFilesBluetooth As New SendFilesBluetooth()
    ''' <summary>
    ''' Mobile cache of the open project, set once by the constructor. Load reads its storage path,
    ''' the waypoint export reads its spatial reference code, and the GPX export walks its feature
    ''' sources.
    ''' </summary>
    Private la_carte_MobileCache As ESRI.ArcGIS.Mobile.FeatureCaching.MobileCache

    ''' <summary>
    ''' Tells the Wi-Fi send and receive routines whether the ad hoc network is already up; while it
    ''' is False they start AdHocTransfer, and the Wi-Fi finish handler sets it back to False after
    ''' stopping the network.
    ''' </summary>
    Dim wifiOK As Boolean
    ''' <summary>
    ''' The cache is required because Load dereferences it at once; a null argument is rejected
    ''' after the designer controls are built, so the form is never shown without a map.
    ''' </summary>
    Public Sub New(ByVal mobileCache As ESRI.ArcGIS.Mobile.FeatureCaching.MobileCache)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If mobileCache Is Nothing Then
            Throw New ArgumentNullException("mobileCache")
        End If
        ' passe l'objet local à la classe
        la_carte_MobileCache = mobileCache
    End Sub

    ''' <summary>
    ''' Keeps the folder only if it still exists on disk, so a stale or typed-in path never
    ''' overwrites the stored setting.
    ''' </summary>
    Private Sub FrmExportData_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Directory.Exists(lblFileName.Text) Then
            SettingsModule.Settings.dataExportFolder = lblFileName.Text
            SettingsModule.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' The start date defaults to 15 days before now: opened on the 20th of a month, it shows the
    ''' 5th. It is replaced by the date in lastexp.txt when that file exists in the cache storage
    ''' folder and its first line parses.
    ''' </summary>
    Private Sub FrmExportData_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Dim MaintenantDate As Date
        MaintenantDate = Now
        MaintenantDate = MaintenantDate.AddDays(-15)
        DateStart.Value = MaintenantDate

        ' vérifie si un fichier lastexp.txt existe dans le répertoire du projet ouvert
        Dim fich As String
        fich = la_carte_MobileCache.StoragePath
        fich = Path.Combine(fich, "lastexp.txt")

        If File.Exists(fich) Then
            Dim LaDateStart As String
            Using sr As StreamReader = New StreamReader(fich)
                LaDateStart = sr.ReadLine()
                sr.Close()
            End Using
            ' The line is parsed with the same dd/MM/yy pattern and current-culture separator that
            ' WriteStartDate writes. An unparsable line
            ' is swallowed and the 15-day default stays.
            Try
                If LaDateStart <> "" Then
                    DateStart.Value = Date.ParseExact(LaDateStart, "dd/MM/yy", System.Globalization.CultureInfo.CurrentCulture)
                End If
            Catch ex As Exception

            End Try
        End If

        ' Restores the last export mode; any stored value other than GPX or ARCHIVE, including
        ' empty, falls through to the archive default set just below.
        If SettingsModule.Settings.dataExportType = "GPX" Then
            radGPX.Checked = True
        Else
            If SettingsModule.Settings.dataExportType = "ARCHIVE" Then
                RadFromArchive.Checked = True
            End If
        End If
        If radGPX.Checked = False AndAlso RadFromArchive.Checked = False Then
            RadFromArchive.Checked = True
        End If
        ' A remembered folder that no longer exists is blanked, so the export checks fail early
        ' instead of writing to a missing path; the dialog still starts from the stored setting.
        lblFileName.Text = SettingsModule.Settings.dataExportFolder
        If Directory.Exists(lblFileName.Text) = False Then
            lblFileName.Text = ""
        End If
        FolderBrowserDialog1.SelectedPath = SettingsModule.Settings.dataExportFolder
        ChkHData.Checked = SettingsModule.Settings.ExpHeadData
    End Sub

    ''' <summary>
    ''' Runs the whole export in order: move backed-up .clon files, optionally copy DirectVL.txt and
    ''' accelerometer text files, check the date, then take either the archive path or the GPX path.
    ''' The button is disabled and the wait cursor shown until the Finally block restores both. This
    ''' happens after the early Exit Sub returns too, and after errors, which are shown in a message
    ''' box.
    ''' </summary>
    Private Sub btnExport_Click(sender As System.Object, e As System.EventArgs) Handles btnExport.Click

        Cursor.Current = Cursors.WaitCursor
        btnExport.Enabled = False
        Try
            ' Nothing is written unless the destination exists; this check runs before the backup
            ' move, so .clon files are not deleted from the archive without a place to copy them.
            If Directory.Exists(lblFileName.Text) = False Then
                If SettingsModule.Settings.UseFrench = True Then
                    Dim x = MsgBox("Le répertoire de sauvegarde des données => " + lblFileName.Text + " <= semble inexistant", vbCritical, "GPS Navigator")
                Else
                    MsgBox("Path to put data => " + lblFileName.Text + " <= seems to be unknown", vbCritical, "GPS Navigator")
                End If
                Exit Sub
            End If

            ' Runs before ExportArchivedData, so .clon files it manages to delete from the archive
            ' folder are no longer there to be copied a second time.
            Dim tOp As Boolean = ExportBackupData

            If SettingsModule.Settings.SeeButVL = True Then
                Dim fichDirectVL As String = SettingsModule.Settings.ArchDir
                fichDirectVL = Path.Combine(fichDirectVL, "DirectVL.txt")
                If File.Exists(fichDirectVL) = True Then
                    Try
                        ' Overwrite is on, so an older copy in the destination is replaced; any
                        ' other copy error is swallowed.
                        File.Copy(fichDirectVL, Path.Combine(lblFileName.Text, SettingsModule.Settings.IdMAchine & "_DirectVL.txt"), True)
                    Catch ex As Exception

                    End Try

                End If
            End If

            ' Sensor files from the DataSen subfolder keep their names in the destination and
            ' overwrite older copies; a copy error here is not caught locally and ends the export
            ' through the outer handler.
            If SettingsModule.Settings.UseAccelerometer = True Then
                Dim DSen As String = System.IO.Path.Combine(SettingsModule.Settings.ArchDir, "DataSen")
                If Directory.Exists(DSen) Then
                    Dim fich As String() = Directory.GetFiles(DSen, "*.txt")

                    For Each fichier As String In fich
                        File.Copy(fichier, System.IO.Path.Combine(lblFileName.Text, System.IO.Path.GetFileName(fichier)), True)

                    Next
                End If
            End If
            ' si on a demandé un export de données

            Dim DateCollect As Date
            DateCollect = DateStart.Value

            ' Comparing the short date strings compares calendar days in the current culture, so
            ' any start date of today, whatever its time of day, asks for confirmation.
            If DateCollect.Date.ToShortDateString = Now.Date.ToShortDateString Then
                If MsgBox("The day you choose is today, collect positions for this day generates a high number of files open.  Keep actual operation ?", vbYesNo, SettingsModule.Settings.NORMENIA_Version) = vbNo Then
                    Exit Sub
                End If
            End If

            ' A start date after today stops the export, for example one read from lastexp.txt
            ' with swapped day and month; no further files are written.
            If DateCollect.Date > Now.Date Then
                Dim x = MsgBox("Export date sets in the future, format is probably wrong !", vbInformation, SettingsModule.Settings.NORMENIA_Version)
                Exit Sub
            End If

            ' Archive mode first optionally clones the waypoints into a dated .clon file in the
            ' destination. It then saves the choices, copies the archive and clears dated .clon
            ' files from the archive folder.
            If RadFromArchive.Checked Then
                If ChkWaypoint.Checked = True Then
                    Try
                        ' Builds yyyyMMdd_IdMAchine.clon in the destination from the project
                        ' database named by LastOpen; failures are ignored so the archive copy
                        ' still runs.
                        Dim x = exportFromMapFeature(SettingsModule.Settings.LastOpen, "", "ClonedPoint", "WaypointFromArchive")
                    Catch ex As Exception

                    End Try

                End If

                ' ajouter import des données archivées sur la période choisie
                SettingsModule.Settings.dataExportType = "ARCHIVE"
                SettingsModule.Settings.dataExportFolder = lblFileName.Text
                SettingsModule.Settings.ExpHeadData = ChkHData.Checked
                SettingsModule.Settings.Save()
                Dim x2 = ExportArchivedData()
                ' Only .clon files whose names contain an underscore are removed from the archive
                ' folder, and a file that cannot be deleted is left in place without a message.
                If ChkWaypoint.Checked = True Then
                    Dim d() As String
                    d = Directory.GetFiles(SettingsModule.Settings.ArchDir, "*.clon")
                    For Each fichier As String In d
                        If fichier.Contains("_") Then
                            Try
                                File.Delete(fichier)
                            Catch ex As Exception

                            End Try

                        End If
                    Next
                End If
            Else
                ' mettre ici le traitement d'export en GPX
                If radGPX.Checked = True Then
                    ' In GPX mode at least one of waypoints or tracks is exported; with neither
                    ' ticked, tracks are selected.
                    If Not ChkWaypoint.Checked And Not ChkTrack.Checked Then
                        ChkTrack.Checked = True
                    End If
                End If
                ExportGPXFile()

                ' Records today's date, not the chosen start date, in the project's lastexp.txt.
                Dim z = WriteStartDate()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbCritical)
            Exit Sub
        Finally
            btnExport.Enabled = True
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Moves each .clon file from the archive folder to the destination. An existing copy there is
    ''' deleted first because File.Copy is called without overwrite, then the source is deleted. A
    ''' failed delete leaves the source to be copied again on a later export. Nothing happens when
    ''' either folder is missing.
    ''' </summary>
    Private Function ExportBackupData() As Boolean
        ' copies backuped files into user folder
        If Directory.Exists(SettingsModule.Settings.ArchDir) = True AndAlso Directory.Exists(lblFileName.Text) = True Then
            Dim DossierDestination As String
            Dim fichiers() As String
            DossierDestination = lblFileName.Text
            fichiers = Directory.GetFiles(SettingsModule.Settings.ArchDir, "*.clon")
            For Each fich As String In fichiers
                If File.Exists(Path.Combine(DossierDestination, Path.GetFileName(fich))) = True Then
                    File.Delete(Path.Combine(DossierDestination, Path.GetFileName(fich)))
                End If
                File.Copy(fich, Path.Combine(DossierDestination, Path.GetFileName(fich)))
                Try
                    File.Delete(fich)
                Catch ex As Exception

                End Try

            Next
        End If
    End Function
    ''' <summary>
    ''' Creates a fresh SQLite file in the destination, named after today's date and the machine id.
    ''' It builds one script that attaches the project database resolved under PathProjet, creates
    ''' WaypointFromArchive, fills it from ClonedPoint and stamps its SRID column with the cache's
    ''' spatial reference code. The output path is generated here whatever fileName holds. Returns
    ''' False when the folder is missing or an exception escapes, True otherwise.
    ''' </summary>
    Private Function exportFromMapFeature(ByVal filePath As String, ByVal fileName As String, ByVal sourceFeature As String, ByVal destinationFeature As String) As Boolean
        ' export cleared or archived points in waypoint format in empty mapfeature table using KnownText format

        Dim projInMapFeature As Integer = la_carte_MobileCache.SpatialReference.FactoryCode
        Try
            If Directory.Exists(lblFileName.Text) = False Then

                If SettingsModule.Settings.UseFrench = True Then
                    MsgBox("Le répertoire de sauvegarde des données => " + lblFileName.Text + " <= semble inexistant", vbInformation, SettingsModule.Settings.NORMENIA_Version)

                Else
                    Dim b = MsgBox("Path to store data  => " + lblFileName.Text + " <= seems to be unknown", vbInformation, SettingsModule.Settings.NORMENIA_Version)
                End If
                Return False
            End If
            Dim newDate As DateTime = Now
            fileName = newDate.ToString("yyyyMMdd") & "_" & SettingsModule.Settings.IdMAchine
            Dim nomBD As String = Path.Combine(lblFileName.Text, fileName & ".clon")
            fileName = nomBD
            filePath = Path.Combine(SettingsModule.Settings.PathProjet, filePath) & "\"
            ' A file from an earlier export on the same day is removed, so CreateFile starts from
            ' an empty database.
            If System.IO.File.Exists(nomBD) Then
                System.IO.File.Delete(nomBD)
            End If
            SQLiteConnection.CreateFile(fileName)

            Dim commandText As String = ""
            ' Single quotes in the path are doubled so the path stays one SQL string literal; the
            ' statements added below are sent together as one script on one connection in
            ' RunSQLRequestNoResult.
            commandText &= "attach database '" & filePath.Replace("'", "''") & "' as 'main';"
            commandText &= BuildCreateTable()
            commandText &= BuildSelectFeatureTable("[" & destinationFeature & "]")
            ' For a cache whose factory code is 4326 this appends "update WaypointFromArchive set
            ' [SRID] = 4326;" followed by the detach statement on the next line.
            commandText = commandText & "update WaypointFromArchive set [SRID] = " & projInMapFeature.ToString() & ";" & vbCrLf & "detach database main;"

            Dim result As Boolean = RunSQLRequestNoResult(fileName, commandText)
            Return True


        Catch ex As Exception
            Return False
        Finally
            GC.Collect()

        End Try


    End Function

    ''' <summary>
    ''' Opens a connection to the given file, runs the whole request with ExecuteNonQuery and closes
    ''' it; the Using blocks dispose the command and connection even on error. Any failure is shown
    ''' to the user and reported as False, so callers need not catch.
    ''' </summary>
    Private Function RunSQLRequestNoResult(ByVal databasePath As String, ByVal sqlRequest As String) As Boolean

        ' Run a SQLite request (CREATE, INSERT) on selected database. No returned value

        Try

            Dim myConnectionString As String = "Data Source=" + databasePath
            Using conn As New SQLiteConnection()
                conn.ConnectionString = myConnectionString
                Using command As New SQLiteCommand(sqlRequest)
                    command.Connection = conn
                    If conn.State = ConnectionState.Closed Then
                        conn.Open()
                    End If
                    command.ExecuteNonQuery()
                    command.Connection.Close()
                End Using
            End Using
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, SettingsModule.Settings.NORMENIA_Version)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Returns one INSERT statement that copies every column of ClonedPoint into the given
    ''' bracketed table; it relies on the table from BuildCreateTable having the same columns in the
    ''' same order.
    ''' </summary>
    Private Function BuildSelectFeatureTable(ByVal destinationTable As String) As String

        ' Build SQL request to extract from project database a feature class

        Dim commandText As String = "insert into " & destinationTable & " select * from main.ClonedPoint;"
        commandText = commandText & vbCrLf
        Return commandText

    End Function
    Private Function BuildCreateTable() As String

        ' Build a SQL request to create the table receiving the exported points
        Dim commandText As String = ""
        ' The WHERE 0 clause selects no rows, so the new table gets ClonedPoint's columns but
        ' stays empty until the insert fills it.
        commandText = "Create table WaypointFromArchive as select * from main.ClonedPoint where 0;"
        commandText = commandText & vbCrLf
        Return commandText
    End Function

    ''' <summary>
    ''' Copies every .clon file from the archive folder, then everything in the HData subfolder when
    ''' header data is ticked. Files of the same name in the destination are overwritten, and PBar1
    ''' moves one step per file. A missing folder returns False after a message, errors are shown
    ''' and return False, and the bar is hidden again in every case.
    ''' </summary>
    Private Function ExportArchivedData() As Boolean
        ' copies archived files (and header data if asked) into user folder
        PBar1.Visible = True
        PBar1.Value = 0
        Try
            If Directory.Exists(lblFileName.Text) = False Then
                If SettingsModule.Settings.UseFrench = True Then
                    Dim a = MsgBox("Le répertoire de destination est introuvable", vbInformation, SettingsModule.Settings.NORMENIA_Version)
                Else
                    Dim b = MsgBox("Path to store data seems to be unknown", vbInformation, SettingsModule.Settings.NORMENIA_Version)
                End If
                Return False
            End If
            If Directory.Exists(SettingsModule.Settings.ArchDir) = False Then
                If SettingsModule.Settings.UseFrench = True Then
                    Dim a = MsgBox("Le répertoire d'archive est introuvable", vbInformation, SettingsModule.Settings.NORMENIA_Version)
                Else
                    Dim b = MsgBox("Path to store data seems to be unknown", vbInformation, SettingsModule.Settings.NORMENIA_Version)
                End If
                Return False
            End If

            Dim fichiers() As String = Directory.GetFiles(SettingsModule.Settings.ArchDir, "*.clon")
            ' The maximum equals the file count, and the guard below keeps Value in range;
            ' DoEvents lets the bar repaint during the copy loop.
            PBar1.Maximum = fichiers.Length
            For Each fich As String In fichiers
                File.Copy(fich, Path.Combine(lblFileName.Text, Path.GetFileName(fich)), True)
                If PBar1.Value < PBar1.Maximum Then
                    PBar1.Value += 1
                    Application.DoEvents()
                End If
            Next

            If ChkHData.Checked Then
                If Directory.Exists(Path.Combine(SettingsModule.Settings.ArchDir, "HData")) Then
                    fichiers = Directory.GetFiles(Path.Combine(SettingsModule.Settings.ArchDir, "HData"), "*.*")
                    PBar1.Maximum = fichiers.Length
                    ' The bar is rescaled for the second batch and restarts from zero.
                    PBar1.Value = 0
                    For Each fich As String In fichiers
                        File.Copy(fich, Path.Combine(lblFileName.Text, Path.GetFileName(fich)), True)
                        If PBar1.Value < PBar1.Maximum Then
                            PBar1.Value += 1
                            Application.DoEvents()
                        End If
                    Next
                End If
            End If

            If SettingsModule.Settings.UseFrench = True Then
                Dim a = MsgBox("Export des données terminé", vbInformation, SettingsModule.Settings.NORMENIA_Version)
            Else
                Dim b = MsgBox("Tranfer done", vbInformation, SettingsModule.Settings.NORMENIA_Version)
            End If
            Return True
        Catch ex As Exception
            Dim x = MsgBox(ex.Message)
            Return False
        Finally
            PBar1.Visible = False
        End Try
    End Function


    ''' <summary>
    ''' Replaces lastexp.txt in the project folder, PathProjet combined with LastOpen, with one line
    ''' holding the current date as dd/MM/yy. Any failure is ignored, and the result is always True.
    ''' </summary>
    Private Function WriteStartDate() As Boolean
        Try
            Dim fich As String = SettingsModule.Settings.LastOpen
            fich = Path.Combine(SettingsModule.Settings.PathProjet, fich)
            fich = Path.Combine(fich, "lastexp.txt")
            If File.Exists(fich) = True Then
                File.Delete(fich)
            End If
            Using sw = File.CreateText(fich)
                sw.WriteLine(DateAndTime.Now.ToString("dd/MM/yy"))
                sw.Close()
            End Using
        Catch ex As Exception

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Prepares the destination, exports the cache's layers as GPX for the chosen start date, then
    ''' saves the mode and folder. A missing destination is created. If one of the handled layers
    ''' already has a Name_Pond.shp file there, the user is asked once whether to continue, and each
    ''' such file is deleted before the export.
    ''' </summary>
    Private Sub ExportGPXFile()
        ' Export GPS data file in a GPX file according to selected date
        ' check if files exist in the destination folder

        If Directory.Exists(lblFileName.Text) = False Then
            Try
                Dim di As System.IO.DirectoryInfo = System.IO.Directory.CreateDirectory(lblFileName.Text)
            Catch ex As Exception
                MsgBox(LocalizedStrings.repertoireSortieIntrouvable, vbInformation)
                Exit Sub
            End Try
        End If
        Dim b As Boolean = True

        ' Only WayPoint, ClonedPoint, CMBVERS, LaVoie and CVG20 are checked, compared in upper
        ' case so the case of a layer name does not matter; Continue For skips every other source.
        For Each l As FeatureSource In la_carte_MobileCache.FeatureSources
            Dim lyName = l.Name.ToUpper
            Select Case lyName
                Case "WayPoint".ToUpper
                Case "ClonedPoint".ToUpper
                Case "CMBVERS".ToUpper
                Case "LaVoie".ToUpper
                Case "CVG20".ToUpper
                Case Else
                    Continue For
            End Select
            Dim filePond As String = ""
            filePond = Path.Combine(lblFileName.Text, l.Name & "_" & "Pond.shp")
            If File.Exists(filePond) = True Then
                ' The flag b makes the overwrite question appear for the first conflicting layer
                ' only; answering No leaves every file untouched and returns.
                If b = True Then
                    Dim RepX = MsgBox(LocalizedStrings.repertoireContientDejaCouches, vbYesNo)
                    If RepX = vbNo Then
                        Exit Sub

                    End If
                    b = False
                End If
                Dim listOldFiles As New List(Of String)

                listOldFiles.Add(Path.Combine(lblFileName.Text, l.Name & "_" & "Pond.shp"))
                For Each oldFile In listOldFiles
                    Try
                        File.Delete(oldFile)
                    Catch ex As Exception
                        ' A file that cannot be removed stops the export before any layer is
                        ' written.
                        Dim msgText As String = String.Format(LocalizedStrings.impossibleRemplacerFichier, oldFile)
                        Dim a = MsgBox(msgText, vbCritical)
                        Exit Sub
                    End Try
                Next
            End If
        Next


        'Exports the GPS data in GPX format
        Dim dataExportType = MobileExporter.ExportType.GPX ' force GPX export format in any case
        Dim exporter = New MobileExporter(la_carte_MobileCache, dataExportType)
        Try
            Dim exportDate As Date
            exportDate = DateStart.Value
            ' The dd/MM/yy pattern's slashes become the current culture's date separator. The text
            ' goes to the exporter together with the waypoint and track choices and PBar1 for
            ' progress.
            Dim FileName As String = exportDate.ToString("dd/MM/yy")

            exporter.ExportLayersToFolder(lblFileName.Text, ChkWaypoint.Checked, ChkTrack.Checked, FileName, PBar1)
            Dim TransferOk = MsgBox(LocalizedStrings.operationTerminee, vbInformation)
        Catch ex As Exception
            Dim x = MsgBox(LocalizedStrings.erreurExportation & vbCrLf & ex.Message, vbCritical)
        End Try
        ' Mode and folder are saved even when the export raised an error, since the catch above
        ' only reports it.
        If radGPX.Checked = True Then
            SettingsModule.Settings.dataExportType = "GPX"
        Else
            If RadFromArchive.Checked = True Then
                SettingsModule.Settings.dataExportType = "ARCHIVE"

            End If
        End If

        SettingsModule.Settings.dataExportFolder = lblFileName.Text
        SettingsModule.Settings.Save()
    End Sub

    ''' <summary>
    ''' Starts the dialog at the current folder when it exists; a cancelled dialog or a selected
    ''' path that does not exist leaves the label and settings unchanged.
    ''' </summary>
    Private Sub btnSelectFile_Click(sender As System.Object, e As System.EventArgs) Handles btnSelectFile.Click
        If Directory.Exists(lblFileName.Text) Then
            FolderBrowserDialog1.ShowNewFolderButton = True
            FolderBrowserDialog1.SelectedPath = (lblFileName.Text)
        End If

        Dim openfile As DialogResult = FolderBrowserDialog1.ShowDialog()

        If (openfile = Windows.Forms.DialogResult.Cancel) Then
            Exit Sub

        End If
        If Directory.Exists(FolderBrowserDialog1.SelectedPath) Then
            lblFileName.Text = FolderBrowserDialog1.SelectedPath
            SettingsModule.Settings.dataExportFolder = FolderBrowserDialog1.SelectedPath
            SettingsModule.Settings.Save()
        End If

    End Sub

    ''' <summary>
    ''' Settings are saved here, and FormClosing then stores the folder again if it exists.
    ''' </summary>
    Private Sub btnQuitter_Click(sender As System.Object, e As System.EventArgs) Handles btnQuitter.Click
        SettingsModule.Settings.Save()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Track, waypoint and start date controls are enabled only while GPX is selected.
    ''' </summary>
    Private Sub radGPX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radGPX.CheckedChanged
        ChkTrack.Enabled = radGPX.Checked

        ChkWaypoint.Enabled = radGPX.Checked
        DateStart.Enabled = radGPX.Checked
    End Sub

    Private Sub DateStart_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Private Sub DateStart_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs)
        MsgBox("clavier", vbOKOnly)
    End Sub

    ''' <summary>
    ''' When OnDeviceFound fires, its text goes to Label1 and the progress bar switches to
    ''' continuous style at zero, ready for progress events.
    ''' </summary>
    Private Sub _sendFilesBluetooth_OnDeviceFound(ByVal callPart As String) Handles _sendFilesBluetooth.OnDeviceFound
        Label1.Text = callPart
        PBar1.Style = ProgressBarStyle.Continuous
        PBar1.Value = 0
    End Sub

    Private Sub _sendFilesBluetooth_OnTransferProgress(ByVal progressBarValue As Integer, ByVal currentFileDescription As String) Handles _sendFilesBluetooth.OnTransferProgress
        PBar1.Value = progressBarValue
        LabTransfert.Text = currentFileDescription
    End Sub
    ''' <summary>
    ''' Shows one message for each handled result; any other result value displays nothing.
    ''' </summary>
    Private Sub _sendFilesBluetooth_OnFinish(ByVal transferResult As SendFilesBluetooth.TransferResult) Handles _sendFilesBluetooth.OnFinish
        Select Case transferResult
            Case SendFilesBluetooth.TransferResult.CANNOT_FIND_DEVICE
                Dim a = MsgBox(LocalizedStrings.deviceNonTrouve, vbInformation)
            Case SendFilesBluetooth.TransferResult.TRANSMISSION_ERROR
                Dim b = MsgBox(LocalizedStrings.errorDeTransmission, vbInformation)
            Case SendFilesBluetooth.TransferResult.COMPLETED
                Dim a = MsgBox(LocalizedStrings.operationTerminee, vbInformation)
        End Select

    End Sub

    ''' <summary>
    ''' Receive-side Bluetooth object; each received file's description goes to LabTransfert, and
    ''' the finish event shows every listed file in its own message box.
    ''' </summary>
    Private WithEvents _receiveFileBluetooth As ReceiveFileBluetooth

    Private Sub _receiveFileBluetooth_OnFileReceived(fileDescription As String) Handles _receiveFileBluetooth.OnFileReceived
        LabTransfert.Text = fileDescription
    End Sub
    Private Sub _receiveFileBluetooth_OnFinish(ByVal fileList As List(Of String)) Handles _receiveFileBluetooth.OnFinish
        For Each item In fileList
            Dim x = MsgBox(item)
        Next
    End Sub

    Private WithEvents _wifiTransferSend As WifiTransferSend

    ''' <summary>
    ''' Works as a toggle. A call while a send is running stops it. Otherwise the ad hoc network is
    ''' started when wifiOK is False, and a new sender is created for the one given file.
    ''' </summary>
    Private Sub buttonSendFiles_Click(ByVal filepath As String)
        If _wifiTransferSend IsNot Nothing AndAlso _wifiTransferSend.IsRunning Then
            _wifiTransferSend.Stop()
            Return
        End If

        PBar1.Value = 0

        If Not wifiOK Then
            AdHocTransfer.Start()
        End If

        Dim filesPath = New List(Of String)()
        filesPath.Add(filepath)

        _wifiTransferSend = New WifiTransferSend(filesPath)
        _wifiTransferSend.Start()
    End Sub

    Private WithEvents _wifiTransferReceive As WifiTransferReceive

    ''' <summary>
    ''' Same toggle for receiving; the new receiver is built with the RECEIVED_FILES argument and
    ''' started after the ad hoc network when needed.
    ''' </summary>
    Private Sub buttonReceiveFiles_Click()
        If _wifiTransferReceive IsNot Nothing AndAlso _wifiTransferReceive.IsRunning Then
            _wifiTransferReceive.Stop()
            Return
        End If

        PBar1.Value = 0

        If Not wifiOK Then
            AdHocTransfer.Start()
        End If

        _wifiTransferReceive = New WifiTransferReceive("RECEIVED_FILES")
        _wifiTransferReceive.Start()
    End Sub

    Private Sub _wifiTransferSend_OnTransferProgress(ByVal progressBarValue As Integer, ByVal currentFileDescription As String) Handles _wifiTransferSend.OnTransferProgress
        LabTransfert.Text = currentFileDescription
        PBar1.Value = progressBarValue
    End Sub

    Private Sub _wifiTransferReceive_OnFileReceived(ByVal currentFileDescription As String) Handles _wifiTransferReceive.OnFileReceived
        LabTransfert.Text = currentFileDescription

    End Sub

    ''' <summary>
    ''' One handler serves errors from both Wi-Fi directions and shows the message in LabTransfert.
    ''' </summary>
    Private Sub _wifiTransfer_OnError(ByVal message As String) Handles _wifiTransferSend.OnError, _wifiTransferReceive.OnError
        LabTransfert.Text = message
    End Sub

    ''' <summary>
    ''' The end of a receive reuses the send finish handling, so both directions stop the ad hoc
    ''' network, reset the bar and show the same completion message.
    ''' </summary>
    Private Sub _wifiTransferReceive_OnFinish(ByVal receivedFilesDescription As List(Of String)) Handles _wifiTransferReceive.OnFinish
        _wifiTransferSend_OnFinish()
    End Sub

    Private Sub _wifiTransferSend_OnFinish() Handles _wifiTransferSend.OnFinish
        AdHocTransfer.Stop()

        wifiOK = False
        PBar1.Value = 0
        If SettingsModule.Settings.UseFrench Then
            Dim x = MsgBox("Transfert des données terminé", vbInformation, SettingsModule.Settings.NORMENIA_Version)
        Else
            MsgBox("Tranfer done", vbInformation, SettingsModule.Settings.NORMENIA_Version)
        End If

    End Sub

    ''' <summary>
    ''' Archive mode disables track selection and enables waypoint selection.
    ''' </summary>
    Private Sub RadFromArchive_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadFromArchive.CheckedChanged
        ChkTrack.Enabled = Not RadFromArchive.Checked
        ChkWaypoint.Enabled = RadFromArchive.Checked

    End Sub


    ''' <summary>
    ''' Shows the USB stick chooser as a dialog and takes its _selectedDrive as the destination when
    ''' it is not empty. The choice reaches the settings only when an export saves it or the form
    ''' closes.
    ''' </summary>
    Private Sub ButFindUSBStick_Click(sender As System.Object, e As System.EventArgs) Handles ButFindUSBStick.Click
        Dim UsbDir As String
        Dim f As New FrmUSBStick
        Dim x = f.ShowDialog
        UsbDir = f._selectedDrive
        f.Dispose()
        GC.Collect()
        If UsbDir <> "" Then
            Me.lblFileName.Text = UsbDir
        End If

    End Sub


End Class
End Namespace
