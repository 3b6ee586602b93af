' Switches the form between transporteur, abatteuse and sweep modes, and writes GPS points and
' machine positions from the mobile cache to export text files. Each mode handler stops GPS
' capture, stores the matching frequency, machine id and Use flags in the settings, saves them,
' and then restarts capture, so capture resumes with the new values. Only sweep mode starts
' TimerSweep and sets SystemHelper.LaunchPending. ExportRecentPoints keeps only some rows, using a
' step that ComputeSendInterval derives from the stored frequency. Both exports round projected
' coordinates through FormatCoordinate and drive the shared LoadProgress bar, which is reset to
' zero on every exit.
Imports System.Globalization
Imports System.IO
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports Support

Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

#Region "Sweep"

    ''' <summary>
    ''' Transporteur mode: capture is stopped before the settings change and started again only
    ''' after Save, so it restarts with FreqTrans and NoTransporteur.
    ''' </summary>
    Private Sub OnTransporteurClick(sender As Object, e As EventArgs) Handles ButTransporteur.Click
        StopGpsCapture()
        ' Leaving sweep mode clears the pending flag, stops the sweep timer and hides the work
        ' label that OnSweepClick shows.
        SystemHelper.LaunchPending = False
        TimerSweep.Stop()
        LabTravaux.Visible = False
        MnuTypMachine.Image = ButTransporteur.Image
        SettingsModule.Settings.Frequence = SettingsModule.Settings.FreqTrans
        SettingsModule.Settings.IdMAchine = SettingsModule.Settings.NoTransporteur
        SettingsModule.Settings.UseTransp = True
        SettingsModule.Settings.UseAbat = False
        SettingsModule.Settings.Save()
        StartGpsCapture()
    End Sub

    ''' <summary>
    ''' Abatteuse mode mirrors OnTransporteurClick but uses FreqAbat and NoAbbateuse, and sets
    ''' UseAbat instead of UseTransp.
    ''' </summary>
    Private Sub OnAbatteuseClick(sender As Object, e As EventArgs) Handles butAbatteuse.Click
        StopGpsCapture()
        SystemHelper.LaunchPending = False
        TimerSweep.Stop()
        LabTravaux.Visible = False
        MnuTypMachine.Image = butAbatteuse.Image
        SettingsModule.Settings.Frequence = SettingsModule.Settings.FreqAbat
        SettingsModule.Settings.IdMAchine = SettingsModule.Settings.NoAbbateuse
        SettingsModule.Settings.UseAbat = True
        SettingsModule.Settings.UseTransp = False
        SettingsModule.Settings.Save()

        StartGpsCapture()
    End Sub

    ''' <summary>
    ''' Sweep mode reuses the transporteur frequency, id and flags, but also sets LaunchPending and
    ''' starts TimerSweep, which the two other mode handlers stop again.
    ''' </summary>
    Private Sub OnSweepClick(sender As Object, e As EventArgs) Handles MnuSweep.Click
        StopGpsCapture()
        MnuTypMachine.Image = MnuSweep.Image
        SettingsModule.Settings.Frequence = SettingsModule.Settings.FreqTrans
        SettingsModule.Settings.IdMAchine = SettingsModule.Settings.NoTransporteur
        SystemHelper.LaunchPending = True

        TimerSweep.Start()
        SettingsModule.Settings.UseTransp = True
        SettingsModule.Settings.UseAbat = False
        SettingsModule.Settings.Save()
        LabTravaux.Visible = True
        ' The label is shown at 24 points with AutoSize on and pinned to the left edge, so the
        ' text sets its width.
        Dim Fontlabel As New System.Drawing.Font(ResourceStrings.GetString(10980), 24, FontStyle.Regular)
        LabTravaux.Font = Fontlabel
        LabTravaux.AutoSize = True
        LabTravaux.Left = 0
        LabTravaux.Text = ResourceStrings.GetString(74753)
        StartGpsCapture()
    End Sub

    ''' <summary>
    ''' Returns the step N used by ExportRecentPoints, which exports one sampled row out of every N.
    ''' SendallPoint forces 1 before anything else is checked.
    ''' </summary>
    Private Function ComputeSendInterval() As Integer
        Try
            If SettingsModule.Settings.SendallPoint = True Then
                Return 1
            End If
            Dim Frequence As Integer
            ' CInt rounds before the ranges are tested. For example 30 gives 4, 50 gives 2, 80
            ' gives 1 and 19.6 becomes 20, which gives 4.
            Select Case CInt(SettingsModule.Settings.Frequence)
                Case Is < 20
                    Frequence = 10
                Case 20 To 45
                    Frequence = 4
                Case 46 To 60
                    Frequence = 2
                Case Else
                    Frequence = 1
            End Select
            ' A Bluetooth sensor overrides the range result with a fixed step of 5.
            If SettingsModule.Settings.UseBluetoothSensor = True Then
                Frequence = 5
            End If
            Return Frequence
        Catch ex As Exception
            ' Any failure, such as a frequency that cannot be converted, falls back to exporting
            ' every point.
            Return 1
        End Try


    End Function

    ''' <summary>
    ''' Writes the recent points of one named feature source to a text file and returns True only if
    ''' at least one point was written. An early Exit Function returns the default False, and the
    ''' Finally block still resets the progress bar.
    ''' </summary>
    Private Function ExportRecentPoints(NbJoursAdmin As Integer) As Boolean
        Try
            If SettingsModule.Settings.SendData = False Then Exit Function
            If MobileCache1.FeatureSources Is Nothing Then Exit Function
            Dim NoEngin As String = ""
            ' A day count of zero is treated as one, and the value is negated so the cutoff lies
            ' in the past. For example, 3 gives Now minus three days.
            If NbJoursAdmin = 0 Then NbJoursAdmin = 1
            NbJoursAdmin *= -1
            Dim DatAdmin As DateTime = Now.AddDays(NbJoursAdmin)
            Dim DatAdmin8 As String = DatAdmin.ToString(ResourceStrings.GetString(74710))
            ' The engine label follows the current mode, with a resource fallback when the number
            ' is empty.
            If SettingsModule.Settings.UseAbat Then
                NoEngin = SettingsModule.Settings.NoAbbateuse
            Else
                NoEngin = SettingsModule.Settings.NoTransporteur
            End If
            If NoEngin = "" Then NoEngin = ResourceStrings.GetString(57152)
            ' The query filter narrows rows by date in the cache query. Each row's date column is
            ' then checked again, as text, against DatAdmin8.
            Dim Filtre As New ESRI.ArcGIS.Mobile.FeatureCaching.QueryFilter
            'filtrage par date
            Filtre.WhereClause = ResourceStrings.GetString(74878) & DatAdmin.ToString(ResourceStrings.GetString(74899)) & ResourceStrings.GetString(57362)
            Dim NbPointExp As Integer = 0
            Dim Iter As Integer = 1
            Dim IterTo As Integer = ComputeSendInterval()
            ' CreateText below overwrites this file on each export.
            Dim FileName As String = SettingsModule.Settings.PathProjet & ResourceStrings.GetString(19239) & Path.Combine(SettingsModule.Settings.Exportwifi, ResourceStrings.GetString(57125))
            Dim compteur As Integer = 0

            For Each f As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureSource In MobileCache1.FeatureSources
                If f.Name.ToUpper = ResourceStrings.GetString(18455).ToUpper Then
                    Dim DataTable As FeatureDataTable
                    DataTable = f.GetDataTable(Filtre)
                    LoadProgress.Value = 0
                    LoadProgress.Maximum = DataTable.Rows.Count
                    Dim R As FeatureDataRow
                    Using sw As System.IO.StreamWriter = System.IO.File.CreateText(FileName)
                        For i As Integer = 0 To DataTable.Rows.Count - 1
                            R = DataTable.Rows(i)

                            ' Rows whose source lacks the date column neither advance the sampling
                            ' counter nor get exported.
                            If R.FeatureSource.Columns.IndexOf(ResourceStrings.GetString(17750)) >= 0 Then
                                ' Iter counts up to IterTo and resets when they match. With IterTo
                                ' 4, the 4th, 8th, 12th and later qualifying rows are sampled. A
                                ' sampled row still resets the counter even if its date is null or
                                ' too old.
                                If Iter = IterTo Then
                                    Iter = 1
                                    If Not IsDBNull(R(ResourceStrings.GetString(17750))) Then
                                        If R(ResourceStrings.GetString(17750)) > DatAdmin8 Then
                                            compteur += 1
                                            ' The cap of 10000 only leaves the row loop. compteur
                                            ' is not reset, so a later matching source would stop
                                            ' at its first counted row.
                                            If compteur > 10000 Then Exit For
                                            Dim coord As New ESRI.ArcGIS.Mobile.Geometries.Coordinate
                                            coord.Y = R(ResourceStrings.GetString(53748))
                                            coord.X = R(ResourceStrings.GetString(53733))
                                            ' Each sampled row produces two lines. This first one
                                            ' holds projected coordinates rounded to whole units.
                                            sw.WriteLine(NoEngin & ResourceStrings.GetString(40528) & SettingsModule.Settings.TransfertColor & ResourceStrings.GetString(40528) & FormatCoordinate(coord.X) & ResourceStrings.GetString(40528) & FormatCoordinate(coord.Y))
                                            ' The second line holds WGS84 coordinates formatted
                                            ' with the invariant culture, plus the row date
                                            ' re-read and rewritten in one fixed format.
                                            Dim coord2 As ESRI.ArcGIS.Mobile.Geometries.Coordinate = MobileCache1.SpatialReference.ToWgs84(coord)
                                            Dim XSTR As String = coord2.X.ToString(CultureInfo.InvariantCulture)
                                            Dim YSTR As String = coord2.Y.ToString(CultureInfo.InvariantCulture)
                                            Dim DateP As DateTime = DateTime.ParseExact(R(ResourceStrings.GetString(17750)).ToString, ResourceStrings.GetString(21968), CultureInfo.InvariantCulture)
                                            sw.WriteLine(NoEngin & ResourceStrings.GetString(74920) & SettingsModule.Settings.TransfertColor & ResourceStrings.GetString(74920) & XSTR & ResourceStrings.GetString(74920) & YSTR & ResourceStrings.GetString(74920) & DateP.ToString(ResourceStrings.GetString(21968)))
                                            NbPointExp += 1
                                        End If
                                    End If
                                Else
                                    Iter += 1
                                End If
                            End If
                            'progressbar
                            If LoadProgress.Value < LoadProgress.Maximum Then LoadProgress.Value += 1
                        Next
                    End Using

                End If
            Next
            If NbPointExp > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Errors are shown to the user, not rethrown, and the caller just sees False.
            Dim result As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            Return False
        Finally
            LoadProgress.Value = 0
        End Try
    End Function

    ''' <summary>
    ''' Writes the position and session value of every row of another named feature source to a
    ''' second file, with no date filter and no sampling. It returns True only when at least one row
    ''' was written.
    ''' </summary>
    Private Function ExportMachineIds() As Boolean
        Try
            If SettingsModule.Settings.SendData = False Then Exit Function
            If MobileCache1.FeatureSources Is Nothing Then Exit Function
            ' The engine label is a resource prefix plus the machine id chosen by the mode
            ' handlers.
            Dim NoEngin As String = ResourceStrings.GetString(74923) & SettingsModule.Settings.IdMAchine
            Dim NbPointExp As Integer = 0
            Dim FileName As String = SettingsModule.Settings.PathProjet & ResourceStrings.GetString(19239) & Path.Combine(SettingsModule.Settings.Exportwifi, ResourceStrings.GetString(74934))
            Dim compteur As Integer = 0

            For Each f As ESRI.ArcGIS.Mobile.FeatureCaching.FeatureSource In MobileCache1.FeatureSources
                If f.Name.ToUpper = ResourceStrings.GetString(18472).ToUpper Then
                    Dim DataTable As FeatureDataTable
                    DataTable = f.GetDataTable()
                    LoadProgress.Value = 0
                    LoadProgress.Maximum = DataTable.Rows.Count
                    Dim R As FeatureDataRow
                    Dim pointSession As String
                    Using sw As System.IO.StreamWriter = System.IO.File.CreateText(FileName)
                        For i As Integer = 0 To DataTable.Rows.Count - 1
                            R = DataTable.Rows(i)

                            ' Coordinates come from the row geometry, read as a point, and not
                            ' from coordinate columns as in ExportRecentPoints.
                            Dim newPoint As ESRI.ArcGIS.Mobile.Geometries.Point = R.Geometry

                            compteur += 1
                            If compteur > 10000 Then Exit For
                            Dim coord As New ESRI.ArcGIS.Mobile.Geometries.Coordinate
                            coord.Y = newPoint.Coordinate.Y
                            coord.X = newPoint.Coordinate.X
                            ' A null session value is written as an empty field, so each line
                            ' keeps the same number of separators.
                            If Not IsDBNull(R(ResourceStrings.GetString(17876))) Then pointSession = R(ResourceStrings.GetString(17876)) Else pointSession = ""
                            sw.WriteLine(NoEngin & ResourceStrings.GetString(74969) & FormatCoordinate(coord.X) & ResourceStrings.GetString(40528) & FormatCoordinate(coord.Y) & ResourceStrings.GetString(40528) & pointSession)
                            NbPointExp += 1
                        Next
                    End Using

                End If
            Next
            If NbPointExp > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Dim result As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            Return False
        Finally
            LoadProgress.Value = 0
        End Try
    End Function

    ''' <summary>
    ''' Fonction de mise en forme pour la tablette
    ''' </summary>
    Private Function FormatCoordinate(ByVal C1 As Double) As String
        ' Math.Round without a mode rounds halves to even, so 2.5 gives 2 and 3.5 gives 4, before
        ' the conversion to Int32.
        Try

            'on arrondit
            C1 = Math.Round(C1, 0)
            ' Values outside the Int32 range make Convert throw, and the Catch then returns the
            ' text "0".
            Return Convert.ToInt32(C1).ToString

        Catch ex As Exception
            Return 0
        End Try
    End Function

#End Region
End Class
End Namespace
