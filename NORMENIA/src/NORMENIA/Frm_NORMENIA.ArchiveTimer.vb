' Runs periodic archive and import housekeeping for the main form, and also reads ids from
' archived .gsf files, builds table-creation SQL, purges old report features and configures
' proximity detection. A timer tick goes through a wrapper into OnArchiveTick. It advances two
' form-level counters: one calls RunArchiveCycle every 20 or 30 ticks, the other sweeps the
' project's import folder every 8 ticks. Every import in the sweep goes through
' ImportGeometryLayer, ImportWifiTrack or ImportWaypoints, and the source file is deleted
' afterwards. Settings supplies all folders, thresholds and proximity lists, and LoadProgress is
' shared as the visible progress indicator.
Imports Rebex.Sftp
Imports System.IO
Imports System.IO.Compression
Imports GpxControl
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile
Imports System.Security.Cryptography
Imports NORMENIA.SecurityEncryption
Imports System.Data.SQLite
Imports DataTableToSQLite
Imports Microsoft.VisualBasic.FileIO
Imports System.Net.Sockets
Imports C1.C1Zip
Imports NORMENIA.Enum_def
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports Support

Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses in the form can bind to the map's events.
    ''' </summary>
    Public WithEvents _gsfMobileMap As ValvobexMobileMap


    ''' <summary>
    ''' Returns "" when the archive folder holds one .gsf file or none. With two files it reads the
    ''' one not equal to dbPath. With more, it reads the first file that is neither dbPath nor
    ''' the newest archive, and returns the first 15 characters of that file's id.
    ''' </summary>
    Private Function GetArchiveLastIdPrefix(ByVal dbPath As String, ByVal usePositionTable As Boolean) As String
        ' A .NET pattern with a three-character extension also matches longer extensions that
        ' start with it, such as ".gsfx". The extension test further down keeps those out of the
        ' newest-file search, but the picking loops still see them.
        Dim flist As String() = IO.Directory.GetFiles(Settings.ArchDir, "*.gsf")

        Select Case flist.Length
            Case Is <= 1
                Return ""
            ' When both entries differ from dbPath, the first one in GetFiles order is read.
            Case Is = 2
                For Each f As String In flist
                    If Not f = dbPath Then
                        dbPath = f
                        Exit For
                    End If
                Next
            Case Is > 2
                Dim strDerFich As String = ""
                Dim timeStamp As DateTime
                Dim index As Integer
                ' Files whose full path contains the current location name, compared without case,
                ' are skipped when finding the newest archive. They can still be chosen by the
                ' picking loop below. For example, with A (current location), B (older) and C
                ' (newest), and dbPath = A, the newest is C and B is read.
                For Each fichArch As String In flist
                    If Path.GetExtension(fichArch).ToLower = ".gsf" Then
                        If Not fichArch.ToUpper.Contains(Macros.getCurrentLoc.ToUpper) Then
                            Dim fi As New System.IO.FileInfo(fichArch)
                            ' index only marks that a first qualifying file was seen, and it never
                            ' rises past 1.
                            If index = 0 Then
                                timeStamp = fi.CreationTime
                                strDerFich = fichArch
                                index = index + 1
                            Else
                                If timeStamp < fi.CreationTime Then
                                    timeStamp = fi.CreationTime
                                    strDerFich = fichArch
                                End If
                            End If
                        End If
                    End If
                Next

                ' If no file differs from both dbPath and the newest archive, dbPath keeps the
                ' caller's value and that file is queried.
                For Each f As String In flist
                    If Not f = dbPath Then
                        If Not f = strDerFich Then
                            dbPath = f
                            Exit For
                        End If
                    End If
                Next
        End Select


        Dim numpos As String = ""
        Dim typetab As String = " "
        If usePositionTable Then
            typetab = "tbl_map_position"
        Else
            typetab = "tbl_map_localisation"
        End If

        Dim dtmaxid As DataTable = QueryDataTable(typetab, dbPath)


        If dtmaxid.Rows.Count > 0 Then
            ' Each row overwrites numpos, so only the final row counts, and a null id there resets
            ' the result to empty. The id is converted to String implicitly, and Substring(0, 15)
            ' throws ArgumentOutOfRangeException for an id shorter than 15 characters.
            For Each drmaxid As DataRow In dtmaxid.Rows
                If Not IsDBNull(drmaxid.Item("id")) Then
                    numpos = drmaxid.Item("id")
                    numpos = numpos.Substring(0, 15)
                Else
                    numpos = ""
                End If

            Next
        Else
            numpos = ""
        End If


        Return numpos

    End Function


    ''' <summary>
    ''' Same query as GetArchiveLastIdPrefix, but returns the full id of the last row. Returns "" when
    ''' there are no rows or the last id is null.
    ''' </summary>
    Private Function GetLastId(ByVal dbPath As String, ByVal usePositionTable As Boolean) As String
        Dim colonnum As String = ""
        Dim typetab As String = " "
        If usePositionTable Then
            typetab = "tbl_map_position"
        Else
            typetab = "tbl_map_localisation"
        End If



        Dim dtserat As DataTable = QueryDataTable(typetab, dbPath)


        If dtserat.Rows.Count > 0 Then
            ' As in GetArchiveLastIdPrefix, each row overwrites the result, so the final row
            ' decides it in whatever order QueryDataTable returns the rows.
            For Each drserat As DataRow In dtserat.Rows
                If Not IsDBNull(drserat.Item("id")) Then
                    colonnum = drserat.Item("id")
                Else
                    colonnum = ""
                End If

            Next
        Else
            colonnum = ""
        End If


        Return colonnum
    End Function

    ''' <summary>
    ''' Returns a CREATE TABLE IF NOT EXISTS statement with bracketed SQL Server-style types. SQLite
    ''' accepts any type name and derives affinity from it: nchar and text give TEXT, while numeric
    ''' and datetime give NUMERIC. Because of IF NOT EXISTS, a table that already exists keeps its
    ''' old columns.
    ''' </summary>
    Private Function BuildSensorQuery(ByVal bEnregNetrLoc As Boolean) As String

        Dim strRequete As String = ""
        ' True builds the 20-column position table. False builds the localisation table, whose
        ' columns depend on the Bluetooth sensor setting.
        If bEnregNetrLoc Then

            strRequete = "CREATE TABLE IF NOT EXISTS tbl_map_position ("
            strRequete = strRequete + "[id] [nchar](20) NULL,"
            strRequete = strRequete + "[fk_tblmd_id] [nchar](20) NULL,"
            strRequete = strRequete + "[lon] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[lat] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[lon_android] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[lat_android] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[lon_android_lb93] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[lat_android_lb93] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[alt] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[focal] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[primary_accuracy] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[secondary_accuracy] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[startdate] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[enddate] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[cap_decl] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[speed] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[dist] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[duration] [numeric](18, 0) NULL,"
            strRequete = strRequete + "[provider] [nchar](20) NULL,"
            strRequete = strRequete + "[vert_accur] [numeric](18, 0) NULL)"
        Else
            ' The Bluetooth variant has 18 columns. It differs from the 17-column variant below
            ' only by created_at.
            If Settings.UseBluetoothSensor Then
                strRequete = "CREATE TABLE IF NOT EXISTS tbl_map_localisation ("
                strRequete = strRequete + "[nbstellite] [nchar](20) NULL,"
                strRequete = strRequete + "[lat_android] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[type] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[texte] [text] NULL,"
                strRequete = strRequete + "[type_int] [nchar](20) NULL,"
                strRequete = strRequete + "[is_deleted] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[cap_decl] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[secondary_accuracy] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[speed] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[dist] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[duration] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[is_modifiable] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[is_communicate] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[created_at] [datetime] NULL,"
                strRequete = strRequete + "[updated_at] [datetime] NULL,"
                strRequete = strRequete + "[project_name] [nchar](40) NULL,"
                strRequete = strRequete + "[project_user] [nchar](20) NULL,"
                strRequete = strRequete + "[vert_accur] [numeric](18, 0) NULL)"
            Else
                strRequete = "CREATE TABLE IF NOT EXISTS tbl_map_localisation ("
                strRequete = strRequete + "[nbstellite] [nchar](20) NULL,"
                strRequete = strRequete + "[lat_android] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[type] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[texte] [text] NULL,"
                strRequete = strRequete + "[type_int] [nchar](20) NULL,"
                strRequete = strRequete + "[is_deleted] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[cap_decl] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[secondary_accuracy] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[speed] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[dist] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[duration] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[is_modifiable] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[is_communicate] [numeric](18, 0) NULL,"
                strRequete = strRequete + "[updated_at] [datetime] NULL,"
                strRequete = strRequete + "[project_name] [nchar](40) NULL,"
                strRequete = strRequete + "[project_user] [nchar](20) NULL,"
                strRequete = strRequete + "[vert_accur] [numeric](18, 0) NULL)"
            End If
        End If
        Return strRequete
    End Function

    ''' <summary>
    ''' Picks a branch from bEnregNetrLoc first, then the Bluetooth sensor setting, then
    ''' bForceImport, and finally HasBluetoothColumn. Every branch builds the result from strSource
    ''' and strFichier. strTableSource is read only when the sensor setting is off and the import is
    ''' not forced.
    ''' </summary>
    Private Function BuildImportQuery(ByVal strSource As String, ByVal bEnregNetrLoc As Boolean, ByVal strFichier As String, ByVal strTableSource As String, ByVal bForceImport As Boolean) As String

        strFichier = "" + strFichier + ""
        Dim strRequete As String
        If bEnregNetrLoc Then
            strRequete = "" + strSource + "" + strFichier + ""
            strRequete = strRequete + ""
        Else
            If Settings.UseBluetoothSensor Then
                strRequete = "" + strSource + "" + strFichier + ""
                strRequete = strRequete + ""
                strRequete = strRequete + ""
            Else
                If Not bForceImport Then
                    If HasBluetoothColumn(strTableSource) Then
                        strRequete = "" + strSource + "" + strFichier + ""
                    Else
                        strRequete = "" + strSource + "" + strFichier + ""
                    End If
                Else
                    strRequete = "" + strSource + "" + strFichier + ""
                End If
                strRequete = strRequete + ""
                strRequete = strRequete + ""
            End If
        End If

        Return strRequete
    End Function

    ''' <summary>
    ''' A failure of the archive tick goes to the program's thread-exception handling, as a timer's
    ''' does on Windows.
    ''' </summary>
    Private Sub OnArchiveTimerTick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerautoSave.Tick
        Try
            ' Catching here keeps the exception inside the Tick handler.
            ' Application.OnThreadException raises Application.ThreadException, or shows the
            ' default WinForms error dialog when no handler is attached.
            OnArchiveTick(sender, e)
        Catch ex As Exception
            Application.OnThreadException(ex)
        End Try
    End Sub

    Private Sub OnArchiveTick(ByVal sender As Object, ByVal e As EventArgs)


        If Settings.UseArchAuto Then

            ' Both counters are form-level fields that count ticks only while automatic archiving
            ' is on, so turning it off freezes them at their current values.
            _archCycleCounter += 1
            _cleanupCounter += 1

            Dim ptcomclc As Integer
            ' CInt rounds the setting and throws on non-numeric text. Because the 10-30 branch
            ' catches 30 first, the threshold is 20 ticks for a frequency up to 30 and 30 ticks
            ' above it. For example, a frequency of 45 archives every 30th tick.
            Dim nbfreq As Integer = CInt(Settings.Frequence)
            If nbfreq < 10 Then
                ptcomclc = 20
            ElseIf nbfreq >= 10 AndAlso nbfreq <= 30 Then
                ptcomclc = 20
            ElseIf nbfreq >= 30 AndAlso nbfreq <= 60 Then
                ptcomclc = 30
            Else
                ptcomclc = 30
            End If


            ' Only an exact match starts a cycle and resets the counter. When both counters fall
            ' due on the same tick (tick 40 with threshold 20), archiving runs before the import
            ' sweep.
            If _archCycleCounter = ptcomclc Then

                'En mode archive automatique
                RunArchiveCycle(False)

                _archCycleCounter = 0
            End If

            If _cleanupCounter >= 8 Then

                Dim strPathimpwifi As String = Path.Combine(Settings.PathProjet, Settings.ImportWifi) + "\tbl_map_localisa.csv"
                If File.Exists(strPathimpwifi) Then
                    ' The CSV is deleted only after a successful import, and a failed delete is
                    ' ignored. In either case the file is still there at the next sweep and gets
                    ' imported again.
                    If ImportGeometryLayer(strPathimpwifi) Then
                        Try
                            File.Delete(strPathimpwifi)
                        Catch ex As Exception
                        End Try
                    End If
                End If


                'suppression des fichiers restants
                strPathimpwifi = Path.Combine(Settings.PathProjet, Settings.ImportWifi)
                ' GetFiles throws if the import folder is missing, and the exception reaches the
                ' tick wrapper. _cleanupCounter is then not reset, and since it is tested with >=,
                ' the sweep is retried on every following tick.
                Dim flistimpt As String() = IO.Directory.GetFiles(strPathimpwifi, "*.gsf")

                If flistimpt.Length > 0 Then
                    For Each filetx As String In flistimpt
                        Try
                            ' Each .gsf is deleted whether or not the import succeeds. Only a
                            ' failed delete after a successful import is reported to the user.
                            ' Other delete or import errors are swallowed, and the loop moves on
                            ' to the next file.
                            If ImportGeometryLayer(filetx) Then
                                Try
                                    File.Delete(filetx)
                                Catch ex As Exception
                                    MsgBox(ex.Message)
                                End Try
                            Else
                                File.Delete(filetx)
                            End If

                        Catch ex As Exception
                        End Try
                    Next
                End If


                strPathimpwifi = Path.Combine(Settings.PathProjet, Settings.ImportWifi) + "\tbl_map_autonav.csv"
                If File.Exists(strPathimpwifi) Then
                    ' ImportWifiTrack gets no path. Only this method checks that
                    ' tbl_map_autonav.csv exists and deletes it after success.
                    If ImportWifiTrack() Then
                        Try
                            File.Delete(strPathimpwifi)
                        Catch ex As Exception
                        End Try
                    End If
                End If

                strPathimpwifi = Path.Combine(Settings.PathProjet, Settings.ImportWifi) + "\tbl_map_mobile_data.csv"
                If File.Exists(strPathimpwifi) Then
                    If ImportWaypoints() Then
                        Try
                            File.Delete(strPathimpwifi)
                        Catch ex As Exception
                        End Try
                    End If
                End If

                ' This line is reached only when every step above finished without an uncaught
                ' exception.
                _cleanupCounter = 0
            End If
        End If

    End Sub


    'suppression des enregistrrements par dossier 
    Private Sub PurgeOldFeatures()

        Dim DTNow As System.DateTime = System.DateTime.Now

        ' The cutoff is nbWeekDel weeks before now. For example, nbWeekDel = 2 keeps features
        ' whose start date lies within the last 14 days.
        Dim DTLastdelete As DateTime = DTNow.AddDays(-7 * Settings.nbWeekDel)

        Dim strLastdelete As String = DTLastdelete.ToString(cdateTimeFormat)

        Try
            LoadProgress.Visible = True
            ' Only a feature source whose name matches cTablNameSignalement, compared without
            ' case, is purged. If none matches, the progress bar just shows and hides.
            For Each fs As FeatureSource In MobileCache1.FeatureSources
                If fs.Name.ToUpper = cTablNameSignalement.ToUpper Then

                    Dim fdtd As FeatureDataTable = fs.GetDataTable(Nothing, EditState.Unmodified)
                    LoadProgress.Value = 0
                    LoadProgress.Maximum = fdtd.Rows.Count
                    Dim fdr As FeatureDataRow
                    ' Walking from the end means that rows removed from Rows cannot shift rows not
                    ' yet visited.
                    For iloop As Integer = fdtd.Rows.Count - 1 To 0 Step -1
                        fdr = fdtd.Rows(iloop)
                        Dim c As Integer = fdr.FeatureSource.Columns.IndexOf(cstartdate)
                        If c >= 0 Then
                            If Not IsDBNull(fdr.Item(cstartdate)) Then
                                ' The comparison is late-bound against the formatted cutoff
                                ' string. When the column holds text, it is compared as strings,
                                ' so the result follows chronological order only if
                                ' cdateTimeFormat sorts lexically.
                                If fdr.Item(cstartdate) < strLastdelete Then
                                    fdtd.Rows(iloop).Delete()
                                End If
                            End If
                        End If

                        ' The cap keeps Value from exceeding Maximum, which would throw.
                        If LoadProgress.Value < LoadProgress.Maximum Then
                            LoadProgress.Value += 1
                        End If
                    Next

                    ' A failed save throws into the catch below, so AcceptChanges is skipped and
                    ' the error is shown to the user.
                    If Not fdtd.SaveInFeatureSource() Then
                        Throw New Exception(eMessageErr.cSaveInFeatureBaseFail)
                    End If
                    fdtd.AcceptChanges()
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Settings.NORMENIA_Version)
        Finally
            ' The progress bar is reset and hidden even when the purge fails.
            LoadProgress.Value = 0
            LoadProgress.Visible = False
        End Try

    End Sub


    Private Sub RunProximitySetup(ByVal sender As Object, ByVal e As EventArgs) Handles GestionDesAlertesToolStripMenuItem.Click


        ' Setup stops silently when the system check fails or when the map has no layers.
        If Not SystemHelper.IsSupported() Then Exit Sub

        If Map1.MapLayers.Count <= 0 Then Exit Sub


        ' The dialog is offered only the captions of layers that are currently visible.
        Dim layerNames = New List(Of String)(_valvobexMobileMap.GetListOfLayers().Where(Function(l) l.IsVisible).Select(Function(l) l.Caption))

        Using FProxim As FrmProximity = New FrmProximity(layerNames)
            ' The dialog's result is ignored. The detectors below are always rebuilt from whatever
            ' Settings holds after it closes, whether the user confirmed or cancelled.
            FProxim.ShowDialog()
        End Using

        ProximityDetector.HighlighColor = Settings.ProximityHighlightColor
        ProximityDetector.SearchRadius = Settings.ProximityDistance

        Dim ProxiSources = New List(Of FeatureSource)()

        ' ProximityList and InclusionList are "|"-separated layer names. Each name is resolved to
        ' a feature source through the map, and the result is added without checking it.
        For Each f As String In Settings.ProximityList.Split(CChar("|"))
            ProxiSources.Add(Me._valvobexMobileMap.GetFeatureSourceByName(f))
        Next
        ProximityDetector.ListOfFeatureSources = ProxiSources

        Dim InclusionSources = New List(Of FeatureSource)()
        For Each f As String In Settings.InclusionList.Split(CChar("|"))
            InclusionSources.Add(Me._valvobexMobileMap.GetFeatureSourceByName(f))
        Next
        InclusionDetector.ListOfFeatureSources = InclusionSources

        ' Detection restarts only after both source lists and the highlight color and radius have
        ' been applied, so it runs with the new settings.
        StartObstacleDetection()
    End Sub


End Class

End Namespace
