' Imports vector data into an ArcGIS Mobile cache from three kinds of source: a GPX file, a
' shapefile read through MapWinGIS, or a file opened as an SQLite database with spatialrefsystem
' and all_spatial tables. It also exchanges files over a Wifi transfer. The import button
' dispatches on the selected tab: one file named in lblFileName, one checked file from the Wifi
' folder list, or every shapefile row in GrdShpToImp, with the chosen display label mapped to a
' stored type value by _UpperString. Each reader turns records into coordinates or Esri shape
' buffers and hands them to an Insert helper, which adds rows to a FeatureDataTable of
' mMobileCache, writes the type column when present and saves. The cache's factory code, captured
' on Load into _thereprojection, decides whether shapefiles are reprojected and whether a database
' import may go on, and PBar1 shows progress for every step.
#Region "Import de bibliothèque"

Imports System.IO
Imports System.Text.RegularExpressions
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports Support

#End Region

Namespace NORMENIA
Public Class FrmImportData


#Region "Déclaration des Va et Constantes"
    ''' <summary>
    ''' Display text indexed by cboType.SelectedIndex in choisirConversion, so its order must follow
    ''' the combo's items. A combo index of 18 or more would raise IndexOutOfRangeException there.
    ''' </summary>
    Private listCouleur As String() = New String() {"Fond de Carte 50k", "", "Reservoir", "Voie ferrée rapide", "", "Limite de zone urbanisée", "Réseau d'eau", "Réseau Eléctrique", "Réseau de Gaz", "Edificiant", "Réseau de hydrocarbure", "Réseau téléphonique", "Réseau Cable électrique", "Vignette", "Point d'intêrêt", "Arbre", "", "Foret"}
    ''' <summary>
    ''' Set once in the constructor, which rejects Nothing. Every reader and Insert helper fetches
    ''' its FeatureDataTable from this cache.
    ''' </summary>
    Private mMobileCache As MobileCache

    ''' <summary>
    ''' Read only by TabControl1_SelectedIndexChanged: while True, any tab change is redirected to
    ''' tab 1. It is Friend so the code that opens the form can set it.
    ''' </summary>
    Friend _projectOpened As Boolean
    ''' <summary>
    ''' Friend so other code can read where the last import landed. It is overwritten as records are
    ''' read (first point, shape center or centroid, depending on the branch). In ImportShape's
    ''' point branch it is also the coordinate each new point row is built from.
    ''' </summary>
    Friend _firstCoordinate As Coordinate
    ''' <summary>
    ''' Guards AdHocTransfer.Start in both Wifi routines; OnFinishCmd resets it to False after
    ''' stopping the transfer.
    ''' </summary>
    Private blnIsStarted As Boolean
    ''' <summary>
    ''' Factory code of the cache's spatial reference, held as text such as "2953". It is compared
    ''' with integers through implicit conversion and, as a string, with the CODEPROJ value read by
    ''' ImportDXF. It stays Nothing when the cache has no spatial reference.
    ''' </summary>
    Private _thereprojection As String

    ''' <summary>
    ''' Full paths gathered by SHPXFileHandle during a drive search. ButSearch_Click replaces it
    ''' with a new list before each search, so SHPXFileHandle must not run before that.
    ''' </summary>
    Dim vt As ArrayList

    ''' <summary>
    ''' Return codes of the Win32 GetDriveType call. The drive scans further down compare the result
    ''' against the literal 2, the value given here to DRIVE_REMOVABLE.
    ''' </summary>
    Private Const DRIVE_FIXED As Short = 3
    Private Const DRIVE_CDROM As Short = 5
    Private Const DRIVE_HARDDISK As Short = 3
    Private Const DRIVE_RAMDISK As Short = 6
    Private Const DRIVE_REMOTE As Short = 4
    Private Const DRIVE_REMOVABLE As Short = 2

