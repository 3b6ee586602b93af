' Transfers survey data between the mobile cache held by the form and files in a folder the user
' chooses. btnExport_Click picks the path from the radio buttons. Export either writes recent
' measure points to a pipe-delimited text file (ExportPoint) or writes the road-axis layer to GPX
' through MobileExporter (ExportLine). Import first loads GPX points into the feature source named
' by _arrayFeatureClass (ImportGPX, AddMeasures), then rebuilds road-axis polylines from the
' pipe-delimited file (ImportLine, AddLine). All feature reads and writes go through the cache
' passed to the constructor, and the folder shown in lblFileName is persisted to Settings between
' uses.
Imports System.IO
Imports System.IO.Ports
Imports System.Data.SQLite
Imports System.Windows.Input
Imports System.Windows.Forms.Keys
Imports Support

Namespace NORMENIA
''' <summary>
''' A cache must be supplied when the form is built; myCache is assigned only in the constructor, so
''' every method works on that same cache.
''' </summary>
Public Class FrmTransfertMachine
#Region "Déclarations"
    ''' <summary>
    ''' Each method that reads or writes features looks up its FeatureSource by name in this cache.
    ''' </summary>
    Private myCache As ESRI.ArcGIS.Mobile.FeatureCaching.MobileCache
    ''' <summary>
    ''' Name of the feature source that AddMeasures and AddMeasuresSQL fill with imported points,
    ''' read from resources when the form is created.
    ''' </summary>
    Private _arrayFeatureClass As String = My.Resources.gsfSondages
#End Region

#Region "Méthodes privées"
    ''' <summary>
    ''' Throws ArgumentNullException when no cache is given, after the designer controls are
    ''' created, so no usable form exists without a cache.
    ''' </summary>
    Public Sub New(ByVal mobileCache As ESRI.ArcGIS.Mobile.FeatureCaching.MobileCache)
        Me.InitializeComponent()
        If mobileCache Is Nothing Then
            Throw New ArgumentNullException(My.Resources.cacheNePeutEtrenull)
        End If

        ' Enregistre le mobileCache 
        Me.myCache = mobileCache
    End Sub

    ''' <summary>
    ''' When neither RadExport nor RadImport is checked, the click does nothing. ExportLine reports
    ''' its own outcome, but ExportPoint and ImportLine only return a flag, so their success message
    ''' is shown here and a False result shows nothing here.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim bool As Boolean = True

        If RadExport.Checked = True Then
            If (RadPoint.Checked = False) Then
                ExportLine()
            Else

                ' ExportPoint returns True only when it wrote at least one line; False covers both
                ' errors, already reported inside, and an empty result, which gets no message at
                ' all.
                If ExportPoint() Then
                    If Settings.UseFrench Then
                        MsgBox(My.Resources.transfertRéussi, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                    Else
                        MsgBox(My.Resources.transfertRéussiEN, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                    End If

                End If
            End If

        ElseIf (RadImport.Checked = True) Then
            Try
                ' An exception from ImportGPX stops the import before ImportLine runs. A missing
                ' or differently named GPX file makes ImportGPX return quietly, so ImportLine
                ' still runs.
                ImportGPX(Path.Combine(Me.lblFileName.Text, My.Resources.axeRoutes))
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                Exit Sub
            End Try
            ' ImportLine reads the text file named by mesuresPoints, not the GPX file, so the two
            ' imports use different sources in the same folder.
            If ImportLine() Then
                If Settings.UseFrench Then
                    MsgBox(My.Resources.importRéussi, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                Else
                    MsgBox(My.Resources.importRéussiEN, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                End If

            End If

        End If

    End Sub

#Region "Exportation Import lignes"

    ''' <summary>
    ''' Rebuilds road-axis polylines from the pipe-delimited file named by mesuresPoints, which is
    ''' the file name ExportPoint writes, and saves them through AddLine. Lines of the form
    ''' key|identifier|X|Y are grouped by key. A first pass collects the distinct keys; then one
    ''' pass per key rereads the whole file and joins that key's points in file order, splitting
    ''' wherever consecutive points are 50 map units or more apart. Returns False if the file is
    ''' missing or an exception is caught, and True otherwise, even when nothing was saved.
    ''' </summary>
    Private Function ImportLine() As Boolean
        Try

            Dim ValuesFound As Integer = 0
            Dim LastIdentifier As String = ""
            Dim AxeList As New ArrayList
            Dim LigneNumber As Integer = 0
            Dim LinesRead() As String
            Dim FilePathGPX As String = Path.Combine(Me.lblFileName.Text, My.Resources.mesuresPoints)

            Dim obj As ESRI.ArcGIS.Mobile.Geometries.Polyline
            Dim c As ESRI.ArcGIS.Mobile.Geometries.Coordinate
            Dim coordPrevious As ESRI.ArcGIS.Mobile.Geometries.Coordinate
            coordPrevious = New ESRI.ArcGIS.Mobile.Geometries.Coordinate
            obj = New ESRI.ArcGIS.Mobile.Geometries.Polyline
            Dim TempDistance As Integer = 0

            ' A missing file ends the import quietly with False, so btnExport_Click shows no
            ' success message.
            If Not File.Exists(FilePathGPX) Then
                Return False
            End If

            ' FileShare.ReadWrite allows the file to be read while another process still has it
            ' open for writing.
            Using fluxFich As New StreamReader((New FileStream(FilePathGPX, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
                ' The first line is read before the loop and never split, so it is never used as
                ' data. The loop counts every read, including the last one that returns Nothing,
                ' so LigneNumber equals the file's line count: 3 for a 3-line file, and 0 for an
                ' empty file.
                Dim ligne As String = fluxFich.ReadLine
                While ligne IsNot Nothing
                    ligne = fluxFich.ReadLine
                    If ligne IsNot Nothing Then
                        LinesRead = ligne.Split("|")
                        If LinesRead.Length = 4 Then
                            ' A key is kept the first time it appears with a non-empty identifier,
                            ' and keys seen only with empty identifiers are never imported.
                            ' AxeList keeps first-seen order, which is also the order in which the
                            ' keys' lines are saved.
                            If AxeList.IndexOf(LinesRead(0)) < 0 Then
                                If LinesRead(1) <> "" Then
                                    AxeList.Add(LinesRead(0))
                                End If
                            End If
                        End If
                    End If
                    LigneNumber += 1
                End While
            End Using
            ' The bar spans one full read of the file and is reset after each key, so with several
            ' keys it fills once per key.
            PBar1.Maximum = LigneNumber
            PBar1.Value = 0

            For i As Integer = 0 To AxeList.Count - 1
                ' Per-key state starts fresh: the identifier, the polyline under construction and
                ' the previous point are reset before each reread.
                LastIdentifier = ""
                obj = New ESRI.ArcGIS.Mobile.Geometries.Polyline
                coordPrevious = New ESRI.ArcGIS.Mobile.Geometries.Coordinate
                Using fluxFich As New StreamReader((New FileStream(FilePathGPX, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
                    Dim ligne As String = fluxFich.ReadLine
                    ValuesFound = 0


                    While ligne IsNot Nothing
                        ligne = fluxFich.ReadLine

                        If ligne IsNot Nothing Then

                            LinesRead = ligne.Split("|")
                            If LinesRead.Length = 4 Then
                                ' Both coordinates must pass IsNumeric before conversion; a line
                                ' with a non-numeric X or Y is skipped and does not count in
                                ' ValuesFound.
                                If IsNumeric(LinesRead(2)) Then
                                    If IsNumeric(LinesRead(3)) Then
                                        If LinesRead(0) = AxeList(i) Then
                                            ' The identifier of the key's first matching line is
                                            ' used for every polyline saved for this key, even
                                            ' when later lines carry a different identifier.
                                            If LastIdentifier = "" Then
                                                LastIdentifier = LinesRead(1)
                                            End If
                                            c = New ESRI.ArcGIS.Mobile.Geometries.Coordinate
                                            Try
                                                c.X = CType(LinesRead(2), Double)
                                                c.Y = CType(LinesRead(3), Double)


                                                If Not coordPrevious Is Nothing Then
                                                    Try

                                                        ' While coordPrevious is still the fresh Coordinate
                                                        ' set for this key and reports IsEmpty, the point
                                                        ' opens the polyline without any distance test.
                                                        If Not coordPrevious.IsEmpty Then
                                                            ' Points closer than 50 map units continue the
                                                            ' current line; a larger jump closes it. Example:
                                                            ' for (0,0), (10,0), (100,0), the second point is 10
                                                            ' away and is appended. The third is 90 away, so the
                                                            ' two-point polyline of length 10 is saved and a new
                                                            ' empty polyline is started.
                                                            If c.Distance(coordPrevious) < 50 Then
                                                                obj.AddCoordinate(c)
                                                                coordPrevious = c
                                                                TempDistance = 0
                                                            Else
                                                                ' The far point becomes coordPrevious but is not put
                                                                ' into the new polyline; the next point within 50
                                                                ' units of it is the first one added.
                                                                coordPrevious = c
                                                                TempDistance = 0
                                                                If Not obj.IsEmpty Then
                                                                    ' At a break, only polylines longer than 1 map unit
                                                                    ' are saved, so a single point or two coincident
                                                                    ' points are dropped.
                                                                    If obj.Length > 1 Then
                                                                        Call AddLine(obj, LastIdentifier)
                                                                    End If
                                                                End If
                                                                obj = New ESRI.ArcGIS.Mobile.Geometries.Polyline
                                                            End If
                                                        Else
                                                            obj.AddCoordinate(c)
                                                            coordPrevious = c
                                                        End If
                                                    Catch ex As Exception

                                                    End Try
                                                Else

                                                    obj.AddCoordinate(c)
                                                    coordPrevious = c
                                                End If
                                            Catch ex As Exception

                                            End Try


                                            ' Counts every matching line for the key, not the
                                            ' points held in the current polyline, and is
                                            ' incremented even when the conversion above threw.
                                            ValuesFound += 1

                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' DoEvents lets the form repaint the progress bar during the long reread,
                        ' which also lets other form events run while the import is in progress.
                        Application.DoEvents()
                        If PBar1.Value < PBar1.Maximum Then
                            PBar1.Value += 1
                        End If
                    End While
                End Using

                ' The key's last polyline is saved without the length check used at breaks,
                ' provided the key had at least two matching lines.
                If ValuesFound > 1 Then
                    Call AddLine(obj, LastIdentifier)
                    ValuesFound = 0
                End If

                PBar1.Value = 0
            Next

            Return True

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Return False
        Finally
            ' Runs after success and after failure alike, so the bar always ends at 0.
            PBar1.Value = 0
        End Try
    End Function

    ''' <summary>
    ''' Appends one feature to the feature source named by gsfAxeRoutier and saves it immediately.
    ''' It sets the geometry, and also the identifier when IndexOf finds that column past position
    ''' 0. Each call fetches its own data table, so ImportLine saves one row per call. On failure it
    ''' shows the exception message and returns False.
    ''' </summary>
    Private Function AddLine(ByVal obj As ESRI.ArcGIS.Mobile.Geometries.Polyline, ByVal LastIdentifier As String) As Boolean
        Dim fSourceSonde As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureSource
        Dim table As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataTable
        Dim row As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataRow

        fSourceSonde = Me.myCache.FeatureSources(My.Resources.gsfAxeRoutier)
        table = fSourceSonde.GetDataTable
        row = table.NewRow()

        Try

            ' The row joins the table before its geometry and attribute are set;
            ' SaveInFeatureSource then writes the table's pending row to the cache.
            table.Rows.Add(row)
            row.Geometry = obj

            '-- Bidouille spéciale pour les projet sans le champ identifier
            If table.FeatureSource.Columns.IndexOf(My.Resources.CritIdentifier) > 0 Then
                row(My.Resources.CritIdentifier) = LastIdentifier
            End If

            ' The count returned by the save is not examined; the method reports success unless
            ' the save throws.
            Dim Save As Integer = table.SaveInFeatureSource

            ' AcceptChanges clears the pending state, so a later save of this table would not
            ' write the row again.
            table.AcceptChanges()

            Return True
        Catch ex As Exception

            Dim dd As MsgBoxResult = MsgBox(ex.Message)

            Return False
        Finally
            ' The table and row are released and a collection is forced after each line, whether
            ' or not it was saved.
            table = Nothing
            row = Nothing
            GC.Collect()
        End Try
    End Function

#End Region

    ''' <summary>
    ''' For each measure row whose timestamp is later than the chosen date, writes one line
    ''' operator|TransfertColor|X|Y to the mesuresPoints file in the export folder, replacing any
    ''' earlier file. Only the feature source whose name matches gsfMeasures, ignoring case, is
    ''' exported. Returns True only when at least one line was written; errors are shown and give
    ''' False.
    ''' </summary>
    Private Function ExportPoint() As Boolean
        Dim cpt As Integer = 0
        Try
            If Me.myCache.FeatureSources Is Nothing Then
                Return False
            End If

            Dim IdentificationFermierOperateur As String = ""
            ' The picker value is turned into day, abbreviated month name and year text, which is
            ' then compared with each row's timestamp below.
            Dim DateDepot As String = CType(Me.DateStart.Value, Date).ToString("dd-MMM-yyyy")
            ' The first column identifies the machine: the harvester number when UseAbat is set,
            ' otherwise the transporter number, with the CritSaisisseur resource used when that
            ' number is empty.
            If Settings.UseAbat Then
                IdentificationFermierOperateur = Settings.NoAbbateuse
            Else
                IdentificationFermierOperateur = Settings.NoTransporteur
            End If

            If IdentificationFermierOperateur = "" Then IdentificationFermierOperateur = My.Resources.CritSaisisseur


            Dim FilePath As String = Path.Combine(lblFileName.Text, My.Resources.mesuresPoints)
            If Not Directory.Exists(lblFileName.Text) Then

                If Settings.UseFrench Then
                    Dim rep As MsgBoxResult = MsgBox(My.Resources.erreurRepertoireSortieIntrouvable, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                Else
                    Dim rep As MsgBoxResult = MsgBox(My.Resources.erreurRepertoireSortieIntrouvableEN, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                End If

                Return False
            End If
            ' The previous file is deleted first so old and new lines are never mixed. When no
            ' source matches gsfMeasures, no new file is created; a matching source with no
            ' qualifying rows leaves an empty file.
            If File.Exists(FilePath) Then File.Delete(FilePath)

            Dim ticks As Integer = 0
            For Each fSource As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureSource In Me.myCache.FeatureSources
                If fSource.Name.ToUpper = My.Resources.gsfMeasures.ToUpper Then
                    Dim table As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataTable = fSource.GetDataTable
                    Me.PBar1.Value = 0
                    Me.PBar1.Maximum = table.Rows.Count
                    Dim row As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataRow
                    Dim objetCoord As New ESRI.ArcGIS.Mobile.Geometries.Coordinate
                    Using fileWriter As System.IO.StreamWriter = System.IO.File.CreateText(FilePath)
                        For j As Integer = 0 To table.Rows.Count - 1
                            row = table.Rows(j)
                            ' Rows are tested only when the table has the horodatage column;
                            ' without it nothing from this source is written, though the bar still
                            ' advances for each row.
                            If row.FeatureSource.Columns.IndexOf(My.Resources.criteria_horodatage) >= 0 Then
                                'Vérifier si la date correspond au critère d'envoi
                                If Not IsDBNull(row(My.Resources.criteria_horodatage)) Then
                                    If row(My.Resources.criteria_horodatage) > DateDepot Then

                                        ' ticks caps the export. The 100001st matching row raises
                                        ' it past 100000 and leaves the row loop before anything
                                        ' is written for that row, so at most 100000 lines are
                                        ' written.
                                        ticks += 1
                                        If ticks > 100000 Then Exit For

                                        objetCoord = New ESRI.ArcGIS.Mobile.Geometries.Coordinate()
                                        ' X and Y come from the attribute columns named by
                                        ' critCoordX and critCoordY, not from the feature
                                        ' geometry, and are written with the current culture's
                                        ' number format.
                                        objetCoord.Y = CType(row.Item(My.Resources.critCoordY), System.Double)
                                        objetCoord.X = CType(row.Item(My.Resources.critCoordX), System.Double)

                                        'Colonne 1 de l'export: Abatteuse/pelle
                                        fileWriter.WriteLine(IdentificationFermierOperateur & "|" & Settings.TransfertColor & "|" & objetCoord.X.ToString & "|" & objetCoord.Y.ToString)

                                        cpt += 1
                                    End If
                                End If
                            End If

                            If Me.PBar1.Value < Me.PBar1.Maximum Then
                                Me.PBar1.Value += 1
                            End If

                        Next

                    End Using
                End If
            Next
            ' cpt equals the number of lines written, so an export with no matching rows returns
            ' False and shows no message.
            If cpt > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Dim rep As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Return False
        Finally
            'Progress bar remis à 0
            Me.PBar1.Value = 0
        End Try

    End Function


    ''' <summary>
    ''' Exports the road-axis feature source to GPX in the chosen folder through MobileExporter,
    ''' filtered by the picker date. It needs an existing folder and an open project with at least
    ''' one feature source. It asks once before overwriting an existing road-axis GPX file and stops
    ''' on No or on a failed delete. Every outcome is reported here, and the folder is saved to
    ''' Settings after the export attempt, even when that attempt failed.
    ''' </summary>
    Private Sub ExportLine()
        If Not Directory.Exists(lblFileName.Text) Then
            'Message d'erreur
            MsgBox(LocalizedStrings.repertoireSortieIntrouvable, MsgBoxStyle.Information)
            Exit Sub
        End If
        '# Valider qu'il y a un projet ouvert
        If myCache.FeatureSources Is Nothing Then
            MsgBox(LocalizedStrings.devezOuvrirProjet, MsgBoxStyle.Information, Settings.NORMENIA_Version)
        Else
            If Not myCache.FeatureSources.Count > 0 Then

                MsgBox(LocalizedStrings.devezOuvrirProjet, MsgBoxStyle.Information, Settings.NORMENIA_Version)

            Else
                '-- Gestion de l'écrasement de fichier
                '############################################
                Dim questionAsked As Boolean = True
                For Each sourceface As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureSource In myCache.FeatureSources

                    '# Déterminer si le fichier existe
                    Dim FileNamePath As String = ""
                    ' The expected file is <folder>\<source name>.gpx; only this name is checked
                    ' and deleted before the export.
                    FileNamePath = Path.Combine(lblFileName.Text, sourceface.Name + ".gpx")

                    '-- Traiter seulement le axe routier
                    If sourceface.Name.ToLower <> My.Resources.gsfAxeRoutier.ToLower Then Continue For

                    If File.Exists(FileNamePath) Then

                        '# Valider si on doit poser la question
                        If questionAsked Then
                            ' questionAsked ensures the Yes/No prompt appears at most once per
                            ' export, whatever the number of matching files.
                            Dim Response As MsgBoxResult = MsgBox(LocalizedStrings.repertoireContientDejaCouches, MsgBoxStyle.YesNo)

                            '# Ne pas continuer l'exportation si l'utilisateur ne veut pas écraser
                            '# Les couches existantes
                            If Response = MsgBoxResult.No Then Exit Sub

                            questionAsked = False
                        End If

                        '# Partir la liste de fichier a traiter
                        Dim lstFileToReset As New List(Of String)
                        lstFileToReset.Add(Path.Combine(lblFileName.Text, sourceface.Name + ".gpx"))

                        '# Supprimer les fichiers

                        For Each itm As String In lstFileToReset
                            Try
                                File.Delete(itm)
                            Catch ex As Exception

                                Dim mgs As String = String.Format(LocalizedStrings.impossibleRemplacerFichier, itm)
                                Dim deleteResponse As MsgBoxResult = MsgBox(mgs, MsgBoxStyle.Critical)
                                '# Si une erreur se produit on sortie du traitement
                                Exit Sub
                            End Try
                        Next

                    End If
                Next
                '############################################

                Dim ExportType As MobileExporter.ExportType = MobileExporter.ExportType.GPX

                Dim MobileExport As MobileExporter = New MobileExporter(Me.myCache, ExportType)
                Dim DateDepot As String

                Try
                    ' The date is formatted the same way as in ExportPoint, so both exports
                    ' compare against the same kind of date text.
                    Dim chargeDate As DateTime = CType(DateStart.Value, DateTime)
                    DateDepot = chargeDate.ToString("dd-MMM-yyyy")

                    '# Exporter le repertoire depuis le mobile
                    MobileExport.ExportMachineToFolder(lblFileName.Text, False, True, DateDepot, PBar1)

                    MsgBox(LocalizedStrings.operationTerminee, MsgBoxStyle.Information)

                Catch ex As Exception
                    MsgBox(LocalizedStrings.erreurExportation & vbCrLf & ex.Message, MsgBoxStyle.Critical)
                End Try

                '-- Sauvegarder le parametre pour la prochaine utilisation
                Settings.dataExportFolder = Me.lblFileName.Text
                ' Runs after both a successful and a failed export, so the chosen folder is kept
                ' either way.
                Settings.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The export date defaults to 15 days before now, so a default export only covers recent
    ''' records; the folder comes from the last saved setting.
    ''' </summary>
    Private Sub FrmTransfertMachine_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim myHours As DateTime = Now
        myHours = myHours.AddDays(-15)
        Me.DateStart.Value = myHours
        Me.lblFileName.Text = Settings.dataExportFolder
    End Sub

    ''' <summary>
    ''' Cancel, or a path that no longer exists, leaves the current folder unchanged; a valid choice
    ''' is shown and saved to Settings at once.
    ''' </summary>
    Private Sub btnSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFile.Click
        Dim fsdlg As FolderBrowserDialog = New FolderBrowserDialog
        Dim rep As DialogResult
        rep = fsdlg.ShowDialog
        If rep = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If Not Directory.Exists(fsdlg.SelectedPath) Then Exit Sub
        Me.lblFileName.Text = fsdlg.SelectedPath
        Settings.dataExportFolder = Me.lblFileName.Text
        Settings.Save()
    End Sub


    Private Sub btnQuitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuitter.Click
        Me.Close()
        GC.Collect()
    End Sub


    '' SECTION IMPORTATION D'UN TABLEAU TEMPORAIRE 
    Private Sub ImportGPX(ByVal filePath As String)
        ' Only a file named after gsfAxeRoutier, ignoring case and extension, is imported; any
        ' other name, or a missing file, returns without error and leaves the cache unchanged.
        If Path.GetFileNameWithoutExtension(filePath).ToLower <> My.Resources.gsfAxeRoutier.ToLower Then Exit Sub
        If Not File.Exists(filePath) Then Exit Sub
        '1) Charger le tableau selon un gpx 
        Dim ListTable As ArrayList = GpxControl.GpxControl.GetAllGpxPoint(filePath, 0, My.Resources.CritIdentifier)
        ' An empty GPX stops the import with an exception. btnExport_Click catches it and shows its
        ' message, so ImportLine is not reached.
        If ListTable.Count = 0 Then Throw New Exception(LocalizedStrings.fichierGPXVide)

        ' Only the first table returned by GetAllGpxPoint is read; any further tables are ignored.
        Dim table As DataTable = CType(ListTable(0), DataTable)

        Dim listCoordonne As New List(Of ESRI.ArcGIS.Mobile.Geometries.Coordinate)
        Dim listIdentifiant As New List(Of String)

        Dim pline As New ESRI.ArcGIS.Mobile.Geometries.Polyline

        For Each row As DataRow In table.Rows
            '2) Pour chaque ligne sauvegarder l'identifiant et la coordonnée dans une liste coordinate
            Dim dataA As Double() = {CType(row(0), Double), CType(row(1), Double)}
            ' Column 1 becomes X and column 0 becomes Y. Each value goes from Double to String and
            ' then through CustConvert, which parses it in the current culture. For example, under
            ' a comma-decimal culture 45.5 prints as "45,5" and parses back to 45.5.
            Dim Newcoord As New ESRI.ArcGIS.Mobile.Geometries.Coordinate(CustConvert(CType(dataA(1), String)), CustConvert(CType(dataA(0), String)))
            listCoordonne.Add(Newcoord)
        Next

        ' listIdentifiant is passed empty; AddMeasures converts each point from GPS and saves them
        ' all in one batch.
        AddMeasures(listCoordonne, listIdentifiant)

    End Sub

    '' SECTION IMPORTATION PAR SQL

    Private Function ImportSQL() As Boolean
        'chargement SQLite
        Dim table As New DataTable
        'Charge les données du fichier sqlite qu'on veut importer. 
        Dim DateDepot As String = DateStart.Text
        ' Rows are kept when Column4 is greater than the picker's text, which is bound as the
        ' @DateDepot parameter rather than concatenated into the SQL.
        Dim Selection As String = "SELECT * FROM pointMesures WHERE Column4 > @DateDepot"

        Try

            Dim filePath As String = ""
            ' When the dialog is cancelled, filePath stays empty, File.Exists below returns False
            ' and nothing is imported.
            Using o_OpenSqliteFileDialog As New OpenFileDialog()
                o_OpenSqliteFileDialog.RestoreDirectory = False
                o_OpenSqliteFileDialog.InitialDirectory = Settings.ArchDir
                o_OpenSqliteFileDialog.Title = My.Resources.fichierSQLite

                o_OpenSqliteFileDialog.Filter = "SQLite Files(*.sqlite)|*.sqlite"


                If o_OpenSqliteFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    filePath = o_OpenSqliteFileDialog.FileName

                End If
            End Using

            If File.Exists(filePath) Then
                'Charger le datatable
                table = LoadFile(Selection, filePath, DateDepot)

                Dim listCoordonne As New List(Of ESRI.ArcGIS.Mobile.Geometries.Coordinate)
                Dim listIdentifiant As New List(Of String)

                For Each row As DataRow In table.Rows
                    '2) Pour chaque ligne sauvegarder l'identifiant et la coordonnée dans une liste coordinate
                    Dim dataA As Double() = {CType(row("Column14"), Double), CType(row("Column15"), Double)}
                    Dim coord As New ESRI.ArcGIS.Mobile.Geometries.Coordinate(CustConvert(CType(dataA(0), String)), CustConvert(CType(dataA(1), String)))
                    listCoordonne.Add(coord)
                Next

                ' AddMeasuresSQL stores these coordinates as given, without the GPS conversion
                ' that AddMeasures applies.
                AddMeasuresSQL(listCoordonne, listIdentifiant)

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Settings.NORMENIA_Version)
        Finally
            table = Nothing
            GC.Collect()
        End Try

    End Function

    Private Shared Function LoadFile(ByVal configQ As String, ByVal filePath As String, ByVal dateValue As String) As DataTable
        Dim da As SQLiteDataAdapter = Nothing

        Try
            Dim strConnString As String = "Data Source=" & filePath

            Dim tableName As New DataTable
            da = New SQLiteDataAdapter(configQ, strConnString)
            da.SelectCommand.Parameters.AddWithValue("@DateDepot", dateValue)

            Dim rowCount As Integer = da.Fill(tableName)
            Return tableName

        Catch ex As Exception
            da.Dispose()
            GC.Collect()
            File.Delete(filePath)
            Dim Response As MsgBoxResult = MsgBox(ex.Message & vbCrLf & My.Resources.fichierDetruit & filePath, MsgBoxStyle.Critical, "")
            Return Nothing
        Finally
            If Not da Is Nothing Then
                da.Dispose()
                GC.Collect()
            End If
        End Try

    End Function
#End Region

    Private Shared Function CustConvert(ByVal CoordVal As String) As Double
        Dim DecimalSeparator As String = (0.5).ToString()
        DecimalSeparator = DecimalSeparator.Substring(1, 1)

        Dim cleanx As Double = 0
        Try

            If DecimalSeparator = "," Then
                cleanx = Convert.ToDouble(Replace(CoordVal, ".", ",", 1, -1))
                Return cleanx
            ElseIf DecimalSeparator = "." Then
                cleanx = Convert.ToDouble(Replace(CoordVal, ",", ".", 1, -1))
                Return cleanx
            End If
        Catch
            Return CType(CoordVal, Double)
        End Try
    End Function


    ''' <summary>
    ''' Saves each coordinate as a point feature in the _arrayFeatureClass source, after converting
    ''' it from GPS to the cache's spatial reference with FromGps. Rows are added one by one and
    ''' written by a single SaveInFeatureSource call. The message reports countPL, the number of
    ''' rows added, not the count the save returns. Without an open project it only shows a message.
    ''' </summary>
    Private Sub AddMeasures(ByVal listPoints As List(Of ESRI.ArcGIS.Mobile.Geometries.Coordinate), ByVal listMeasures As List(Of String))
        If Me.myCache.FeatureSources Is Nothing Then
            Dim Response As MsgBoxResult = MsgBox(LocalizedStrings.devezOuvrirProjet, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Exit Sub
        End If

        Dim tableTemp As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataTable = Me.myCache.FeatureSources(Me._arrayFeatureClass).GetDataTable()
        Dim countPL As Integer = 0

        For Each coord As ESRI.ArcGIS.Mobile.Geometries.Coordinate In listPoints
            Dim Row As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataRow = tableTemp.NewRow()
            tableTemp.Rows.Add(Row)

            'Transformer les coordonnées de coordonnées gps à coordonnées arcgis
            coord = tableTemp.FeatureSource.MobileCache.SpatialReference.FromGps(coord)
            Dim pt As ESRI.ArcGIS.Mobile.Geometries.Point = New ESRI.ArcGIS.Mobile.Geometries.Point(coord)
            Row.Geometry = pt

            countPL += 1
        Next
        Dim linesSave As Integer = tableTemp.SaveInFeatureSource()

        'Trace point measure that was saved
        If countPL > 0 Then
            If Settings.UseFrench Then
                Dim Response As MsgBoxResult = MsgBox(countPL.ToString + My.Resources.pointMesuresEnregistre, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Else
                Dim Response As MsgBoxResult = MsgBox(countPL.ToString + My.Resources.pointMesuresEnregistreEN, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            End If
        Else
            If Settings.UseFrench Then
                Dim Response As MsgBoxResult = MsgBox(My.Resources.erreurEnregistrementPM, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Else
                Dim Response As MsgBoxResult = MsgBox(My.Resources.erreurEnregistrementPMEN, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Works like AddMeasures but stores the coordinates without FromGps, so they are saved exactly
    ''' as given. Its English messages use the SQL-specific resources, while the French ones are the
    ''' same as in AddMeasures.
    ''' </summary>
    Private Sub AddMeasuresSQL(ByVal listPoints As List(Of ESRI.ArcGIS.Mobile.Geometries.Coordinate), ByVal listMeasures As List(Of String))
        If Me.myCache.FeatureSources Is Nothing Then
            Dim Response As MsgBoxResult = MsgBox(LocalizedStrings.devezOuvrirProjet, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Exit Sub
        End If

        Dim tableTemp As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataTable = Me.myCache.FeatureSources(Me._arrayFeatureClass).GetDataTable()
        Dim countPL As Integer = 0

        For Each coord As ESRI.ArcGIS.Mobile.Geometries.Coordinate In listPoints
            Dim Row As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureDataRow = tableTemp.NewRow()
            tableTemp.Rows.Add(Row)

            Dim pt As ESRI.ArcGIS.Mobile.Geometries.Point = New ESRI.ArcGIS.Mobile.Geometries.Point(coord)
            Row.Geometry = pt

            countPL += 1
        Next
        Dim linesSave As Integer = tableTemp.SaveInFeatureSource()

        'Trace point measure that was saved
        If countPL > 0 Then
            If Settings.UseFrench Then
                Dim Response As MsgBoxResult = MsgBox(countPL.ToString + My.Resources.pointMesuresEnregistre, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Else
                Dim Response As MsgBoxResult = MsgBox(countPL.ToString + My.Resources.pointMesuresEnregistreSQLEN, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            End If
        Else
            If Settings.UseFrench Then
                Dim Response As MsgBoxResult = MsgBox(My.Resources.erreurEnregistrementPM, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Else
                Dim Response As MsgBoxResult = MsgBox(My.Resources.erreurEnregistrementPMSQLEN, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Bound to RadExport rather than a checkbox: the date picker is enabled only while RadExport
    ''' is checked.
    ''' </summary>
    Private Sub cbExportByDate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadExport.CheckedChanged
        Me.DateStart.Enabled = Me.RadExport.Checked
    End Sub

    ''' <summary>
    ''' Tries the keyboard executable named by the ClavierNumeriqueEXE resource; if starting it
    ''' throws, falls back to the Windows touch keyboard TabTip. A failure of the fallback is
    ''' ignored.
    ''' </summary>
    Private Sub btnShowKeyboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowKeyboard.Click
        Try

            Try
                '// Start new keyboard application
                Dim KeyBoardPath As String = My.Resources.ClavierNumeriqueEXE
                Dim hWnd As Long = 0
                ' Called through the wrapper named after the Windows call that disables WOW64
                ' file-system redirection for the current thread; that lets a 32-bit process reach
                ' executables under the 64-bit System32 folder.
                SystemHelper.Wow64DisableWow64FsRedirection(hWnd)
                System.Diagnostics.Process.Start(KeyBoardPath)
            Catch ex As Exception
                Try
                    Dim p As System.Diagnostics.Process = System.Diagnostics.Process.Start("TabTip")
                Catch ex1 As Exception

                End Try

            End Try
        Catch ex As Exception
            If Settings.UseFrench Then
                MsgBox(My.Resources.clavierNumeriqueNonLance)
            Else
                MsgBox(My.Resources.clavierNumeriqueNonLanceEN)
            End If
        End Try

    End Sub


End Class
End Namespace
