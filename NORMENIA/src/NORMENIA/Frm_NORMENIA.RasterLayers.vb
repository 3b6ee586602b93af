' Loads background imagery into Map1 and handles several form actions. Image files or tile-cache
' .sdr files are read from a folder under _basePath. Each loader swaps the layer held in
' _rasterLayer or _tileCacheLayer, adds it to Map1.MapLayers, and shows the image check box, the
' send-back button and the opacity track bar TrB, which is set from the imgopacity setting. Other
' members trim transfer lines in the mobile cache, start the proximity and inclusion detectors on
' GpsConnection1, restore the saved map rotation, parse locale-dependent numbers and open the
' import, export, transfer and rotation dialogs. Most loaders end in an empty Catch, so a failure
' stops the load partway without any message.
Imports System.IO
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.Gps
Imports ESRI.ArcGIS.Mobile.Editing
Imports ESRI.ArcGIS.Mobile.Error
Imports ESRI.ArcGIS.Mobile.DataProducts.Info
Imports ESRI.ArcGIS.Mobile.DataProducts.RasterData
Imports ESRI.ArcGIS.Mobile.Rendering
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.Client
Imports ESRI.ArcGIS.Mobile.SpatialReferences

Imports NORMENIA.VALVOBEXLicense

Imports GpsApp
Imports GSFEDIT.Linealib