#End Region
#Region "Evenement Form"
    ''' <summary>
    ''' InitializeComponent runs before the argument check, so the designer controls exist even if
    ''' construction then fails. The cache is stored only when it is not Nothing.
    ''' </summary>
    Public Sub New(ByVal pMobileCache As MobileCache)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' test preconditions
        If (pMobileCache Is Nothing) Then
            Throw New ArgumentNullException("mobileCache")
        End If
        Me.mMobileCache = pMobileCache

    End Sub
    ''' <summary>
    ''' Restores the last chosen file, reads the cache's projection into LabPRJ and
    ''' _thereprojection, fills the Wifi file list and finally shows tab 2. That tab change raises
    ''' TabControl1_SelectedIndexChanged, which may move the form on to tab 1.
    ''' </summary>
    Private Sub FrmImportData_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Setting the index raises cboType.SelectedIndexChanged, so choisirConversion shows
        ' listCouleur(0) in lblCouleur before the user picks anything.
        cboType.SelectedIndex = 0
        cboTypeWifi.SelectedIndex = 0

        ' Settings.dxfPath is written by btnSelectFile_Click. A path whose file has since been
        ' removed is blanked, so tab 0 asks for a file instead of failing.
        lblFileName.Text = Settings.dxfPath
        If Not IO.File.Exists(lblFileName.Text) Then lblFileName.Text = ""
        If Not mMobileCache.SpatialReference Is Nothing Then
            LabPRJ.Text = mMobileCache.SpatialReference.CoordinateSystemName
            ' FactoryCode becomes text here. When it is 0 and the coordinate system name contains
            ' the Lambert zone II wording tested below, the code stores 2953 instead. That is the
            ' value importSHP and ImportShape import without reprojection, and the one that lets
            ' ImportDXF go on despite a differing code.
            _thereprojection = mMobileCache.SpatialReference.FactoryCode.ToString
            If _thereprojection = 0 Then
                If mMobileCache.SpatialReference.CoordinateSystemName.ToUpper.Contains("NTF (Paris) / Lambert zone II".ToUpper) Then
                    _thereprojection = 2953
                End If
            End If
        End If

        ' Called for its effect on LabPrjCouche, which tab 0 compares with LabPRJ before importing
        ' a shapefile; its Boolean result is not used.
        Dim bln As Boolean = IsSHPCreate(lblFileName.Text)

        ' The folder PathProjet\ImportWifi must exist: Directory.GetFiles throws
        ' DirectoryNotFoundException otherwise, and nothing in Load catches it. The same two
        ' listings are rebuilt after each successful Wifi import in btnImport_Click.
        Dim strPath As String = System.IO.Path.Combine(Settings.PathProjet, Settings.ImportWifi)
        Dim tabFileName As String() = System.IO.Directory.GetFiles(strPath, "*.XML")
        For Each vFile As String In tabFileName
            Dim foo As Integer = Me.ListWifiFiles.Items.Add(vFile)
        Next

        tabFileName = System.IO.Directory.GetFiles(strPath, "")
        For Each vFile As String In tabFileName
            Me.ListWifiFiles.Items.Add(vFile)
        Next

        cboType.SelectedIndex = 0
        ' Tab indices used throughout: 0 is the single-file import, 1 the Wifi file list, 2 the
        ' shapefile grid. btnImport_Click branches on the same numbers.
        Me.TabControl1.SelectedIndex = 2
    End Sub
#End Region

    ''' <summary>
    ''' Runs the import for the current tab, and each branch shows its own errors in message boxes.
    ''' On tab 0 the form closes after a GPX or shapefile import, while a DXF import and tabs 1 and
    ''' 2 leave it open.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImport.Click
        ' Prefix of the confirmation shown when a shapefile's projection label differs from the
        ' project's.
        Dim strError As String = LocalizedStrings.projectionCoucheDifferenteProjet & Chr(10)
        Select Case Me.TabControl1.SelectedIndex

            Case 0

                ' A blank or stale label fails this check, and only a prompt to choose a file is
                ' shown.
                If Not IO.File.Exists(lblFileName.Text) Then

                    Dim quest As MsgBoxResult = MsgBox(LocalizedStrings.choisirFichierImporter, MsgBoxStyle.Information)

                ElseIf lblFileName.Text.ToLower.EndsWith(".dxf") Then
                    Dim ok As Boolean

                    ' ImportDXF shows its own messages, so its Boolean is not inspected and the
                    ' form stays open afterwards.
                    ok = ImportDXF(lblFileName.Text, _UpperString(cboType.Text))

                Else
                    If lblFileName.Text.ToLower.EndsWith(".shp") Then
                        ' The comparison is between displayed coordinate system names, not codes,
                        ' so two labels that spell the same system differently also prompt.
                        ' Answering No leaves without importing.
                        If LabPRJ.Text <> LabPrjCouche.Text Then
                            If MsgBox(strError, MsgBoxStyle.YesNo, Settings.NORMENIA_Version) = MsgBoxResult.No Then
                                Exit Sub
                            End If
                        End If
                    End If

                    ' The French spelling "Polygone" must match the literal tested in Import_GPX.
                    ' With no radio button checked the string stays empty, and Import_GPX inserts
                    ' nothing yet reports success.
                    Dim strTypeGeometrie As String = ""
                    If Me.radPoint.Checked Then
                        strTypeGeometrie = "Point"
                    ElseIf Me.radPolyligne.Checked Then
                        strTypeGeometrie = "Polyline"
                    ElseIf Me.radPolygone.Checked Then
                        strTypeGeometrie = "Polygone"
                    End If
                    ' The Finally restores the cursor even on the Exit Sub paths inside this Try.
                    Cursor.Current = Cursors.WaitCursor
                    Try
                        If lblFileName.Text.ToLower.EndsWith(".gpx") Then
                            ' SelectedItem is Nothing when cboType has no selection. The resulting
                            ' NullReferenceException lands in the Catch below with the generic
                            ' import-error message.
                            If Not Import_GPX(lblFileName.Text, _UpperString(cboType.SelectedItem.ToString), strTypeGeometrie) Then
                                MsgBox(LocalizedStrings.erreurImportation, MsgBoxStyle.Critical)
                                Exit Sub
                            End If
                        ElseIf lblFileName.Text.ToLower.EndsWith(".shp") Then
                            ' importSHP shows errors raised while reading shapes in its own
                            ' message box instead of throwing them, so the completion message and
                            ' Close still follow in that case.
                            importSHP(lblFileName.Text, _UpperString(cboType.SelectedItem.ToString), strTypeGeometrie)
                        Else
                            MsgBox(LocalizedStrings.choisirFichierGPXShp, MsgBoxStyle.Information)
                            Exit Sub
                        End If

                        MsgBox(LocalizedStrings.operationTerminee, MsgBoxStyle.Information)
                        ' An exception or a failed GPX import keeps the form open for another
                        ' try; otherwise it closes after the message.
                        Me.Close()


                    Catch ex As Exception
                        Dim strExt As String = ""
                        MsgBox(LocalizedStrings.erreurImportation & Chr(10) & ex.Message & Chr(10) & strExt, MsgBoxStyle.Critical)
                    Finally
                        Cursor.Current = Cursors.Default
                    End Try
                End If

            ' Exactly one checked file is processed; more than one, or none, only shows a message.
            ' The loop still walks CheckedItems, but with a single entry it runs once.
            Case 1

                Try
                    If Me.ListWifiFiles.CheckedItems.Count > 1 Then
                        If Settings.UseFrench Then
                            MsgBox(SelectionnezUnSeulFichier, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                        Else
                            Dim quest As MsgBoxResult = MsgBox(SelectOnlyOneFile, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                        End If
                    ElseIf Me.ListWifiFiles.CheckedItems.Count < 1 Then
                        If Settings.UseFrench Then
                            Dim quest As MsgBoxResult = MsgBox(SelectionnerFichier, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                        Else
                            Dim quest As MsgBoxResult = MsgBox(SelectOnlyOneFile, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                        End If
                    Else
                        For i As Integer = 0 To Me.ListWifiFiles.CheckedItems.Count - 1
                            ' A checked .dxf file goes through ImportDXF with the Wifi tab's own
                            ' type combo. On success it is deleted, so it cannot be imported
                            ' twice, and the list is reloaded from the folder, which also drops
                            ' the check mark. Exit Sub then skips the completion message, since
                            ' ImportDXF has already shown its own.
                            If Me.ListWifiFiles.CheckedItems(i).ToString.ToLower.EndsWith(".dxf") Then
                                If (ImportDXF(Me.ListWifiFiles.CheckedItems(i).ToString, _UpperString(Me.cboTypeWifi.Text))) Then
                                    Try
                                        ' A failed delete or listing is reported in a message box
                                        ' only; the imported data stays in the cache either way.
                                        System.IO.File.Delete(Me.ListWifiFiles.CheckedItems(i).ToString)
                                        Dim strPath As String = System.IO.Path.Combine(Settings.PathProjet, Settings.ImportWifi)
                                        Me.ListWifiFiles.Items.Clear()
                                        Dim tabFileName As String() = System.IO.Directory.GetFiles(strPath, "*.XML")
                                        For Each vFile As String In tabFileName

                                            Dim foo As Integer = Me.ListWifiFiles.Items.Add(vFile)
                                        Next

                                        tabFileName = System.IO.Directory.GetFiles(strPath, "")
                                        For Each vFile As String In tabFileName
                                            Me.ListWifiFiles.Items.Add(vFile)
                                        Next

                                    Catch ex As Exception
                                        MsgBox(ex.Message)
                                    End Try

                                End If
                                Exit Sub
                            ElseIf Me.ListWifiFiles.CheckedItems(i).ToString.ToLower.EndsWith(".gpx") Then
                                ' Same radio-button mapping as tab 0, because the GPX path needs a
                                ' geometry kind while the DXF path reads it from the file.
                                Dim strTypeGeometrie As String = ""
                                If Me.radPoint.Checked Then
                                    strTypeGeometrie = "Point"
                                ElseIf Me.radPolyligne.Checked Then
                                    strTypeGeometrie = "Polyline"
                                ElseIf Me.radPolygone.Checked Then
                                    strTypeGeometrie = "Polygone"
                                End If

                                ' Import_GPX returns False when an insert fails; the file is then
                                ' kept and no error appears here. An empty GPX instead throws and
                                ' reaches this case's Catch. In both non-throwing outcomes the
                                ' completion message below is shown.
                                If (Import_GPX(Me.ListWifiFiles.CheckedItems(i).ToString, _UpperString(Me.cboTypeWifi.Text), strTypeGeometrie)) Then
                                    Try
                                        System.IO.File.Delete(Me.ListWifiFiles.CheckedItems(i).ToString)
                                        Dim strPath As String = System.IO.Path.Combine(Settings.PathProjet, Settings.ImportWifi)
                                        Me.ListWifiFiles.Items.Clear()
                                        Dim tabFileName As String() = System.IO.Directory.GetFiles(strPath, "*.XML")
                                        For Each vFile As String In tabFileName

                                            Dim foo As Integer = Me.ListWifiFiles.Items.Add(vFile)
                                        Next

                                        tabFileName = System.IO.Directory.GetFiles(strPath, "")
                                        For Each vFile As String In tabFileName
                                            Dim foo As Integer = Me.ListWifiFiles.Items.Add(vFile)
                                        Next


                                    Catch ex As Exception
                                        Dim quest As MsgBoxResult = MsgBox(ex.Message)
                                    End Try

                                End If
                            End If

                        Next
                        ' Also reached when the checked file is neither .dxf nor .gpx, in which
                        ' case nothing was imported.
                        MsgBox(LocalizedStrings.operationTerminee, MsgBoxStyle.Information)
                    End If


                Catch ex As Exception
                    Dim strExt As String = ""
                    Dim quest As MsgBoxResult = MsgBox(LocalizedStrings.erreurImportation & Chr(10) & ex.Message & Chr(10) & strExt, MsgBoxStyle.Critical)
                End Try

            ' Row 0 of GrdShpToImp is the header, so a count of 1 means no file rows, and the user
            ' is asked to add some.
            Case 2

                Try

                    If Me.GrdShpToImp.Rows.Count > 1 Then


                        For i As Integer = 1 To Me.GrdShpToImp.Rows.Count - 1
                            ' Column 1 holds the shapefile path and column 2 the type label chosen
                            ' in the grid's combo. The literal 2 reaches importSHP as the text
                            ' "2"; the geometry branch there comes from the shapefile's own type,
                            ' so this argument does not choose it. Errors that importSHP catches
                            ' itself do not stop the later rows.
                            importSHP(Me.GrdShpToImp(i, 1).ToString, _UpperString(Me.GrdShpToImp(i, 2).ToString), 2)
                        Next
                        Dim quest As MsgBoxResult = MsgBox(LocalizedStrings.operationTerminee, MsgBoxStyle.Information)
                    Else
                        Dim quest As MsgBoxResult = MsgBox(LocalizedStrings.ajouterElementListe, MsgBoxStyle.Information)
                    End If
                Catch ex As Exception
                    Dim strExt As String = ""
                    Dim quest As MsgBoxResult = MsgBox(LocalizedStrings.erreurImportation & Chr(10) & ex.Message & Chr(10) & strExt, MsgBoxStyle.Critical)
                End Try

        End Select
    End Sub

    ''' <summary>
    ''' Maps a combo label to the type value written into colTypeObjet, ignoring case: "réseau de
    ''' gaz" and "Réseau de Gaz" both give "RESEAU_GAZ". A label with no match, such as the grid
    ''' default "Zone_Boisee", comes back unchanged with its original casing.
    ''' </summary>
    Private Function _UpperString(ByVal items As String) As String

        Dim str As String

        str = items.ToUpper

        If str = "Fond de Carte 50k".ToUpper Then
            _UpperString = "FOND_50K"

        ElseIf str = "Limite de zone boisée".ToUpper Then
            _UpperString = "ZONE_BOISEE"

        ElseIf str = "Reservoir".ToUpper Then
            _UpperString = "RESERVOIR"


        ElseIf str = "Voie ferrée rapide".ToUpper Then
            _UpperString = "VOIE_FERREE"


        ElseIf str = "Tour - Pylone".ToUpper Then
            _UpperString = "T_PYLONE"


        ElseIf str = "Limite de zone urbanisée".ToUpper Then
            _UpperString = "ZONE_URBANISEE"


        ElseIf str = "Réseau d'eau".ToUpper Then
            _UpperString = "RESEAU_EAU"

        ElseIf str = "Réseau Eléctrique".ToUpper Then
            _UpperString = "RESEAU_ELECTRIQUE"


        ElseIf str = "Réseau de Gaz".ToUpper Then
            _UpperString = "RESEAU_GAZ"

        ElseIf str = "Edificiant".ToUpper Then
            _UpperString = "Zone_Boisee"

        ElseIf str = "Réseau de hydrocarbure".ToUpper Then
            _UpperString = "Réseau de hydrocarbure"


        ElseIf str = "Réseau téléphonique".ToUpper Then
            _UpperString = "RESEAU_TELEPHON"

        ElseIf str = "Réseau Cable électrique".ToUpper Then
            _UpperString = "RESEAU_Cable_ELE"

        ElseIf str = "Vignette".ToUpper Then
            _UpperString = "VIGNETTE"

        ElseIf str = "Point d'intêrêt".ToUpper Then
            _UpperString = "POINT_INTERET"


        ElseIf str = "Arbre".ToUpper Then
            _UpperString = "ARBRE"


        ElseIf str = "Limite d'abattage 7m".ToUpper Then
            _UpperString = "LIMITE_AB_7M"


        ElseIf str = "Foret".ToUpper Then
            _UpperString = "FORET"

        Else
            _UpperString = items
        End If

    End Function
