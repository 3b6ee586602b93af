' Handlers for the main form's menu and toolbar buttons, which open modal dialogs, import
' coordinate files as points, reset user settings, adjust image layers, show a hardware
' identifier, stop a GPS measure and send archives by FTP. On import, the files picked in an
' OpenFileDialog are each read by QueryDataTable, turned into a list of Coordinates and passed to
' SaveCoordinatesToCache, which appends one point row per coordinate and saves the table. Both
' import methods drive the same LoadProgress bar. The image handlers share the tile cache and
' raster layer fields and the _imageOnTop flag, and they persist opacity and order in the
' settings. _ftpSending stops the FTP send from running twice at once.
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.Geometries
Imports System.Configuration
Imports System.Management
Imports Support

Namespace NORMENIA

Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

#Region "Menu principal"
    Private Sub OpenReportOrStats(ByVal sender As Object, ByVal e As EventArgs) Handles ButStatScarif.Click
        ' With SeeRapScarif set, the report dialog opens on the first feature source whose
        ' lower-cased name matches; otherwise the statistics dialog opens only when StatFromHead
        ' is set. Forms shown with ShowDialog are not disposed on close, so each branch disposes
        ' its form itself.
        If SettingsModule.Settings.SeeRapScarif Then
            ' FirstOrDefault returns Nothing when no feature source name contains this
            ' text, and the click then does nothing.
            Dim fs As FeatureSource = MobileCache1.FeatureSources.FirstOrDefault(Function(f) f.Name.ToLower.Contains("plg_scar"))
            If fs Is Nothing Then Return
            Dim frp As New FrmRapportScarifiage(fs)
            Dim rdg = frp.ShowDialog(Me)
            frp.Dispose()
        Else
            If SettingsModule.Settings.StatFromHead Then
                Dim fstathead As New FrmStatHData
                Dim rdg = fstathead.ShowDialog
                fstathead.Close()
                fstathead.Dispose()
                GC.Collect()
            End If
            Return
        End If
    End Sub
    ''' <summary>
    ''' Opens the PDF viewer modally and disposes it once the dialog returns.
    ''' </summary>
    Private Sub OpenPdfViewer(ByVal sender As Object, ByVal e As EventArgs) Handles ButPDF.Click
        Dim fview As New Frm_view_PDF
        Dim rdg = fview.ShowDialog
        fview.Close()
        fview.Dispose()
        GC.Collect()
    End Sub
    ''' <summary>
    ''' Returns without a message when the GPS has no valid fix or gives no coordinate, so the
    ''' dialog only opens with a position in hand.
    ''' </summary>
    Private Sub VerifyGpsPosition(ByVal sender As Object, ByVal e As EventArgs) Handles ButVl.Click
        Dim gps As MobileGPS = _valvobexMobileMap.MobileGPS
        If gps.IsFixValid = False Then Return
        Dim coord As Coordinate = gps.GetCoordinate
        If IsNothing(coord) Then Return

        Dim frm As New FrmVerifLong
        ' The field is set before ShowDialog so the form already holds the position while it loads
        ' and runs.
        frm._currentCoordinate = coord
        Dim rdg = frm.ShowDialog
        frm.Dispose()
        GC.Collect()
    End Sub
    Private Sub ImportCoordinatesClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRecupTrack.Click
        ImportCoordinateFiles()
    End Sub
    ''' <summary>
    ''' Each existing selected file adds to counter the number of points that SaveCoordinatesToCache
    ''' returns. A file path that no longer exists is skipped silently. Because the loop sits inside
    ''' one Try, an exception in any file ends the import at that file: points already saved stay
    ''' saved, and only the exception message is shown.
    ''' </summary>
    Private Sub ImportCoordinateFiles()

        Dim mydt As New DataTable
        Dim counter As Integer
        Dim layername As String

        Try
            counter = 0
            ' The string is passed to QueryDataTable for every file, so all selected files are
            ' read with the same first argument.
            layername = ResourceStrings.GetString(76602)
            Dim arr() As String
            Using dgb As New OpenFileDialog
                With dgb
                    .RestoreDirectory = False
                    .InitialDirectory = SettingsModule.Settings.ArchDir
                    .Multiselect = True
                    .Title = ResourceStrings.GetString(57365)
                    .Filter = ResourceStrings.GetString(57376)
                    ' Cancelling the dialog leaves the method before any file is read, and Finally
                    ' still hides the progress bar.
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        arr = .FileNames
                    Else
                        Exit Sub
                    End If
                End With
            End Using

            For Each file As String In arr
                If System.IO.File.Exists(file) Then
                    mydt = QueryDataTable(layername, file)
                    LoadProgress.Visible = True
                    LoadProgress.Value = 0
                    ' The bar is rescaled for each file, so it shows progress within the current
                    ' file only.
                    LoadProgress.Maximum = mydt.Rows.Count
                    Dim listcoord As New List(Of Coordinate)
                    For Each dr As DataRow In mydt.Rows
                        Dim itemp() As Double = New Double() {CType(dr(ResourceStrings.GetString(57445)), Double), CType(dr(ResourceStrings.GetString(57460)), Double)}
                        ' Each row gives one coordinate: the first named column goes in as the
                        ' first constructor argument and the second named column as the second,
                        ' after a round trip through string and ParseLocaleDouble.
                        Dim coord As New Coordinate(ParseLocaleDouble(CStr(itemp(0))), ParseLocaleDouble(CStr(itemp(1))))
                        listcoord.Add(coord)
                        ' The guard keeps Value from going past Maximum, which ProgressBar would
                        ' reject with an exception.
                        If LoadProgress.Value < LoadProgress.Maximum Then LoadProgress.Value += 1
                    Next
                    counter += SaveCoordinatesToCache(listcoord)
                End If
            Next


            ' Example: two files that yield 3 and 5 points give counter 8, shown in front of the
            ' success text; if no point is saved, the no-result message is shown instead.
            If counter > 0 Then
                If SettingsModule.Settings.UseFrench Then
                    Dim dltemp As MsgBoxResult = MsgBox(counter.ToString & ResourceStrings.GetString(57475), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                Else
                    Dim dltemp As MsgBoxResult = MsgBox(counter.ToString & ResourceStrings.GetString(57731), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                End If

            Else
                If SettingsModule.Settings.UseFrench Then
                    MsgBox(ResourceStrings.GetString(57573), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                Else
                    Dim dltemp As MsgBoxResult = MsgBox(ResourceStrings.GetString(76647), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                End If
            End If


        Catch ex As Exception
            Dim dltemp As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
        Finally
            mydt = Nothing
            GC.Collect()
            LoadProgress.Visible = False
            LoadProgress.Value = 0
        End Try
    End Sub

    ''' <summary>
    ''' Returns the number of rows added, or 0 when no project cache is open, when the list is empty
    ''' or when an exception occurs, since a Function ending in Catch returns the Integer default of
    ''' 0. The count does not depend on the value SaveInFeatureSource returns.
    ''' </summary>
    Private Function SaveCoordinatesToCache(ByVal mylistcoord As List(Of Coordinate)) As Integer
        Try
            Dim nomFs As String = ResourceStrings.GetString(40051)
            If MobileCache1.FeatureSources Is Nothing Then
                Dim dltemp As MsgBoxResult = MsgBox(LocalizedStrings.devezOuvrirProjet, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                Return 0
            End If
            ' The feature source is looked up by name, and its data table receives the new rows
            ' before a single save writes them all.
            Dim fds As FeatureDataTable = MobileCache1.FeatureSources(nomFs).GetDataTable
            Dim counter As Integer = 0
            LoadProgress.Visible = True
            LoadProgress.Value = 0
            LoadProgress.Maximum = mylistcoord.Count
            For Each coord As Coordinate In mylistcoord
                Dim newrow As FeatureDataRow = fds.NewRow
                ' The row joins the table first and gets its point geometry after that; each
                ' coordinate becomes one point row, so 4 coordinates return 4.
                fds.Rows.Add(newrow)
                Dim newpt As New ESRI.ArcGIS.Mobile.Geometries.Point(coord)
                newrow.Geometry = newpt
                counter += 1
                If LoadProgress.Value < LoadProgress.Maximum Then LoadProgress.Value += 1
            Next
            Dim res As Integer = fds.SaveInFeatureSource
            If counter > 0 Then
                Return counter
            Else
                Return 0
            End If
        Catch ex As Exception
            Dim dltemp As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
        Finally
            LoadProgress.Visible = False
        End Try
    End Function

    ''' <summary>
    ''' The message is shown first and the button is then hidden, so it cannot be clicked again
    ''' while the form stays open.
    ''' </summary>
    Private Sub HidePowerButton(ByVal sender As Object, ByVal e As EventArgs) Handles ButPower.Click
        If SettingsModule.Settings.UseFrench Then
            Dim dltemp As MsgBoxResult = MsgBox(ResourceStrings.GetString(76722), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
        Else
            MsgBox(ResourceStrings.GetString(76819), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
        End If
        ButPower.Visible = False
    End Sub

    Private Sub ResetSettingsAndRestart(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MneResetSetting.Click
        If SettingsModule.Settings.UseFrench Then
            ' Answering No in either language ends the method before any file or setting is
            ' touched.
            If MsgBox(ResourceStrings.GetString(76886), MsgBoxStyle.YesNo, ResourceStrings.GetString(77074)) = MsgBoxResult.No Then Exit Sub
        Else 'anglais
            If MsgBox(ResourceStrings.GetString(77095), MsgBoxStyle.YesNo, ResourceStrings.GetString(77074)) = MsgBoxResult.No Then Exit Sub
        End If

        Try
            ' PerUserRoamingAndLocal names the per-user local settings file on Windows; under Mono
            ' the settings provider keeps another file, which Reset writes back to the defaults.
            ' Either way the restarted program loads its settings' defaults.
            Dim config As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoamingAndLocal)
            Dim filename As String = config.FilePath
            ' This inner Try catches failures of the delete, the reset and the restart, so the
            ' outer ConfigurationErrorsException handler only sees errors from opening the
            ' configuration or reading its path.
            Try
                IO.File.Delete(filename)
                SettingsModule.Settings.Reset()
                If SettingsModule.Settings.UseFrench Then
                    MsgBox(ResourceStrings.GetString(77168), MsgBoxStyle.Information, ResourceStrings.GetString(77354))
                Else
                    Dim dltemp As MsgBoxResult = MsgBox(ResourceStrings.GetString(77373), MsgBoxStyle.Information, ResourceStrings.GetString(77354))
                End If
                ' Application.Restart closes this instance and starts a new one, so no code after
                ' a successful reset needs to run.
                Application.Restart()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, ResourceStrings.GetString(65187))
            End Try

        Catch ex As ConfigurationErrorsException

            Try
                IO.File.Delete(ex.Filename)
                If SettingsModule.Settings.UseFrench Then
                    Dim dltemp As MsgBoxResult = MsgBox(ResourceStrings.GetString(77474) & ResourceStrings.GetString(22007) & ResourceStrings.GetString(77618), MsgBoxStyle.Information, ResourceStrings.GetString(77354))
                Else
                    Dim dltemp As MsgBoxResult = MsgBox(ResourceStrings.GetString(77657) & ResourceStrings.GetString(22007) & ResourceStrings.GetString(77718), MsgBoxStyle.Information, ResourceStrings.GetString(13919))
                End If

            Catch ex2 As Exception
                ' If even that delete fails, Interaction.SaveSetting writes four resource strings
                ' into the Visual Basic application settings store in the current user's registry,
                ' and the message then appends the original configuration error text.
                SaveSetting(ResourceStrings.GetString(30539), ResourceStrings.GetString(56403), ResourceStrings.GetString(64948), ResourceStrings.GetString(46733))
                If SettingsModule.Settings.UseFrench Then
                    Dim dltemp As MsgBoxResult = MsgBox(ResourceStrings.GetString(77755) & ex.Message, MsgBoxStyle.Information, ResourceStrings.GetString(65187))
                Else
                    Dim dltemp As MsgBoxResult = MsgBox(ResourceStrings.GetString(77903) & ex.Message, MsgBoxStyle.Information, ResourceStrings.GetString(65187))
                End If

            End Try
        Catch ex As Exception
            Dim dltemp As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, ResourceStrings.GetString(65187))
        End Try
    End Sub

    Private Sub StartAdHocMode(ByVal sender As Object, ByVal e As EventArgs) Handles ButAdhoc.Click
        ' The case-insensitive compare against the resource text decides whether the ad hoc
        ' transfer starts; the button is hidden either way.
        If ButAdhoc.Text.ToUpper = ResourceStrings.GetString(78000).ToUpper Then
            SystemHelper.Verified = False
            AdHocTransfer.Start()
        End If
        ButAdhoc.Visible = False
    End Sub

#End Region

    ''' <summary>
    ''' The checkbox shows or hides both image layers that exist, together with the opacity trackbar
    ''' and the layer order button.
    ''' </summary>
    Private Sub UpdateImageControlsVisibility(ByVal sender As Object, ByVal e As EventArgs) Handles chkImg.CheckedChanged
        If Not _tileCacheLayer Is Nothing Then _tileCacheLayer.Visible = chkImg.Checked
        If Not _rasterLayer Is Nothing Then _rasterLayer.Visible = chkImg.Checked
        TrB.Visible = chkImg.Checked
        ButSendImgBack.Visible = chkImg.Checked
    End Sub

    Private Sub ApplyImageOpacity(ByVal sender As Object, ByVal e As EventArgs) Handles TrB.Scroll
        If Not _tileCacheLayer Is Nothing Then
            ' Opacity is the trackbar value divided by 10 as a Double, so a value of 7 gives 0.7;
            ' the raw trackbar value is what gets saved.
            _tileCacheLayer.Opacity = TrB.Value / 10
            SettingsModule.Settings.imgopacity = TrB.Value
            SettingsModule.Settings.Save()
        End If
        If Not _rasterLayer Is Nothing Then
            _rasterLayer.Opacity = TrB.Value / 10
            SettingsModule.Settings.imgopacity = TrB.Value
            SettingsModule.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' wasOnTop holds the order from before the toggle, because the first block changes _imageOnTop
    ''' before the second block runs. Removing a layer and then inserting it at index 0 or appending
    ''' it moves the layer to one end of the map's layer list.
    ''' </summary>
    Private Sub ToggleImageLayerOrder()
        Dim wasOnTop As Boolean = _imageOnTop
        If Not _tileCacheLayer Is Nothing Then
            Map1.MapLayers.Remove(_tileCacheLayer)
            If wasOnTop Then
                Map1.MapLayers.Insert(0, _tileCacheLayer)
                _imageOnTop = False
            Else
                Map1.MapLayers.Add(_tileCacheLayer)
                _imageOnTop = True
            End If
        End If

        If Not _rasterLayer Is Nothing Then
            ' Both blocks test the order from before the toggle, so when both exist the raster
            ' layer lands at the same end as the tile cache layer and the saved flag flips
            ' once.
            Dim r As Boolean = Map1.MapLayers.Remove(_rasterLayer)
            If wasOnTop Then
                Map1.MapLayers.Insert(0, _rasterLayer)
                _imageOnTop = False
            Else
                Map1.MapLayers.Add(_rasterLayer)
                _imageOnTop = True
            End If
        End If
        ' When neither layer exists, _imageOnTop is saved unchanged. A failed save is ignored, so
        ' the map order still changes for this session.
        Try
            SettingsModule.Settings.ImgOnTop = _imageOnTop
            SettingsModule.Settings.Save()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ToggleImageOnTopClick(ByVal sender As Object, ByVal e As EventArgs) Handles ButSendImgBack.Click
        ToggleImageLayerOrder()
    End Sub
#Region "AfficheIdentifiant"
    Private Sub ShowDeviceId(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButton1.Click
        Dim myhe As String = GetHardwareId()
        Dim retmy As MsgBoxResult = MsgBox(myhe)
    End Sub
    ''' <summary>
    ''' Collects one property from every object the WMI query returns, sorts the values and returns
    ''' the first, so the result does not hinge on the order in which WMI lists the objects. An
    ''' empty result makes macAdres(0) throw, which shows the error and returns the fallback
    ''' resource string.
    ''' </summary>
    Private Function GetHardwareId() As String
        Dim mos As ManagementObjectSearcher = Nothing
        Dim m As ManagementObject = Nothing
        Try
            Dim macAdres As List(Of String) = New List(Of String)
            mos = New ManagementObjectSearcher(ResourceStrings.GetString(78029))
            Using moc As ManagementObjectCollection = mos.Get
                For Each m In moc
                    macAdres.Add(m(ResourceStrings.GetString(78118)).ToString())
                    ' Each ManagementObject is disposed as soon as its value has been copied to a
                    ' string.
                    m.Dispose()
                Next
            End Using
            macAdres.Sort()
            Return macAdres(0)
        Catch ex As Exception
            Dim mars As MsgBoxResult = MsgBox(ex.Message)
            Return ResourceStrings.GetString(78127)
        Finally
            If mos IsNot Nothing Then mos.Dispose()
            If m IsNot Nothing Then m.Dispose()
        End Try
    End Function
#End Region

    Private Sub StopGpsMeasure(ByVal sender As Object, ByVal e As EventArgs) Handles ButTerminerMesure.Click
        ButTerminerMesure.Visible = False
        lblMesureGPS.Visible = False
        ' The button and label are hidden before the measure stops, so the measure controls
        ' disappear even if Stop throws.
        GpsDistanceMeasure.Stop()
    End Sub

    Private Sub SendArchivesToFtp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTransferCloud.Click
        ' The flag blocks a second send from starting while this one is still running, and Finally
        ' clears it whether the send succeeds, fails or throws.
        If _ftpSending Then Exit Sub
        _ftpSending = True
        Try
            ' RunArchiveCycle completes before SendArchiveFiles is called.
            RunArchiveCycle(False)

            If Ftp.SendArchiveFiles(True) Then
                Try
                    ' LastSendFTP is only updated after a successful send. A failed save of the
                    ' timestamp is ignored, so the completion notice is still shown.
                    SettingsModule.Settings.LastSendFTP = Now
                    SettingsModule.Settings.Save()
                Catch ex As Exception

                End Try
                ShowTransferCompleted()
            Else
                If SettingsModule.Settings.UseFrench Then
                    Dim dltemp As MsgBoxResult = MsgBox(ResourceStrings.GetString(56849), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                Else
                    Dim dltemp1 As MsgBoxResult = MsgBox(ResourceStrings.GetString(56898), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                End If
            End If
        Finally
            _ftpSending = False
        End Try

    End Sub

End Class
End Namespace