Imports Support

Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

    'Vars for IMG

    Private Sub LoadRasterFromFolder()
        Try
            ' The image folder is _basePath with a resource-string suffix appended by plain
            ' concatenation, so _basePath must already end with whatever separator the suffix
            ' expects.
            Dim imgOutputFolder As String = _basePath & ResourceStrings.GetString(12027)
            If Directory.Exists(imgOutputFolder) Then
                Dim objFiles As String() = Directory.GetFiles(imgOutputFolder, "*.jpg")
                Dim pngFiles As String() = Directory.GetFiles(imgOutputFolder, "*.png")
                ' JPEG and PNG paths are merged into one sequence, so a single RasterLayer covers
                ' both kinds of file; if neither kind exists, nothing on the map or form changes.
                Dim allFiles As IEnumerable(Of String) = objFiles.Concat(pngFiles)

                If allFiles.Count > 0 Then
                    ' Removing the previous raster layer before creating the new one keeps at most
                    ' one RasterLayer from this loader in the map.
                    If _rasterLayer IsNot Nothing Then Map1.MapLayers.Remove(_rasterLayer)
                    _rasterLayer = New RasterLayer(allFiles, Map1.SpatialReference)
                    Map1.MapLayers.Add(_rasterLayer)
                    chkImg.Visible = True
                    chkImg.Checked = True
                    ButSendImgBack.Visible = True
                    TrB.Visible = True
                    TrB.Value = SettingsModule.Settings.imgopacity
                End If
            End If

        Catch ex As Exception
        End Try

        Exit Sub
    End Sub
    ''' <summary>
    ''' Works like LoadRasterFromFolder but only picks up PNG files, so JPEG files in the same
    ''' folder are ignored.
    ''' </summary>
    Private Sub LoadRasterFromTileFolder()
        Try
            Dim imgOutputFolder As String = _basePath & ResourceStrings.GetString(12027)
            If Directory.Exists(imgOutputFolder) Then


                Dim objFilesPNG As String() = Directory.GetFiles(imgOutputFolder, "*.png")
                If objFilesPNG.Length > 0 Then
                    If _rasterLayer IsNot Nothing Then Map1.MapLayers.Remove(_rasterLayer)
                    _rasterLayer = New RasterLayer(objFilesPNG, Map1.SpatialReference)
                    Map1.MapLayers.Add(_rasterLayer)
                    chkImg.Visible = True
                    chkImg.Checked = True
                    ButSendImgBack.Visible = True
                    TrB.Visible = True
                    TrB.Value = SettingsModule.Settings.imgopacity
                End If
            End If

        Catch ex As Exception
        End Try

        Exit Sub
    End Sub
    Private Sub LoadTileCacheLayers()
        Try
            Dim imgOutputFolder As String = _basePath & ResourceStrings.GetString(12027)
            If Directory.Exists(imgOutputFolder) Then
                Dim sdrFiles As String() = Directory.GetFiles(imgOutputFolder, "*.sdr")
                If sdrFiles.Length > 0 Then
                    ' Each pass removes the layer left by the previous pass, so after the loop
                    ' _tileCacheLayer holds only the last .sdr file found.
                    For i As Integer = 0 To sdrFiles.Length - 1
                        'delete older layer
                        If _tileCacheLayer IsNot Nothing Then Map1.MapLayers.Remove(_tileCacheLayer)

                        _tileCacheLayer = New TileCacheMapLayer(sdrFiles(i).ToLower)
                        ' For paths whose extension is not .sdt, reflection reaches the layer's
                        ' non-public TiffImage reader and sets its private _isTiff20Format field
                        ' to True before Open is called. If any of these internal names is absent,
                        ' a null reference ends the whole method in the empty Catch.
                        If Path.GetExtension(sdrFiles(i).ToLower) <> ".sdt" Then

                            Dim pi As Reflection.PropertyInfo = _tileCacheLayer.GetType().GetProperty("TiffImage", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                            Dim valTiff As Object = pi.GetValue(_tileCacheLayer, Nothing)
                            Dim t As Type = _tileCacheLayer.[GetType]().Assembly.[GetType]("ESRI.ArcGIS.Mobile.DataProducts.RasterData.TileCacheTiffReader")
                            Dim fiIsTiff20 As Reflection.FieldInfo = t.GetField("_isTiff20Format", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                            'Set val to _isTiff20Format
                            fiIsTiff20.SetValue(valTiff, True)
                        End If

                        ' Open must run before SpatialReference is read on the next lines, because
                        ' the comparison below uses the opened layer's reference.
                        CType(_tileCacheLayer, TileMapLayer).Open()
                        ' Set the opacity of the layer.
                        _tileCacheLayer.Opacity = SettingsModule.Settings.imgopacity / 10.0

                        'Check that the spatial reference matches the map
                        If _tileCacheLayer.SpatialReference.FactoryCode = Map1.SpatialReference.FactoryCode Then
                            ' Index 0 puts the layer at the bottom of the map's layer list, under
                            ' the vector layers; the block after the loop may move it again.
                            Map1.MapLayers.Insert(0, _tileCacheLayer)
                            chkImg.Visible = True
                            chkImg.Checked = True
                            ButSendImgBack.Visible = True
                            TrB.Visible = True
                            TrB.Value = SettingsModule.Settings.imgopacity
                        Else
                            ' On a FactoryCode mismatch the layer is not added. The message joins
                            ' fixed resource strings with the layer's and the map's coordinate
                            ' system names; UseFrench picks one of two string sets, and both use
                            ' the same caption.
                            If SettingsModule.Settings.UseFrench Then
                                Dim tmpMsg As String = ResourceStrings.GetString(66415) & _tileCacheLayer.SpatialReference.CoordinateSystemName
                                tmpMsg = tmpMsg & ResourceStrings.GetString(66448) & Map1.SpatialReference.CoordinateSystemName
                                tmpMsg &= ResourceStrings.GetString(66487)
                                MsgBox(ResourceStrings.GetString(66554) & tmpMsg, MsgBoxStyle.Information, ResourceStrings.GetString(66696))
                            Else
                                Dim tmpMsg As String = ResourceStrings.GetString(66719) & _tileCacheLayer.SpatialReference.CoordinateSystemName
                                tmpMsg = tmpMsg & ResourceStrings.GetString(66762) & Map1.SpatialReference.CoordinateSystemName
                                tmpMsg &= ResourceStrings.GetString(66813)
                                MsgBox(ResourceStrings.GetString(66876) & tmpMsg, MsgBoxStyle.Information, ResourceStrings.GetString(66696))
                            End If
                        End If

                    Next i
                    ' After the loop, the last layer is placed once more according to ImgOnTop. It
                    ' goes at index 0 (bottom) or is appended at the end (top), and _imageOnTop
                    ' records which. A layer whose spatial reference did not match is skipped here
                    ' as well.
                    If _tileCacheLayer IsNot Nothing AndAlso _tileCacheLayer.SpatialReference.FactoryCode = Map1.SpatialReference.FactoryCode Then
                        Map1.MapLayers.Remove(_tileCacheLayer)
                        If Not SettingsModule.Settings.ImgOnTop Then
                            Map1.MapLayers.Insert(0, _tileCacheLayer)
                            _imageOnTop = False
                        Else
                            Map1.MapLayers.Add(_tileCacheLayer)
                            _imageOnTop = True
                        End If
                    End If


                End If
            End If

        Catch ex As Exception
        End Try

        Exit Sub
    End Sub

    ''' <summary>
    ''' Loads .sdr tile caches straight from _basePath instead of the image subfolder. Matching
    ''' layers are appended on top, with no opacity change, no form controls shown and no message
    ''' when the spatial reference differs.
    ''' </summary>
    Private Sub LoadTileCacheLayersFromBase()
        Try
            Dim mp As String = _basePath
            If Not Directory.Exists(mp) Then
            Else
                Dim characterArray As String() = Directory.GetFiles(mp, "*.sdr")
                If (characterArray.Length) > 0 Then
                    'Load 
                    For i As Integer = 0 To characterArray.Length - 1
                        'Remove layer
                        If _tileCacheLayer IsNot Nothing Then Map1.MapLayers.Remove(_tileCacheLayer)
                        _tileCacheLayer = New TileCacheMapLayer(characterArray(i).ToLower)
                        If Path.GetExtension(characterArray(i).ToLower) <> ".sdt" Then

                            Dim pi As Reflection.PropertyInfo = _tileCacheLayer.GetType().GetProperty("TiffImage", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                            Dim valTiff As Object = pi.GetValue(_tileCacheLayer, Nothing)
                            Dim t As Type = _tileCacheLayer.[GetType]().Assembly.[GetType]("ESRI.ArcGIS.Mobile.DataProducts.RasterData.TileCacheTiffReader")
                            Dim fiIsTiff20 As Reflection.FieldInfo = t.GetField("_isTiff20Format", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                            'Set val to _isTiff20Format
                            fiIsTiff20.SetValue(valTiff, True)
                        End If

                        CType(_tileCacheLayer, TileMapLayer).Open()

                        If _tileCacheLayer.SpatialReference.FactoryCode = Map1.SpatialReference.FactoryCode Then Map1.MapLayers.Add(_tileCacheLayer)
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Trims rows of the feature source whose name matches a resource string, keeping only rows
    ''' whose COLOR field equals TransfertColor. The trim runs only when both UseMachTranfert and
    ''' DelLineAuto are set.
    ''' </summary>
    Private Sub DeleteExcessAutoLines()
        If MobileCache1 Is Nothing Then Exit Sub
        Try
            If SettingsModule.Settings.UseMachTranfert AndAlso SettingsModule.Settings.DelLineAuto Then
                LoadProgress.Visible = True
                For Each fs As FeatureSource In MobileCache1.FeatureSources
                    If (fs.Name.ToUpper = ResourceStrings.GetString(19230).ToUpper) Then
                        Dim qfTransfert As New QueryFilter("COLOR=" & SettingsModule.Settings.TransfertColor & "")
                        Dim dtTransfert As FeatureDataTable = fs.GetDataTable(qfTransfert, EditState.NOEDITS, Nothing)
                        LoadProgress.Value = 0
                        LoadProgress.Maximum = SettingsModule.Settings.NbLineToDel

                        ' Trimming starts only when the row count exceeds NbLineToDel by more than
                        ' 1000. For example, with NbLineToDel = 500, a table of 1600 rows loses
                        ' indices 1599 down to 500, which is 1100 rows, and keeps 500; a table of
                        ' 1500 rows is left as it is.
                        If dtTransfert.Rows.Count > SettingsModule.Settings.NbLineToDel + 1000 Then
                            'Delete all data from Index Nbl line to Nbl line
                            For i As Integer = dtTransfert.Rows.Count - 1 To SettingsModule.Settings.NbLineToDel Step -1
                                dtTransfert.Rows(i).Delete()
                                ' DoEvents lets the progress bar repaint during the loop. The
                                ' bar's Maximum is NbLineToDel, which can be smaller than the
                                ' number of deletions, so the increment is capped.
                                Application.DoEvents()
                                If LoadProgress.Value < LoadProgress.Maximum Then LoadProgress.Value += 1
                            Next i
                            ' The table is saved to the feature source while the rows are still
                            ' marked deleted; AcceptChanges runs only afterwards.
                            Dim res As Integer = dtTransfert.SaveInFeatureSource
                            dtTransfert.AcceptChanges()
                        End If
                        Exit For
                    End If
                Next fs
            End If

        Catch ex As Exception
        Finally
            ' Runs on every exit path, so the progress bar is hidden even when an exception
            ' occurs.
            LoadProgress.Value = 0
            LoadProgress.Visible = False
        End Try

    End Sub


    ''' <summary>
    ''' Does nothing unless DetectObstacle is set; any exception is shown in a message box.
    ''' </summary>
    Private Sub StartObstacleDetection()
        Try
            If SettingsModule.Settings.DetectObstacle Then
                'set map graphic layer 
                Dim detectorLayer As MapGraphicLayer = New MapGraphicLayer("Proximity")
                Map1.MapGraphicLayers.Add(detectorLayer)
                ' Set up a list of feature sources to monitor for proximity
                Dim listOfFSForProximity As List(Of FeatureSource) = New List(Of FeatureSource)()

                ' Feature source names come from a "|"-separated setting, and empty entries are
                ' dropped. For example, "A||B|" yields A and B.
                For Each fsname As String In SettingsModule.Settings.ProximityList.Split("|"c).Where(Function(x) Not String.IsNullOrEmpty(x))
                    listOfFSForProximity.Add(_valvobexMobileMap.GetFeatureSourceByName(fsname))
                Next

                '***************************************************************************************
                'Proximity
                ProximityDetector.Connection = Me.GpsConnection1
                ProximityDetector.HighlighColor = SettingsModule.Settings.ProximityHighlightColor
                ProximityDetector.SearchRadius = SettingsModule.Settings.ProximityDistance
                ProximityDetector.ListOfFeatureSources = listOfFSForProximity
                ' Initialize is called after the connection, colour, radius and feature source
                ' list are set, and it receives the new "Proximity" graphic layer and the map's
                ' spatial reference. The buffer options set after it take effect before Start.
                ProximityDetector.Initialize(detectorLayer, Map1.SpatialReference)
                ProximityDetector.ValueLabel = Me.lblValueProximite
                'Set buffer
                ProximityDetector.ShowBuffer = SettingsModule.Settings.proximityShowBuffer
                'Set machine buffer
                ProximityDetector.ShowMachineBuffer = SettingsModule.Settings.showMachineRadius
                'Set machine buffer radius
                ProximityDetector.MachineBufferRadius = SettingsModule.Settings.machineRadius
                ProximityDetector.Start()

                '***************************************************************************************
                'Inclusion
                Dim listOfFSForInclusion As List(Of FeatureSource) = New List(Of FeatureSource)()

                For Each fsname As String In SettingsModule.Settings.InclusionList.Split("|"c).Where(Function(x) Not String.IsNullOrEmpty(x))
                    listOfFSForInclusion.Add(_valvobexMobileMap.GetFeatureSourceByName(fsname))
                Next

                InclusionDetector.Connection = Me.GpsConnection1
                InclusionDetector.ListOfFeatureSources = listOfFSForInclusion
                InclusionDetector.Initialize(Map1.SpatialReference)
                InclusionDetector.ErrorLabel = Me.lblInclusion
                ' Inclusion detection starts only when at least one feature source was listed;
                ' otherwise the detector is stopped and its label is cleared.
                If listOfFSForInclusion.Count > 0 Then
                    InclusionDetector.Start()
                Else
                    InclusionDetector.Stop()
                    lblInclusion.Text = ""
                End If
            End If


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub



    ''' <summary>
    ''' Restores the map rotation from a file inside the last opened project folder, built as
    ''' PathProjet, then LastOpen, then a resource-string file name. Only the first line is read.
    ''' </summary>
    Private Sub LoadRotationAngle()
        Try
            If Map1 Is Nothing Then Exit Sub
            Dim fileProjet As String = SettingsModule.Settings.LastOpen
            fileProjet = Path.Combine(SettingsModule.Settings.PathProjet, fileProjet)
            fileProjet = Path.Combine(fileProjet, ResourceStrings.GetString(54049))
            If File.Exists(fileProjet) Then
                ' rotation assignee sur la carte
                Dim rotationFromFile As String
                Using rdTmpFilename As StreamReader = New StreamReader(fileProjet)
                    rotationFromFile = rdTmpFilename.ReadLine
                    rdTmpFilename.Close()
                End Using
                Try
                    ' ReadLine returns Nothing on an empty file, and in VB Nothing compares equal
                    ' to "", so an empty file leaves the rotation as it is. Val parses the leading
                    ' number with "." as the decimal point whatever the culture.
                    If Not rotationFromFile = "" Then Map1.RotationAngle = Val(rotationFromFile)
                Catch ex As Exception
                End Try

            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Gets the current culture's decimal separator from the character at index 1 of 0.5 formatted
    ''' as text. It then rewrites the other separator to match before converting.
    ''' </summary>
    Private Function ParseLocaleDouble(s As String) As Double
        Dim valconvert As Double
        Dim sep As String = (0.5).ToString()
        sep = sep.Substring(1, 1)
        Dim dsTemp As Double = 0
        If sep = "." Then
            dsTemp = Convert.ToDouble(Replace(s, ",", "."))
            valconvert = dsTemp
        ElseIf sep = "," Then
            dsTemp = Convert.ToDouble(Replace(s, ".", ","))
            valconvert = dsTemp
        End If
        Return valconvert
    End Function

#Region "Form buttons - events handlers"
    Private Sub ExitApplication(ByVal sender As Object, ByVal e As EventArgs) Handles MnuQuit.Click
        Me.Close()
        Me.Dispose()
        ' End, the line after this one, terminates the process at once, so nothing queued after
        ' this handler runs.
        GC.Collect()
        End
    End Sub
    Private Sub OnImportDataClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnImportDataMnu.Click
        ' The import dialog opens only when the licence check passes.
        If Not LicenseManager.NewVerifValvobexLicence(True, True) Then Exit Sub

        Using fi As New FrmImportData(MobileCache1)
            ' _projectOpened is True when the map currently has no layers.
            fi._projectOpened = (Map1.MapLayers.Count <= 0)
            Dim result As DialogResult = fi.ShowDialog()

            Dim res As Coordinate = fi._firstCoordinate
            'Refresh the map
            Try
                Map1.Invalidate()
            Catch ex As Exception

            End Try

            Try
                ' The map is centred only when the dialog returns a coordinate whose X is not
                ' zero; it then zooms to a scale of 20000. The dialog result itself is not
                ' checked.
                If res Is Nothing = False Then
                    If Not res.X = 0 Then
                        Map1.CenterAt(res)
                        Map1.Scale = 20000
                    End If
                End If

            Catch ex As Exception

            End Try


        End Using
    End Sub

    ''' <summary>
    ''' Opens the export dialog modally on the same mobile cache, then forces a garbage collection.
    ''' </summary>
    Private Sub OnExportDataClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnExportDataMnu.Click
        Using fe As New FrmExportData(MobileCache1)
            fe.ShowDialog()
            fe.Dispose()
            GC.Collect()
        End Using
    End Sub
    Private Sub OnTransfertUsbClick(ByVal sender As Object, ByVal e As EventArgs) Handles Mnu_Transfert_USB.Click
        Using ft As New FrmTransfertMachine(MobileCache1)
            ft.ShowDialog()
        End Using
    End Sub
    Private Sub OnRotationClick(ByVal sender As Object, ByVal e As EventArgs) Handles MnuRotation.Click
        Try


            ' The rotation dialog gets the map itself, so it can change Map1.RotationAngle
            ' directly. The label shows the angle as it was on entry.
            Dim Fr As New FrmRotation
            Fr.LabRotation.Text = Me.Map1.RotationAngle.ToString
            Fr._rotationMap = Me.Map1
            Dim pt1 As New System.Drawing.Point()
            pt1.X = 8
            pt1.Y = 8
            Fr.StartPosition = FormStartPosition.Manual
            ' With Manual start position, the dialog opens 8 pixels from the top-left of the
            ' screen.
            Fr.Location = pt1
            Dim Res As DialogResult = Fr.ShowDialog
            Fr.Dispose()
            ' The rotation buttons and the automatic-rotation timer are set from settings that the
            ' dialog may have changed. Turning auto rotation on also sets _rotationState to 1.
            Me.ButRotaL.Visible = SettingsModule.Settings.SeeRotationBut
            Me.ButRotaR.Visible = SettingsModule.Settings.SeeRotationBut
            If SettingsModule.Settings.RotationAuto Then
                Me.TimerRotation.Start()
                _rotationState = 1
            Else
                TimerRotation.Stop()
            End If
            GC.Collect()
        Catch ex As Exception

        End Try


    End Sub

#End Region

End Class
End Namespace