#Region "Importation Export"

    ''' <summary>
    ''' Reads the points of a GPX file into coordinates and stores them as points, as one line or as
    ''' one polygon, according to strTypeGeometrie. An empty result list throws before the Try and
    ''' so reaches the caller; any exception from the reading loop or the inserts becomes False.
    ''' </summary>
    Private Function Import_GPX(ByVal strGpxPath As String, ByVal strDestinationFeatureSourceName As String, ByVal strTypeGeometrie As String) As Boolean

        ' Only the first DataTable of the returned list is read, so only its rows are imported.
        Dim gpxPoints As ArrayList = GpxControl.GpxControl.GetAllGpxPoint(strGpxPath, 0, "")
        If gpxPoints.Count = 0 Then
            Throw New Exception(LocalizedStrings.fichierGPXVide)
        End If
        Dim dtPoints As DataTable = CType(gpxPoints(0), DataTable)
        Dim thevertices As New List(Of Coordinate)
        Dim thepolyline As New Polyline
        Try
            PBar1.Maximum = dtPoints.Rows.Count
            PBar1.Value = 0
            PBar1.Visible = True

            For Each row As DataRow In dtPoints.Rows
                ' The first value read becomes the Y of the coordinate and the second the X; the
                ' Insert helpers then pass each coordinate through FromGps. CDbl throws on DBNull
                ' or non-numeric text, which makes the function return False.
                Dim thevertice() As Double = New Double() {CDbl(row("")), CDbl(row(""))}
                Dim theCoordinate As New Coordinate(thevertice(1), thevertice(0))
                thevertices.Add(theCoordinate)
                Try
                    ' ProgressBar.Value throws when set above Maximum, so the increment is
                    ' guarded. Any other failure is ignored, so a progress problem does not stop
                    ' the read.
                    If PBar1.Value < PBar1.Maximum Then
                        PBar1.Value += 1
                    End If
                Catch ex As Exception
                End Try
            Next

            ' A value other than these three literals inserts nothing and still returns True.
            If strTypeGeometrie = "Point" Then
                InsertInPoint(thevertices, strDestinationFeatureSourceName)
            ElseIf strTypeGeometrie = "Polyline" Then
                InsertInLinePolyline(thevertices, strDestinationFeatureSourceName)
            ElseIf strTypeGeometrie = "Polygone" Then
                InsertInLinePolygone(thevertices, strDestinationFeatureSourceName)
            End If
            ' Assigning the function name sets the return value; the Finally then hides and resets
            ' the bar on both outcomes.
            Import_GPX = True
        Catch ex As Exception
            Import_GPX = False
        Finally
            PBar1.Value = 0
            PBar1.Visible = False
        End Try
    End Function

    ''' <summary>
    ''' Imports one shapefile. Its file name, upper-cased and prefixed with "T" when the second
    ''' character is a digit, is looked up as a feature source. If one exists, ImportShape copies
    ''' shapes and matching attributes into it; otherwise the shapes go into the shared colFSObjet
    ''' or colFSObjetShapeFile sources, with strDestinationFeatureSourceName as the type value.
    ''' </summary>
    Private Sub importSHP(ByVal strShpPath As String, ByVal strDestinationFeatureSourceName As String, ByVal strTypeGeometrie As String)

        Dim strToUpper As String = System.IO.Path.GetFileNameWithoutExtension(strShpPath).ToUpper
        ' Example: "A1ROUTE.shp" gives "A1ROUTE", whose second character "1" is numeric, so the
        ' name looked up is "TA1ROUTE"; "ROUTES.shp" stays "ROUTES". A one-character name makes
        ' Substring throw ArgumentOutOfRangeException.
        If IsNumeric(strToUpper.Substring(1, 1)) Then
            strToUpper = "T" & strToUpper
        End If

        If ControlFS(strToUpper) Then
            ' The argument order differs from this method's: the type value goes into
            ' ImportShape's gethem, and the derived name becomes its destination feature source.
            ImportShape(strShpPath, strDestinationFeatureSourceName, strTypeGeometrie, strToUpper)
        Else

            Dim p As New MapWinGIS.Shapefile
            Dim ok As Boolean = p.Open(strShpPath, Nothing)
            Dim thevertices As New List(Of Coordinate)


            Dim projectionS As New MapWinGIS.GeoProjection
            ' The target projection for Reproject is built from the cache's own coordinate system
            ' string, so SpatialReference must not be Nothing here.
            Dim okProjection As Boolean = projectionS.ImportFromAutoDetect(mMobileCache.SpatialReference.CoordinateSystemString)

            Dim Bcounter As Integer = 0
            Dim SHPReproject As New MapWinGIS.Shapefile
            ' Factory codes 2953 and 0 use the shapes as read; any other code reprojects the whole
            ' shapefile to the cache projection. The later loops read from SHPReproject in every
            ' case.
            Select Case mMobileCache.SpatialReference.FactoryCode
                Case 2953
                    SHPReproject = p

                Case 0
                    SHPReproject = p

                Case Else
                    SHPReproject = p.Reproject(projectionS, p.NumShapes)
            End Select

            ' Maximum is the number of shapes. In the point branch, which steps once per point,
            ' the guarded increment simply stops at Maximum when shapes hold more than one point.
            PBar1.Visible = True
            PBar1.Maximum = SHPReproject.NumShapes
            PBar1.Value = 0
            Try
                Try
                    ' Every point of every shape is gathered into one list and inserted at the end
                    ' by InsertByShapeFile, as geometry-only point rows in colFSObjet. Bcounter is
                    ' not advanced in this branch, so _firstCoordinate is rewritten for each point
                    ' and ends at the last one.
                    If SHPReproject.ShapefileType = MapWinGIS.ShpfileType.SHP_POINT Then '1 'POINT geometrie
                        For j As Integer = 0 To SHPReproject.NumShapes - 1
                            For L As Integer = 0 To SHPReproject.Shape(j).numPoints - 1

                                Dim pshp As MapWinGIS.Point = SHPReproject.Shape(j).Point(L)
                                Dim xs As Double = pshp.x
                                Dim ys As Double = pshp.y
                                If Bcounter = 0 Then

                                    _firstCoordinate = New Coordinate
                                    _firstCoordinate.X = pshp.x
                                    _firstCoordinate.Y = pshp.y
                                End If
                                thevertices.Add(New Coordinate(xs, ys))

                                If PBar1.Value < PBar1.Maximum Then
                                    PBar1.Value += 1
                                End If
                            Next

                        Next

                        Call InsertByShapeFile(thevertices, strDestinationFeatureSourceName)
                    ElseIf SHPReproject.ShapefileType = MapWinGIS.ShpfileType.SHP_POLYLINE Then '3
                        For j As Integer = 0 To SHPReproject.NumShapes - 1

                            ' Taken from the first shape only, because Bcounter grows after each
                            ' shape: the first line's center becomes _firstCoordinate.
                            If Bcounter = 0 Then
                                _firstCoordinate = New Coordinate
                                _firstCoordinate.X = SHPReproject.Shape(j).Center.x
                                _firstCoordinate.Y = SHPReproject.Shape(j).Center.y

                            End If

                            Dim ook As Boolean
                            Dim buffer As Object
                            Dim bufferBuffer() As Byte

                            ' ExportToBinary fills buffer with the shape in Esri binary form, and
                            ' the implicit cast to Byte() lets the same bytes feed the ArcGIS
                            ' Mobile geometries.
                            ook = SHPReproject.Shape(j).ExportToBinary(buffer)
                            bufferBuffer = buffer

                            Dim thepolyline As New Polyline
                            thepolyline.ImportFromEsriShape(bufferBuffer)

                            ' Each shapefile line becomes its own saved row in colFSObjetShapeFile
                            ' with the type value. Insert_Multipoint rethrows failures, which the
                            ' Catch below turns into a message that stops the remaining shapes;
                            ' lines already inserted stay saved.
                            Call Insert_Multipoint(bufferBuffer, strDestinationFeatureSourceName)

                            If PBar1.Value < PBar1.Maximum Then
                                PBar1.Value += 1
                            End If

                            Bcounter += 1
                        Next

                    ElseIf SHPReproject.ShapefileType = MapWinGIS.ShpfileType.SHP_POLYGON Then '5 'Polygone
                        ' Polygons follow the same pattern as lines: the first shape's centroid
                        ' becomes _firstCoordinate, and each shape gets one InsertInPolygone call,
                        ' hence one saved row in colFSObjet.
                        For j As Integer = 0 To SHPReproject.NumShapes - 1

                            If Bcounter = 0 Then

                                _firstCoordinate = New Coordinate
                                _firstCoordinate.X = SHPReproject.Shape(j).Centroid.x
                                _firstCoordinate.Y = SHPReproject.Shape(j).Centroid.y

                            End If
                            Dim ook As Boolean
                            Dim buffer As Object
                            Dim bufferBuffer() As Byte

                            ook = SHPReproject.Shape(j).ExportToBinary(buffer)
                            bufferBuffer = buffer

                            Dim polygone As New Polygon
                            polygone.ImportFromEsriShape(bufferBuffer)

                            Call InsertInPolygone(bufferBuffer, strDestinationFeatureSourceName)

                            If PBar1.Value < PBar1.Maximum Then
                                PBar1.Value += 1
                            End If
                            Bcounter += 1
                        Next

                    Else
                        ' Any other shapefile type is reported with its type name, and nothing is
                        ' inserted.
                        If Settings.UseFrench Then
                            Dim quest As MsgBoxResult = MsgBox(GeometryFS & SHPReproject.ShapefileType.ToString & ChangerShp, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                        Else
                            Dim quest As MsgBoxResult = MsgBox(GeometryShp & SHPReproject.ShapefileType.ToString & ChangerShp, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                        End If
                    End If

                Catch ex As Exception
                    Dim quest As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                End Try
            Finally
                PBar1.Visible = False
                PBar1.Value = 0
                ' The Finally closes the opened shapefile p on every path through the Try,
                ' including after a caught error.
                p.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds one line feature in colFSObjetShapeFile from an Esri shape buffer. Any failure is
    ''' passed on to the caller, and the Finally block releases the table and forces a collection.
    ''' </summary>
    Private Sub Insert_Multipoint(ByVal bytAff() As Byte, ByVal strDestinationFeatureSourceName As String)

        Dim oFeature As FeatureDataTable
        Dim oRowF As FeatureDataRow
        Dim invol_multipoint As Polyline
        Dim m As Integer
        oFeature = mMobileCache.FeatureSources(colFSObjetShapeFile).GetDataTable
        oRowF = oFeature.NewRow
        Try
            ' The row is added to the table before its geometry is built, so if the Esri import
            ' below throws, nothing has been saved yet.
            oFeature.Rows.Add(oRowF)
            Dim myMultiPoint As New Polyline
            myMultiPoint.ImportFromEsriShape(bytAff)
            invol_multipoint = New Polyline

            ' Every part's coordinates are appended to one path, so a multi-part line becomes one
            ' continuous line. Example: parts (0,0)-(1,0) and (5,5)-(6,5) give a single
            ' four-vertex line, with an extra segment from (1,0) to (5,5).
            For m = 0 To myMultiPoint.PartCount - 1
                For Each myPoint As Coordinate In myMultiPoint.Parts(m)
                    invol_multipoint.AddCoordinate(myPoint)
                Next
            Next
            oRowF.Geometry = invol_multipoint

            ' IndexOf gives -1 for a missing column, and with the test > 0 a type column at
            ' position 0 is also left unset. The other Insert helpers use the same test;
            ' InsertWaypointBuffer tests > -1.
            If oFeature.FeatureSource.Columns.IndexOf(colTypeObjet) > 0 Then
                oRowF(colTypeObjet) = strDestinationFeatureSourceName
            End If
            ' SaveInFeatureSource writes the new row to the cache before AcceptChanges marks the
            ' table's rows as unchanged.
            oFeature.SaveInFeatureSource()

            oFeature.AcceptChanges()

        Catch ex As Exception
            Throw
        Finally
            oFeature = Nothing
            oRowF = Nothing
            GC.Collect()

        End Try

    End Sub

    ''' <summary>
    ''' Adds one point row per coordinate to colFSObjet, with only geometry set. Coordinates are
    ''' taken as given, without FromGps, so callers must pass values already in the cache's
    ''' projection. One SaveInFeatureSource stores all rows after the loop; an empty list adds and
    ''' saves nothing.
    ''' </summary>
    Private Sub InsertByShapeFile(ByVal thevertices As List(Of Coordinate), ByVal ldrName As String)
        Dim oFeature As FeatureDataTable
        Dim oRowF As FeatureDataRow

        oFeature = mMobileCache.FeatureSources(colFSObjet).GetDataTable

        For Each vert As Coordinate In thevertices

            oRowF = oFeature.NewRow
            oFeature.Rows.Add(oRowF)
            Dim vid As New Point(vert)
            oRowF.Geometry = vid
        Next
        Dim iNbr As Integer = oFeature.SaveInFeatureSource()


    End Sub

    ''' <summary>
    ''' Stores GPS vertices as separate point rows in colFSObjet, each converted with FromGps and
    ''' tagged with ldrName in the type column when it exists. Rows are saved together after the
    ''' loop. Any exception is rethrown to Import_GPX, which turns it into False, and the bar is
    ''' reset either way.
    ''' </summary>
    Private Sub InsertInPoint(ByVal thevertices As List(Of Coordinate), ByVal ldrName As String)
        Dim oFeature As FeatureDataTable
        Dim oRowF As FeatureDataRow

        oFeature = mMobileCache.FeatureSources(colFSObjet).GetDataTable

        Try
            PBar1.Maximum = thevertices.Count
            PBar1.Value = 0
            PBar1.Visible = True

            For Each item As Coordinate In thevertices

                oRowF = oFeature.NewRow
                oFeature.Rows.Add(oRowF)
                If oFeature.FeatureSource.Columns.IndexOf(colTypeObjet) > 0 Then
                    oRowF(colTypeObjet) = ldrName

                End If

                ' FromGps converts the GPS coordinate into the cache's spatial reference. The loop
                ' variable is reassigned, so the converted value is the one used for the point.
                item = oFeature.FeatureSource.MobileCache.SpatialReference.FromGps(item)
                Dim vid As New Point(item)
                oRowF.Geometry = vid

                Try
                    If PBar1.Value < PBar1.Maximum Then
                        PBar1.Value += 1
                    End If
                Catch ex As Exception
                End Try
            Next
            Dim iNbr As Integer = oFeature.SaveInFeatureSource()

        Catch ex As Exception
            Throw
        Finally
            PBar1.Value = 0
            PBar1.Visible = False
        End Try

    End Sub
    ''' <summary>
    ''' Builds one line in colFSObjetShapeFile from the coordinates as given, without FromGps;
    ''' importSHP1 calls it once per shapefile record. There is no Try here, so errors reach the
    ''' caller.
    ''' </summary>
    Private Sub InsertInPolyline(ByVal thevertices As List(Of Coordinate), ByVal ldrName As String)
        Dim oFeature As FeatureDataTable
        Dim oRowF As FeatureDataRow

        oFeature = mMobileCache.FeatureSources(colFSObjetShapeFile).GetDataTable
        oRowF = oFeature.NewRow
        oFeature.Rows.Add(oRowF)

        Dim thepolyline As New Polyline


        ' Coordinates are added in list order, so all parts gathered by the caller become one
        ' path.
        For Each item As Coordinate In thevertices
            thepolyline.AddCoordinate(item)
        Next
        If oFeature.FeatureSource.Columns.IndexOf(colTypeObjet) > 0 Then
            oRowF(colTypeObjet) = ldrName
        End If
        oRowF.Geometry = thepolyline
        Dim iNbr As Integer = oFeature.SaveInFeatureSource()



    End Sub

    ''' <summary>
    ''' Turns one Esri polygon buffer into a row in colFSObjet with the type value; importSHP and
    ''' ImportDXF call it once per polygon. Exceptions reach the caller, which shows them.
    ''' </summary>
    Private Sub InsertInPolygone(ByVal buffer() As Byte, ByVal ldrName As String)

        Dim oFeature As FeatureDataTable
        Dim oRowF As FeatureDataRow

        oFeature = mMobileCache.FeatureSources(colFSObjet).GetDataTable

        oRowF = oFeature.NewRow
        oFeature.Rows.Add(oRowF)
        Dim thepolygone As New Polygon
        ' ImportFromEsriShape takes the byte array produced by MapWinGIS ExportToBinary or read
        ' from the database column, so no coordinate conversion happens here.
        thepolygone.ImportFromEsriShape(buffer)

        If oFeature.FeatureSource.Columns.IndexOf(colTypeObjet) > 0 Then
            oRowF(colTypeObjet) = ldrName

        End If
        oRowF.Geometry = thepolygone
        Dim iNbr As Integer = oFeature.SaveInFeatureSource()


    End Sub

    ''' <summary>
    ''' GPS vertices become one line feature in colFSObjetShapeFile after FromGps conversion. Errors
    ''' are passed on to the caller and the bar is reset.
    ''' </summary>
    Private Sub InsertInLinePolyline(ByVal thevertices As List(Of Coordinate), ByVal ldrName As String)
        Dim oFeature As FeatureDataTable
        Dim oRowF As FeatureDataRow

        oFeature = mMobileCache.FeatureSources(colFSObjetShapeFile).GetDataTable
        oRowF = oFeature.NewRow
        oFeature.Rows.Add(oRowF)

        ' Maximum equals the vertex count, so one step per vertex fills the bar exactly.
        PBar1.Maximum = thevertices.Count
        PBar1.Value = 0
        PBar1.Visible = True
        Dim thepolyline As Polyline
        Try
            thepolyline = New Polyline
            For Each item As Coordinate In thevertices
                item = oFeature.FeatureSource.MobileCache.SpatialReference.FromGps(item)
                thepolyline.AddCoordinate(item)
                Try
                    If PBar1.Value < PBar1.Maximum Then
                        PBar1.Value += 1
                    End If
                Catch ex As Exception
                End Try
            Next
            If oFeature.FeatureSource.Columns.IndexOf(colTypeObjet) > 0 Then
                oRowF(colTypeObjet) = ldrName
            End If
            oRowF.Geometry = thepolyline
            Dim iNbr As Integer = oFeature.SaveInFeatureSource()

        Catch ex As Exception
            Throw
        Finally
            PBar1.Value = 0
            PBar1.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' Used by importSHP1: all vertices of one shapefile record, from every part, go into a single
    ''' Polygon in colFSObjet, taken as given without FromGps. The type column is set when it is
    ''' present at an index above 0.
    ''' </summary>
    Private Sub InsertPolygoneByShape(ByVal thevertices As List(Of Coordinate), ByVal ldrName As String)
        Dim oFeature As FeatureDataTable
        Dim oRowF As FeatureDataRow

        oFeature = mMobileCache.FeatureSources(colFSObjet).GetDataTable
        oRowF = oFeature.NewRow
        oFeature.Rows.Add(oRowF)

        Dim thepolygone As New Polygon

        For Each item As Coordinate In thevertices
            thepolygone.AddCoordinate(item)
        Next
        If oFeature.FeatureSource.Columns.IndexOf(colTypeObjet) > 0 Then
            oRowF(colTypeObjet) = ldrName
        End If
        oRowF.Geometry = thepolygone
        oFeature.SaveInFeatureSource()

    End Sub

    ''' <summary>
    ''' GPS vertices, each passed through FromGps, form one polygon in colFSObjet tagged with
    ''' ldrName, keeping the GPX order as the ring order. Errors are rethrown to Import_GPX, and the
    ''' bar is reset.
    ''' </summary>
    Private Sub InsertInLinePolygone(ByVal thevertices As List(Of Coordinate), ByVal ldrName As String)
        Dim oFeature As FeatureDataTable
        Dim oRowF As FeatureDataRow

        oFeature = mMobileCache.FeatureSources(colFSObjet).GetDataTable
        oRowF = oFeature.NewRow
        oFeature.Rows.Add(oRowF)

        PBar1.Maximum = thevertices.Count
        PBar1.Value = 0
        PBar1.Visible = True
        Dim thepolygone As Polygon
        Try
            thepolygone = New Polygon
            For Each item As Coordinate In thevertices
                item = oFeature.FeatureSource.MobileCache.SpatialReference.FromGps(item)
                thepolygone.AddCoordinate(item)
                Try
                    If PBar1.Value < PBar1.Maximum Then
                        PBar1.Value += 1
                    End If
                Catch ex As Exception
                End Try
            Next
            If oFeature.FeatureSource.Columns.IndexOf(colTypeObjet) > 0 Then
                oRowF(colTypeObjet) = ldrName
            End If
            oRowF.Geometry = thepolygone
            Dim iNbr As Integer = oFeature.SaveInFeatureSource()


        Catch ex As Exception
            Throw
        Finally
            PBar1.Value = 0
            PBar1.Visible = False
        End Try



    End Sub

    ''' <summary>
    ''' True when any feature source of the cache has the given name, compared without case, so
    ''' "routes" matches "ROUTES". The first match ends the scan.
    ''' </summary>
    Private Function ControlFS(ByVal MyeMributable As String) As Boolean

        Dim oFeature As FeatureDataTable
        oFeature = mMobileCache.FeatureSources(colFSObjetShapeFile).GetDataTable

        If Not (mMobileCache Is Nothing) Then
            For k As Integer = 0 To mMobileCache.FeatureSources.Count - 1
                If mMobileCache.FeatureSources(k).Name.ToUpper = MyeMributable.ToUpper Then
                    Return True
                End If
            Next
        End If
        Return False

    End Function

    ''' <summary>
    ''' Copies a shapefile into the existing feature source named strDestinationFeatureSourceName,
    ''' taking each row's attribute values from shapefile fields with the same column name; gethem
    ''' is the type value. All rows of a branch are saved in one SaveInFeatureSource after its loop,
    ''' so an error part way through shows a message and leaves that batch unsaved.
    ''' </summary>
    Private Sub ImportShape(ByVal strShapeFileName As String, ByVal gethem As String, ByVal strType As String, ByVal strDestinationFeatureSourceName As String)

        Dim shapefile As New MapWinGIS.Shapefile
        Dim ok As Boolean = shapefile.Open(strShapeFileName, Nothing)

        Dim thevertices As New List(Of Coordinate)


        Dim projectionS As New MapWinGIS.GeoProjection
        Dim okProjection As Boolean = projectionS.ImportFromAutoDetect(mMobileCache.SpatialReference.CoordinateSystemString)

        Dim Bcounter As Integer = 0
        Dim SHPReproject As New MapWinGIS.Shapefile
        Select Case mMobileCache.SpatialReference.FactoryCode
            Case 2953

                SHPReproject = shapefile
            Case 0
                SHPReproject = shapefile
            Case Else

                SHPReproject = shapefile.Reproject(projectionS, shapefile.NumShapes)
        End Select

        Dim oFeature As FeatureDataTable

        ' When the table comes back as Nothing, the shapefile is closed and the import ends
        ' without a message.
        oFeature = mMobileCache.FeatureSources(strDestinationFeatureSourceName).GetDataTable
        If oFeature Is Nothing Then
            shapefile.Close()
            Exit Sub
        End If

        PBar1.Visible = True
        PBar1.Maximum = SHPReproject.NumShapes
        PBar1.Value = 0
        Try

            If SHPReproject.ShapefileType = MapWinGIS.ShpfileType.SHP_POINT Then '1 'POINT geometrie
                For j As Integer = 0 To SHPReproject.NumShapes - 1
                    For L As Integer = 0 To SHPReproject.Shape(j).numPoints - 1
                        Dim Pshp As MapWinGIS.Point = SHPReproject.Shape(j).Point(L)
                        Dim _xs As Double = Pshp.x
                        Dim _ys As Double = Pshp.y
                        ' Bcounter does not change in this branch, so _firstCoordinate is
                        ' rewritten for every point, and the Point built from it below is the
                        ' current shapefile point.
                        If Bcounter = 0 Then
                            _firstCoordinate = New Coordinate
                            _firstCoordinate.X = Pshp.x
                            _firstCoordinate.Y = Pshp.y
                        End If

                        Dim oRowF As FeatureDataRow = oFeature.NewRow
                        oFeature.Rows.Add(oRowF)

                        Dim vid As New Point(_firstCoordinate)
                        oRowF.Geometry = vid

                        ' FieldIndexByName gives -1 for a field that does not exist. Example: a
                        ' column "NOM" and a shapefile field "NOM" at index 3 give CellValue(3,
                        ' j). All points of a multi-point shape get the same values, because they
                        ' come from shape j.
                        For h As Integer = 0 To oFeature.Columns.Count - 1

                            ' Shapefile fields found by column name are copied, except into the
                            ' FID column.
                            If SHPReproject.FieldIndexByName(oFeature.Columns(h).ColumnName) > -1 Then
                                If h <> oFeature.FidColumnIndex Then
                                    oRowF(oFeature.Columns(h).ColumnName) = SHPReproject.CellValue(SHPReproject.FieldIndexByName(oFeature.Columns(h).ColumnName), j)

                                End If

                            End If


                        Next


                        If PBar1.Value < PBar1.Maximum Then
                            PBar1.Value += 1

                        End If
                    Next

                Next

                ' One save for the whole point batch, after every shape has been added.
                Dim iNbr As Integer = oFeature.SaveInFeatureSource()


            ElseIf SHPReproject.ShapefileType = MapWinGIS.ShpfileType.SHP_POLYLINE Then '3
                For j As Integer = 0 To SHPReproject.NumShapes - 1

                    Dim buffer As Object
                    Dim bufferBuffer() As Byte
                    ' The shape is exported to Esri bytes and read back as an ArcGIS Mobile
                    ' Polyline; unlike Insert_Multipoint, no merging of parts is done here.
                    Dim shape = SHPReproject.Shape(j)
                    Dim ook As Boolean = shape.ExportToBinary(buffer)
                    bufferBuffer = buffer
                    Dim thepolyline As New Polyline
                    thepolyline.ImportFromEsriShape(bufferBuffer)

                    Dim oRowF As FeatureDataRow = oFeature.NewRow
                    oFeature.Rows.Add(oRowF)

                    oRowF.Geometry = thepolyline

                    ' Only this branch writes gethem into the type column; in the point and
                    ' polygon branches that column gets a value only if the shapefile has a field
                    ' of the same name. Here the attribute loop runs afterwards, so such a field
                    ' overrides gethem.
                    If oFeature.FeatureSource.Columns.IndexOf(colTypeObjet) > 0 Then
                        oRowF(colTypeObjet) = gethem

                    End If

                    For h As Integer = 0 To oFeature.Columns.Count - 1

                        If SHPReproject.FieldIndexByName(oFeature.Columns(h).ColumnName) > -1 Then
                            If h <> oFeature.FidColumnIndex Then
                                oRowF(oFeature.Columns(h).ColumnName) = SHPReproject.CellValue(SHPReproject.FieldIndexByName(oFeature.Columns(h).ColumnName), j)

                            End If

                        End If


                    Next


                    If PBar1.Value < PBar1.Maximum Then
                        PBar1.Value += 1

                    End If
                    Bcounter += 1
                Next

                Dim iNbr As Integer = oFeature.SaveInFeatureSource()

            ElseIf SHPReproject.ShapefileType = MapWinGIS.ShpfileType.SHP_POLYGON Then '5 'Polygone
                For j As Integer = 0 To SHPReproject.NumShapes - 1

                    If Bcounter = 0 Then

                        _firstCoordinate = New Coordinate
                        _firstCoordinate.X = SHPReproject.Shape(j).Centroid.x
                        _firstCoordinate.Y = SHPReproject.Shape(j).Centroid.y

                    End If

                    Dim buffer As Object
                    Dim bufferBuffer() As Byte
                    Dim thepolygon As Polygon
                    Dim ook As Boolean = SHPReproject.Shape(j).ExportToBinary(buffer)
                    bufferBuffer = buffer

                    thepolygon = New Polygon
                    thepolygon.ImportFromEsriShape(bufferBuffer)

                    Dim oRowF As FeatureDataRow = oFeature.NewRow
                    oFeature.Rows.Add(oRowF)

                    oRowF.Geometry = thepolygon

                    For h As Integer = 0 To oFeature.Columns.Count - 1

                        If SHPReproject.FieldIndexByName(oFeature.Columns(h).ColumnName) > -1 Then
                            If h <> oFeature.FidColumnIndex Then
                                ' tmp.ToString runs before the assignment, so a cell value of
                                ' Nothing raises NullReferenceException here. The Catch then shows
                                ' it, and the polygon batch is not saved.
                                Dim tmp = SHPReproject.CellValue(SHPReproject.FieldIndexByName(oFeature.Columns(h).ColumnName), j)

                                Dim strdds As String = tmp.ToString
                                oRowF(oFeature.Columns(h).ColumnName) = SHPReproject.CellValue(SHPReproject.FieldIndexByName(oFeature.Columns(h).ColumnName), j)

                            End If

                        End If


                    Next


                    If PBar1.Value < PBar1.Maximum Then
                        PBar1.Value += 1
                    End If
                    Bcounter += 1
                Next
                Dim iNbr As Integer = oFeature.SaveInFeatureSource()
            Else

                If Settings.UseFrench Then
                    Dim quest As MsgBoxResult = MsgBox(GeometryFS & SHPReproject.ShapefileType.ToString & ChangerShp, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                Else
                    Dim quest As MsgBoxResult = MsgBox(GeometryShp & SHPReproject.ShapefileType.ToString & ChangerShp, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                End If
            End If


        Catch ex As Exception
            Dim quest As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, Settings.NORMENIA_Version)
        Finally
            PBar1.Visible = False
            PBar1.Value = 0
            ' The Finally runs after the Catch, so the bar is hidden and the opened file closed
            ' whether or not an error was shown.
            shapefile.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Reads a shapefile through ArcViewShapeFileDLL instead of MapWinGIS, choosing the path by
    ''' strtype rather than by the file's own type. Points go into one list for InsertByShapeFile.
    ''' For lines and polygons, each record's vertices are gathered and inserted as one feature, and
    ''' the list is renewed before MoveNext.
    ''' </summary>
    Private Sub importSHP1(ByVal strShapeFileName As String, ByVal strDestinationFeatureSourceName As String, ByVal strtype As String)

        Dim ArcShape As New ArcViewShapeFileDLL.ShapeFiles
        Dim thevertices As New List(Of Coordinate)
        If strtype = "Point" Then

            With ArcShape


                .ReadDataOnMove = True
                .OpenShape(strShapeFileName, 0, 0)


                Dim iParts As Integer
                Dim iVertices As Integer

                For iParts = 0 To (.Parts.Count - 1)

                    For iVertices = 0 To (.Vertices.Count - 1)

                        With .Vertices(iVertices)
                            Dim xs As Double = .X_Cord
                            Dim ys As Double = .Y_Cord

                            thevertices.Add(New Coordinate(xs, ys))

                        End With

                    Next
                Next
                Call InsertByShapeFile(thevertices, strDestinationFeatureSourceName)

            End With
        ElseIf strtype = "Polyline" Then

            With ArcShape



                .ReadDataOnMove = True
                .OpenShape(strShapeFileName, 0, 0)


                Dim iParts As Integer
                Dim iVertices As Integer

                Dim TotalRecord As Integer = .RecordCount


                For _n As Integer = 1 To TotalRecord

                    ' Parts are indexed from 1 here, and vertex ranges come from each part's
                    ' Begins and Ends, so only the vertices of the current record are visited.
                    For iParts = 1 To (.Parts.Count)

                        MsgBox(.Parts.Item(iParts).PartType.ToString)

                        ' Only parts whose PartType is 4 contribute vertices; a record with no
                        ' such part still calls InsertInPolyline, with an empty list.
                        If .Parts.Item(iParts).PartType = 4 Then


                            For iVertices = .Parts.Item(iParts).Begins To .Parts.Item(iParts).Ends


                                With .Vertices(iVertices)
                                    Dim xs As Double = .X_Cord
                                    Dim ys As Double = .Y_Cord

                                    thevertices.Add(New Coordinate(xs, ys))

                                End With

                            Next

                        End If


                    Next

                    InsertInPolyline(thevertices, strDestinationFeatureSourceName)
                    ' A fresh list per record keeps one record's vertices out of the next feature.
                    thevertices = New List(Of Coordinate)

                    .MoveNext()
                Next


            End With

        ElseIf strtype = "Polygone" Then

            With ArcShape


                .ReadDataOnMove = True


                .OpenShape(strShapeFileName, 0, 0)

                Dim iPart As Integer
                Dim iVertices As Integer

                Dim TotalRecord As Integer = .RecordCount

                For _n As Integer = 1 To TotalRecord
                    ' Every part of the record goes into the same vertex list, so separate rings
                    ' end up joined into one ring by InsertPolygoneByShape.
                    For iPart = 1 To (.Parts.Count)


                        For iVertices = .Parts.Item(iPart).Begins To .Parts.Item(iPart).Ends


                            With .Vertices(iVertices)
                                Dim xs As Double = .X_Cord
                                Dim ys As Double = .Y_Cord
                                thevertices.Add(New Coordinate(xs, ys))
                            End With
                        Next


                    Next

                    InsertPolygoneByShape(thevertices, strDestinationFeatureSourceName)
                    thevertices = New List(Of Coordinate)
                    .MoveNext()
                Next

            End With

        End If

        ArcShape = Nothing
        GC.Collect()

    End Sub
#End Region


    ''' <summary>
    ''' Runs the SQL text passed in projection against the SQLite file at PathProcess and returns
    ''' the rows. On any error it shows the message with the path and returns Nothing, which
    ''' ImportDXF and IsSHPCreate must handle.
    ''' </summary>
    Private Function ImportProcessShapefile(ByVal projection As String, ByVal PathProcess As String) As DataTable
        Try
            Dim strConn As String = "Data Source=" & PathProcess
            Dim dtProcess As New DataTable
            ' Fill opens and closes the connection itself; nbrow is the number of rows read.
            Dim dbntf As System.Data.SQLite.SQLiteDataAdapter = New System.Data.SQLite.SQLiteDataAdapter(projection, strConn)
            Dim nbrow As Integer = dbntf.Fill(dtProcess)


            Return dtProcess
        Catch ex As Exception
            Dim quest As MsgBoxResult = MsgBox(ex.Message & vbCrLf & PathProcess, MsgBoxStyle.Critical, "")
            Return Nothing
        End Try
    End Function
    'NOUS allons comparer le SpatialReference Du projet actuellement sélectionnée avec celle des donnés importées 
    Private Function ImportDXF(ByVal StrShapeDataBase As String, ByVal strData As String) As Boolean

        ' The chosen file is opened as an SQLite database. spatialrefsystem supplies the
        ' projection code and the geometry kind; all_spatial supplies the shapes as Esri buffers
        ' in its third column, with an optional type value in its fourth. The function returns
        ' True only after its success message; every failure shows a message and returns False.
        Dim strConn As String = "Data Source=" & StrShapeDataBase

        Dim strProjection As String = "SELECT spatialrefsystem.CODEPROJ, spatialrefsystem.NAME, spatialrefsystem.FACTORY," _
         & " spatialrefsystem.WKT FROM  spatialrefsystem   Order By spatialrefsystem.FACTORY"

        Dim dtProjection As DataTable = ImportProcessShapefile(strProjection, StrShapeDataBase)
        If dtProjection Is Nothing Then Return False
        Dim strTypeGeometry As String = ""
        Dim strCODEPROJPROJET As String = ""

        ' The loop keeps the last row, so with the ORDER BY the row with the highest FACTORY
        ' decides both NAME, used as the geometry kind, and CODEPROJ. An empty table leaves both
        ' empty.
        For Each dComp As DataRow In dtProjection.Rows
            strTypeGeometry = dComp("NAME")
            strCODEPROJPROJET = dComp("CODEPROJ")
        Next


        ' String comparison of the project code with CODEPROJ. A project whose code is 2953 goes
        ' on despite a difference; any other mismatch stops with a message naming both codes.
        ' Example: project "100" with file "200" stops, while project "2953" with file "200"
        ' continues.
        If _thereprojection <> strCODEPROJPROJET Then
            If _thereprojection = 2953 Then

            Else
                Dim strMessageShpNonCOnvertible As String = String.Format(LocalizedStrings.LaProjectionDuProjet0NEstPasLaMêmeQueLesDonnéesImportées1, _thereprojection, strCODEPROJPROJET) & Chr(10)
                strMessageShpNonCOnvertible &= LocalizedStrings.ImpossibleDeContinuer
                Dim quest As MsgBoxResult = MsgBox(strMessageShpNonCOnvertible, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                Return False


            End If
        End If

        ' Every all_spatial row except those whose TypeA is 'GEOM_TABLE' is imported, and that row
        ' count becomes the bar's Maximum.
        strProjection = "SELECT * From all_spatial WHERE TypeA != 'GEOM_TABLE'"

        dtProjection = ImportProcessShapefile(strProjection, StrShapeDataBase)
        If dtProjection Is Nothing Then Return False

        ' NAME is matched, upper-cased, against "POINT", "POLYLINE" and "POLYGONE"; any other
        ' value shows the unsupported-geometry message and returns False.
        strTypeGeometry = strTypeGeometry.ToUpper

        Dim thevertices As New List(Of Coordinate)


        PBar1.Visible = True
        PBar1.Maximum = (dtProjection.Rows.Count)
        PBar1.Value = 0
        Try
            If strTypeGeometry = "POINT" Then '1 'POINT geometrie
                Dim intBufferSize As Integer = 12
                ' Each point is kept in thevertices for a single InsertByShapeFile call after the
                ' loop, and _firstCoordinate ends as the last point read.
                For Each row As DataRow In dtProjection.Rows
                    Dim thevertice(1) As Double
                    Dim buffer As Object = row(2)
                    Dim thepoint As New Point

                    thepoint.ImportFromEsriShape(buffer)
                    thevertice(0) = thepoint.Coordinate.X

                    thevertice(1) = thepoint.Coordinate.Y
                    _firstCoordinate = New Coordinate
                    _firstCoordinate.X = thepoint.Coordinate.X
                    _firstCoordinate.Y = thepoint.Coordinate.Y
                    thevertices.Add(New Coordinate(thevertice(0), thevertice(1)))

                    If PBar1.Value < PBar1.Maximum Then
                        PBar1.Value += 1
                    End If

                    Try
                        ' With Settings.BigWaypoint set, each point also gets a buffer polygon
                        ' from InsertWaypointBuffer. The surrounding Try lets the point import go
                        ' on if that step throws.
                        If Settings.BigWaypoint Then
                            Dim strName As String = ""
                            If dtProjection.Columns.IndexOf("") <> 0 Then
                                If Not IsDBNull(row("")) Then
                                    strName = row("")
                                End If
                            End If
                            Dim okBuffer As Boolean = InsertWaypointBuffer(New Coordinate(thevertice(0), thevertice(1)), strName)
                        End If
                    Catch ex As Exception
                    End Try
                Next
                Call InsertByShapeFile(thevertices, strData)
            ElseIf strTypeGeometry = "POLYLINE" Then '3
                For Each row As DataRow In dtProjection.Rows

                    Dim buffer As Object = row(2)
                    Dim bufferBuffer() As Byte
                    bufferBuffer = buffer
                    ' A non-null fourth column replaces strData, and the replacement carries over
                    ' to later rows whose column is null. Example: values "A", null, "B" give
                    ' types "A", "A", "B"; rows before the first non-null value use the type
                    ' passed in.
                    Try
                        If Not IsDBNull(row(3)) Then
                            strData = row(3)
                        End If

                    Catch ex As Exception

                    End Try

                    Dim thepolyline As New Polyline
                    thepolyline.ImportFromEsriShape(bufferBuffer)
                    ' Each row is saved by its own Insert_Multipoint call, so rows before a
                    ' failing one stay in the cache when the Catch below reports the error.
                    Insert_Multipoint(bufferBuffer, strData)

                    If PBar1.Value < PBar1.Maximum Then
                        PBar1.Value += 1
                    End If
                Next

            ElseIf strTypeGeometry = "POLYGONE" Then '5 'Polygone
                ' Same handling as lines, with InsertInPolygone writing each row to colFSObjet.
                For Each row As DataRow In dtProjection.Rows

                    Dim buffer As Object = row(2)
                    Dim bufferBuffer() As Byte
                    bufferBuffer = buffer

                    Try
                        If Not IsDBNull(row(3)) Then
                            strData = row(3)
                        End If
                    Catch ex As Exception
                    End Try

                    Dim thepolygong As New Polygon
                    thepolygong.ImportFromEsriShape(bufferBuffer)
                    InsertInPolygone(bufferBuffer, strData)


                    If PBar1.Value < PBar1.Maximum Then
                        PBar1.Value += 1
                    End If
                Next
            Else
                If Settings.UseFrench Then
                    Dim quest As MsgBoxResult = MsgBox(GeometryFS & strTypeGeometry.ToString & ChangerShp, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                Else
                    Dim quest As MsgBoxResult = MsgBox(GeometryShp & strTypeGeometry.ToString & ChangerShp, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                End If
                ' Returning from inside the Try still runs the Finally, which hides and resets the
                ' bar.
                Return False
            End If

            If Settings.UseFrench Then
                Dim quest As MsgBoxResult = MsgBox("", MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Else
                Dim quest As MsgBoxResult = MsgBox(OperationTerminee, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            End If
            Return True

        Catch ex As Exception
            Dim quest As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            ImportDXF = False

        Finally
            PBar1.Visible = False
            PBar1.Value = 0


        End Try

    End Function

    Private Sub btnQuitter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuitter.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Adds a buffer polygon of distance 12 around one coordinate to colFSObjet, typed "VIGNETTE"
    ''' and named when those columns exist. Errors show a message and return False, and the Finally
    ''' forces a collection on both paths.
    ''' </summary>
    Private Function InsertWaypointBuffer(ByVal theCoordinate As Coordinate, ByVal strName As String) As Boolean
        Dim oFeature As FeatureDataTable = mMobileCache.FeatureSources(colFSObjet).GetDataTable
        Dim oRowF As FeatureDataRow = oFeature.NewRow
        Dim thebuffer As Polygon
        Dim thepoint As New Point
        thepoint.AddCoordinate(theCoordinate)
        ' With the fixed value 12, neither of the next two adjustments applies; they would only
        ' raise a value below 3 to 3.
        Dim intDistance As Integer = 12
        If Not IsNumeric(intDistance) Then intDistance = 5
        If intDistance < 3 Then intDistance = 3
        Try
            ' The buffer is computed before the row is added, so a failure here leaves the table
            ' without the new row.
            thebuffer = thepoint.BufferGeometry(intDistance)
            oFeature.Rows.Add(oRowF)
            oRowF.Geometry = thebuffer
            ' This helper tests > -1, so a type column at index 0 is filled too.
            If oFeature.FeatureSource.Columns.IndexOf(colTypeObjet) > -1 Then
                oRowF(colTypeObjet) = "VIGNETTE"
            End If
            If oFeature.FeatureSource.Columns.IndexOf("") > -1 Then
                oRowF("") = strName
            End If
            Dim iNbr As Integer = oFeature.SaveInFeatureSource()
            oFeature.AcceptChanges()
            Return True
        Catch ex As Exception
            Dim quest As MsgBoxResult = MsgBox(ex.Message)
            Return False
        Finally
            oFeature = Nothing
            oRowF = Nothing
            GC.Collect()
        End Try
    End Function

    ''' <summary>
    ''' Fills LabPrjCouche with the coordinate system of the chosen layer, by one of two routes
    ''' picked from the file extension. One route shows group 1 of a regular expression matched
    ''' against the first line of a companion file. The other turns the first integer returned by a
    ''' query through ImportProcessShapefile into a name with SpatialReference.Create. No return
    ''' value is assigned, so it returns False.
    ''' </summary>
    Private Function IsSHPCreate(ByVal strFileName As String) As Boolean
        Dim strExtension As String = System.IO.Path.GetExtension(strFileName)
        If strExtension.ToUpper = "" Then
            Dim strPrjFile As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(strFileName), System.IO.Path.GetFileNameWithoutExtension(strFileName) & "")
            Dim strPrj As String = ""
            If System.IO.File.Exists(strPrjFile) Then
                Dim rxProjection As Regex
                Using reader As New System.IO.StreamReader(strPrjFile)
                    strPrj &= reader.ReadLine()
                End Using
                rxProjection = New Regex("")
                LabPrjCouche.Text = rxProjection.Match(strPrj).Groups(1).Value
            Else
                ' A missing companion file shows the localized "not defined" text rather than
                ' blanking the label.
                LabPrjCouche.Text = LocalizedStrings.nonDefini
            End If
        ElseIf strExtension.ToUpper = "" Then
            Try
                Dim strQuery As String = ""
                Dim dtCode As DataTable = ImportProcessShapefile(strQuery, strFileName)
                ' ImportProcessShapefile returns Nothing after an SQL error; Rows then throws, and
                ' the Catch below blanks the label. A zero code or an empty result also leaves the
                ' label blank.
                If dtCode.Rows.Count > 0 Then
                    Dim intCode As Integer = CInt(dtCode.Rows(0)(0))
                    If intCode <> 0 Then
                        LabPrjCouche.Text = ESRI.ArcGIS.Mobile.SpatialReferences.SpatialReference.Create(intCode).CoordinateSystemName
                    Else
                        LabPrjCouche.Text = ""
                    End If
                Else
                    LabPrjCouche.Text = ""
                End If
            Catch ex As Exception
                LabPrjCouche.Text = ""
            End Try
        Else
            LabPrjCouche.Text = ""
        End If
    End Function


    ''' <summary>
    ''' Lets the user pick one .prz file, starting in Settings.cachePath, and returns its full path,
    ''' or an empty string on cancel. Using disposes the dialog.
    ''' </summary>
    Public Function SelectAFolder() As String

        Dim directoryName As String = ""
        Using fld As New OpenFileDialog

            fld.RestoreDirectory = False
            fld.InitialDirectory = Settings.cachePath
            fld.Title = LocalizedStrings.selectionnerEmplacementNORMENIA
            fld.Filter = "Process quavinor (*.prz) |*.prz"
            If fld.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                directoryName = fld.FileName
            End If
        End Using
        Return directoryName
    End Function

    ''' <summary>
    ''' While _projectOpened is True, every tab change ends on tab 1, and choosing tab 0 also shows
    ''' a message first. Setting SelectedIndex raises this handler again, but the inner call finds
    ''' tab 1 already selected and sets no new value, so it does not loop. The layer projection
    ''' labels are hidden on tab 1.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TabControl1.SelectedIndexChanged

        If _projectOpened = True Then
            If Me.TabControl1.SelectedIndex = 0 Then
                Dim quest As MsgBoxResult = MsgBox(LocalizedStrings.ouvrirProjetAvantImportation, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            End If
            Me.TabControl1.SelectedIndex = 1

        End If
        Me.LabPrjCouche.Visible = (Me.TabControl1.SelectedIndex <> 1)
        Me.Label3.Visible = (Me.TabControl1.SelectedIndex <> 1)
    End Sub
    ''' <summary>
    ''' Shows the listCouleur entry at the same index as the chosen type; the index is -1 when the
    ''' combo has no selection.
    ''' </summary>
    Private Sub choisirConversion(ByVal sender As Object, ByVal e As EventArgs) Handles cboType.SelectedIndexChanged
        If cboType.SelectedIndex = -1 Then
            lblCouleur.Text = ""
        Else
            lblCouleur.Text = listCouleur(cboType.SelectedIndex)
        End If


    End Sub


    ''' <summary>
    ''' Appends the chosen shapefiles to GrdShpToImp, one row per file, with its path in column 1
    ''' and a default type label in column 2. It then refreshes the layer projection label from the
    ''' first data row.
    ''' </summary>
    Private Sub ButaddSHP_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButaddSHP.Click

        Dim ofd As OpenFileDialog = New OpenFileDialog

        If Not Me.lblFileName.Text.Trim = "" Then
            ofd.InitialDirectory = System.IO.Path.GetDirectoryName(Me.lblFileName.Text)
            ofd.FileName = System.IO.Path.GetFileName(Me.lblFileName.Text)

        End If

        ofd.Filter = "Shape file(*.shp)|*.shp"
        ofd.Multiselect = True

        If ofd.ShowDialog = DialogResult.Cancel Then
            Exit Sub
        End If

        Dim strPPH As String = ""
        ' The next new row takes index Rows.Count, so numRow starts there and moves on with each
        ' Add.
        Dim numRow As Integer = Me.GrdShpToImp.Rows.Count

        ' The grid's type column offers the same labels as cboType, as a ";"-separated list: items
        ' "Arbre" and "Foret" give "Arbre;Foret;". Case 2 of btnImport_Click maps the chosen label
        ' through _UpperString.
        For H As Integer = 0 To cboType.Items.Count - 1

            strPPH &= cboType.Items(H).ToString & ";"

        Next
        Me.GrdShpToImp.Cols(2).ComboList = strPPH
        ' Column 0 offers two fixed choices; the import in btnImport_Click reads only columns 1
        ' and 2.
        Me.GrdShpToImp.Cols(0).ComboList = "Elemented;theodolite"

        For Each strFile As String In ofd.FileNames
            ' Adding each file:
            Dim matrix As C1.Win.C1FlexGrid.Row = Me.GrdShpToImp.Rows.Add
            Me.GrdShpToImp(numRow, 1) = strFile


            ' The default label depends on the form's caption: "Add new component", in any case,
            ' gives "Edificiant", anything else "Zone_Boisee".
            Select Case Me.Text.ToUpper

                Case "Add new component".ToUpper
                    Me.GrdShpToImp(numRow, 2) = "Edificiant"
                Case Else
                    Me.GrdShpToImp(numRow, 2) = "Zone_Boisee"
            End Select

            numRow += 1
        Next

        ' The cell button shows Button1's image; clicking it raises GrdShpToImp_CellButtonClick,
        ' which offers to remove that row.
        Me.GrdShpToImp.CellButtonImage = Me.Button1.Image


        If Me.GrdShpToImp.Rows.Count > 1 Then
            ' Only the first data row's file sets the projection label, whatever rows were added
            ' later.
            Dim isok As Boolean = IsSHPCreate(Me.GrdShpToImp(1, 1))
        End If


    End Sub

    ''' <summary>
    ''' Removes the clicked row after a Yes; the question names the row by the path in column 1.
    ''' </summary>
    Private Sub GrdShpToImp_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GrdShpToImp.CellButtonClick

        If MsgBox(LocalizedStrings.supprimerElement & " " & Me.GrdShpToImp(e.Row, 1).ToString, MsgBoxStyle.YesNo + MsgBoxStyle.Information, Settings.NORMENIA_Version) = MsgBoxResult.Yes Then
            Dim rowss As C1.Win.C1FlexGrid.Row = Me.GrdShpToImp.Rows.Remove(e.Row)

        End If


    End Sub

    Private Sub button1_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim myquesty As Boolean = ImportDXF("PCO_GCC_03907-CANOPY.shp", _UpperString(cboType.Text))

    End Sub
    ''' <summary>
    ''' Lets the user pick one DXF, SHP or GPX file for tab 0. The path is saved in
    ''' Settings.dxfPath, so the next Load restores it, and the layer projection label is refreshed.
    ''' </summary>
    Private Sub btnSelectFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectFile.Click

        Dim ofd As OpenFileDialog = New OpenFileDialog

        If Not Me.lblFileName.Text.Trim = "" Then
            ofd.InitialDirectory = System.IO.Path.GetDirectoryName(Me.lblFileName.Text)
            ofd.FileName = System.IO.Path.GetFileName(Me.lblFileName.Text)

        End If

        ofd.Filter = "DXF / SHP / GPX | *.dxf;*.shp;*.gpx"
        ofd.Multiselect = False

        If ofd.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If


        Me.lblFileName.Text = ofd.FileName

        Settings.dxfPath = Me.lblFileName.Text

        Settings.Save()

        Dim myquesty As Boolean = IsSHPCreate(Me.lblFileName.Text)

    End Sub

#Region "Module Transfert fichier"
    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive the transfer events. Each routine replaces
    ''' its field with a new object when it starts a transfer.
    ''' </summary>
    Private WithEvents _wifiTransferSend As WifiTransferSend
    Private WithEvents _wifiTransferReceive As WifiTransferReceive

    ''' <summary>
    ''' Works as a toggle: a running send is stopped. Otherwise the ad-hoc link is started, unless
    ''' blnIsStarted says it is already up, and the single file at strPath is sent.
    ''' </summary>
    Private Sub TestTransfertFileOtherVersion(ByVal strPath As String)

        If ((_wifiTransferSend IsNot Nothing) AndAlso _wifiTransferSend.IsRunning) Then
            _wifiTransferSend.Stop()

        Else
            ProgressBar1.Value = 0

            If blnIsStarted = False Then Call AdHocTransfer.Start()
            Dim fileList As New List(Of String)
            fileList.Add(strPath)

            _wifiTransferSend = New WifiTransferSend(fileList)

            _wifiTransferSend.Start()
        End If

    End Sub
    ''' <summary>
    ''' Toggle for receiving: stops a running receive, or else starts the link and receives into
    ''' PathProjet\DirWifi\, creating that folder first when needed.
    ''' </summary>
    Private Sub TestReceiveFromOtherVersion()

        If ((_wifiTransferReceive IsNot Nothing) AndAlso _wifiTransferReceive.IsRunning) Then
            _wifiTransferReceive.Stop()

        Else
            ProgressBar1.Value = 0

            If blnIsStarted = False Then Call AdHocTransfer.Start()
            Dim strPath As String = System.IO.Path.Combine(Settings.PathProjet, Settings.DirWifi) + "\"
            If Not System.IO.Directory.Exists(strPath) Then
                Dim dirInfo As IO.DirectoryInfo = System.IO.Directory.CreateDirectory(strPath)
            End If

            _wifiTransferReceive = New WifiTransferReceive(strPath)
            _wifiTransferReceive.Start()
        End If

    End Sub
    ''' <summary>
    ''' Shows the reported speed text and puts progressPercent into ProgressBar1, whose range must
    ''' admit that value or setting Value throws.
    ''' </summary>
    Private Sub OnTransferProgress(ByVal progressPercent As Integer, ByVal Speed As String) Handles _wifiTransferSend.OnTransferProgress


        LabTransfert.Text = Speed
        ProgressBar1.Value = progressPercent

    End Sub

    ''' <summary>
    ''' The received message text becomes both the status label and a new entry in ListWifiFiles;
    ''' tab 1 treats checked entries as file paths.
    ''' </summary>
    Private Sub OnFileReceived(ByVal message As String) Handles _wifiTransferReceive.OnFileReceived

        LabTransfert.Text = message
        Me.ListWifiFiles.Items.Add(message)

    End Sub
    ''' <summary>
    ''' One handler for errors in both directions. It only updates the status label and leaves the
    ''' transfer objects as they are.
    ''' </summary>
    Private Sub OnError(ByVal errorMessage As String) Handles _wifiTransferReceive.OnError, _wifiTransferSend.OnError
        LabTransfert.Text = errorMessage

    End Sub

    ''' <summary>
    ''' Receive completion goes through the same cleanup as send completion.
    ''' </summary>
    Private Sub OnFinish(ByVal files As List(Of String)) Handles _wifiTransferReceive.OnFinish

        OnFinishCmd()

    End Sub

    ''' <summary>
    ''' Also handles the send OnFinish directly. It stops the ad-hoc link, clears blnIsStarted and
    ''' resets the bar before the completion message.
    ''' </summary>
    Private Sub OnFinishCmd() Handles _wifiTransferSend.OnFinish

        Call AdHocTransfer.Stop()
        blnIsStarted = False
        ProgressBar1.Value = 0
        If Settings.UseFrench Then
            Dim quest As MsgBoxResult = MsgBox(TerminerTransfert, MsgBoxStyle.Information, Settings.NORMENIA_Version)
        Else
            Dim quest As MsgBoxResult = MsgBox(OperationTerminee, MsgBoxStyle.Information, Settings.NORMENIA_Version)
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Scans drive letters B to Z (character codes 66 to 90) and returns the roots, such as "E:\",
    ''' for which GetDriveType reports 2. A message is shown when none is found. Drive A is never
    ''' examined.
    ''' </summary>
    Private Function returnNetwork() As ArrayList
        Dim _drives As New ArrayList
        Dim driveName As String
        Dim drive As Integer
        Dim char1 As Short = 66
        driveName = Chr(char1) + ":\"
        drive = GetDriveType(driveName)
        While char1 < 91
            driveName = Chr(char1) + ":\"
            drive = GetDriveType(driveName)
            If (drive = 2) Then
                _drives.Add(_trimDriveName(Chr(char1) + ":\"))
            End If
            char1 = char1 + 1
        End While
        ' The loop always exits with char1 at 91, so the message depends only on the list being
        ' empty.
        If (char1 = 91) And (_drives.Count <= 0) Then
            If Settings.UseFrench Then
                Dim quest As MsgBoxResult = MsgBox("Aucun Répertoire Réseau", MsgBoxStyle.Information, "")
            Else
                Dim quest As MsgBoxResult = MsgBox("No Directory Network", MsgBoxStyle.Information, "")
            End If
        End If
        Return _drives

    End Function
    ''' <summary>
    ''' Returns the name unchanged, so entries stay in the "E:\" form that ButSearch_Click passes to
    ''' DirectoryInfo.
    ''' </summary>
    Private Function _trimDriveName(ByVal driveName As String) As String
        Return driveName
    End Function
    ''' <summary>
    ''' Returns the root of the first removable drive that holds NORMENIA\GPSNAV_DATA.xml, an empty
    ''' string if there is none, or Nothing after an error message.
    ''' </summary>
    Private Function GetProcessFile() As String
        Try
            Dim driveName As String
            Dim drive As Integer
            Dim char1 As Short = 66
            driveName = Chr(char1) + ":\"
            drive = GetDriveType(driveName)
            ' Same B-to-Z scan as returnNetwork, stopping at the first removable drive that passes
            ' checkNORMENIA.
            While char1 < 91
                driveName = Chr(char1) + ":\"
                drive = GetDriveType(driveName)
                If (drive = 2) Then
                    ' checkNORMENIA returns the text "True" or "False", which the If converts back
                    ' to Boolean.
                    If (checkNORMENIA(Chr(char1) + ":\")) Then
                        Return Chr(char1) + ":\"
                    End If
                End If
                char1 = char1 + 1
            End While
            Return ""
        Catch ex As Exception
            Dim quest As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.OkOnly, Settings.NORMENIA_Version)
        End Try

    End Function
    ''' <summary>
    ''' For "E:\" the file tested is "E:\NORMENIA\GPSNAV_DATA.xml".
    ''' </summary>
    Private Function checkNORMENIA(ByVal drive As String) As String
        Dim strSGSFNAV As String = drive + "NORMENIA\GPSNAV_DATA.xml"
        If Not (IO.File.Exists(drive + "NORMENIA\GPSNAV_DATA.xml")) Then
            Return CType(False, String)
        Else
            Return CType(True, String)
        End If
    End Function
    ''' <summary>
    ''' Loads an XML file into a new DataSet with ReadXml; a missing file or malformed XML gives
    ''' Nothing instead of an exception.
    ''' </summary>
    Public Function GetNavComData(ByVal pFileName As String) As DataSet
        Dim myds As New DataSet
        Try
            Dim foo As XmlReadMode = myds.ReadXml(pFileName)
            Return myds

        Catch ex As Exception

            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Keeps only the first character and appends ":\", so "E:\NORMENIA\x.xml" becomes "E:\"; an
    ''' empty input gives ":\".
    ''' </summary>
    Private Function _trimProcess(ByVal driveName As String) As String
        Dim NAmeProcess As String = Mid(driveName, 1, 1) + ":\"
        Return NAmeProcess
    End Function

    ''' <summary>
    ''' Rebuilds GrdShpToImp from a recursive search of every removable drive. The header row is
    ''' kept, vt collects the found paths, and each path becomes a row with the caption-dependent
    ''' default label; the first row's file then sets the projection label.
    ''' </summary>
    Private Sub ButSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButSearch.Click

        Dim dirNetwork As ArrayList = New ArrayList
        vt = New ArrayList
        dirNetwork = returnNetwork()
        ' Setting Rows.Count to 1 keeps only the header row, dropping earlier results and any
        ' files added by hand.
        Me.GrdShpToImp.Rows.Count = 1


        Dim strPPH As String = ""
        Dim numRow As Integer = 1

        For H As Integer = 0 To cboType.Items.Count - 1

            strPPH &= cboType.Items(H).ToString & ";"

        Next
        Me.GrdShpToImp.Cols(2).ComboList = strPPH
        Me.GrdShpToImp.Cols(0).ComboList = "Elemented;theodolite"

        For i As Integer = 0 To dirNetwork.Count - 1
            Dim DirDirectoryInfo As System.IO.DirectoryInfo = Nothing
            Try
                If (System.IO.Directory.Exists(CType(dirNetwork.Item(i), String))) Then
                    DirDirectoryInfo = New System.IO.DirectoryInfo(CType(dirNetwork.Item(i), String))
                End If
            Catch ex As Exception
                ' A drive that cannot be inspected is skipped, and the scan goes on with the next
                ' one.
                Continue For
            End Try
            If (Not (DirDirectoryInfo Is Nothing)) Then
                _searchFileSHPINDirectory(DirDirectoryInfo)

            End If
        Next
        ' The row index is i2 + 1 because row 0 is the header.
        For i2 As Integer = 0 To vt.Count - 1
            Me.GrdShpToImp.Rows.Add()
            Me.GrdShpToImp(i2 + 1, 1) = vt.Item(i2)
            Select Case Me.Text.ToUpper

                Case "Add new component".ToUpper
                    Me.GrdShpToImp(i2 + 1, 2) = "Edificiant"
                Case Else
                    Me.GrdShpToImp(i2 + 1, 2) = "Zone_Boisee"
            End Select

        Next


        Me.GrdShpToImp.CellButtonImage = Me.Button1.Image


        If Me.GrdShpToImp.Rows.Count > 1 Then
            Dim isok As Boolean = IsSHPCreate(Me.GrdShpToImp(1, 1))
        End If


    End Sub
    ''' <summary>
    ''' Depth-first walk: the files of a folder are recorded before its subfolders are visited. An
    ''' exception, such as a folder that cannot be listed, ends only the call for that folder, since
    ''' each recursive call has its own Try.
    ''' </summary>
    Private Sub _searchFileSHPINDirectory(ByVal DirectoryToSearch As System.IO.DirectoryInfo)

        Try

            SHPXFileHandle(DirectoryToSearch)
            Dim SubDirectory As System.IO.DirectoryInfo

            For Each SubDirectory In DirectoryToSearch.GetDirectories

                _searchFileSHPINDirectory(SubDirectory)

            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Appends full paths to vt, which must already exist; ButSearch_Click creates it before any
    ''' search.
    ''' </summary>
    Private Sub SHPXFileHandle(ByVal DirectoryInformation As System.IO.DirectoryInfo)

        Dim FileItem As System.IO.FileInfo
        For Each FileItem In DirectoryInformation.GetFiles("")
            Dim foo As Integer = vt.Add(FileItem.FullName)

        Next


    End Sub

    ''' <summary>
    ''' ANSI Win32 GetDriveType, called with a root path such as "E:\"; the scans treat a result of
    ''' 2 as a removable drive.
    ''' </summary>
    Private Declare Function GetDriveType Lib "kernel32" _
    Alias "GetDriveTypeA" (ByVal nDrive As String) As Int32

    Private Enum ReadState
        Idle = 0
        Busy = 1
        Done = 2
    End Enum

    Private Enum SaveState
        Pending = 0
        Active = 1
        Complete = 2
    End Enum

#Region "Fonctions Pour Compléments"

    Private Sub Button7_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

#End Region

#Region "Fonction Creation Fichier XML"


    ''' <summary>
    ''' The result of creatFile is not used.
    ''' </summary>
    Private Sub ButAddCompo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButAddCompo.Click
        Dim creat As Boolean = creatFile()
    End Sub

    ''' <summary>
    ''' Works on the fixed path C:\NORMENIA\Prj_F\GPSNAV_DATA.xml. When the file exists and the user
    ''' answers Yes, it is opened through the shell's "open" verb with its associated program and
    ''' True is returned; No returns False. When it is missing, a message names the path and the
    ''' function still returns True.
    ''' </summary>
    Private Function creatFile() As Boolean
        Dim strPath As String = "C:\NORMENIA\Prj_F\GPSNAV_DATA.xml"
        If (IO.File.Exists(strPath)) Then
            Dim strMessage As String = "Le fichier GPSNAV_DATA.xml existe.Mais Nous allons le remplacé par un neauf?"
            If (Not (Settings.UseFrench)) Then
                strMessage = "GPSNAV_DATA.xml file est present in this guidelnav folder,we are going to replace it by a neauf one"
            End If
            If (MsgBox(strMessage, MsgBoxStyle.YesNo, "GPSNAV")) = MsgBoxResult.No Then
                Return False
            Else
                Dim proc As New Process()

                proc.StartInfo.UseShellExecute = True
                proc.StartInfo.CreateNoWindow = True
                proc.StartInfo.Verb = "open"

                proc.StartInfo.WindowStyle = ProcessWindowStyle.Normal

                proc.StartInfo.FileName = strPath

                Dim foo As Boolean = proc.Start
                Return True

            End If
        End If
        If (Settings.UseFrench) Then
            MsgBox("Le fichier " & strPath & " n'existe pas dans le système.", MsgBoxStyle.Information, Settings.NORMENIA_Version)

        Else
            MsgBox("GPSNAV_DATA File " & strPath & " dosn't exists in the system.Check the path and try again", MsgBoxStyle.Information, Settings.NORMENIA_Version)

        End If
        Return True
    End Function

#End Region

End Class
End Namespace
