' Imports position text files from the project's Fichier folder into the mobile cache.
' ImportWifiTrack turns position lines from Wpts_Joint_ALL.txt into polylines in the LINE_MEASURE
' source. ImportWaypoints reads ACTIVE_WPTS.TXT, and ImportWaypointLine handles five-field lines
' met during a track import; both turn waypoint lines into 5-unit buffer polygons in the WPTS
' source. Each importer first reads its file once to collect the distinct identifiers in column 0,
' then rereads the whole file once per identifier, so each saved feature holds only one
' identifier's points. An optional machine list from the settings filters lines by column 0, and
' SaveTrackFeature and SaveWaypointFeature insert and save the rows through MobileCache1.
Imports System.IO
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.FeatureCaching

Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits Form

    ''' <summary>
    ''' Reads two line formats: "|" lines carry projected X and Y in columns 2 and 3, while "#"
    ''' lines carry WGS84 X and Y plus an integer time in column 4. Returns True when the file is
    ''' missing or was read to the end, and False only when an exception escapes the outer Try, such
    ''' as a failure to open the file.
    ''' </summary>
    Private Function ImportWifiTrack() As Boolean
        Dim CoulNameList As New ArrayList
        ' Names a track may be labelled with; any column 1 value not found here is discarded in
        ' favour of the "Wifi_Test" fallback.
        CoulNameList = GetColor()
        Try
            Dim Is_List_Machine As Boolean = False
            Dim List_Machine_Name As New ArrayList
            Dim List_Machine_Name_Use As String = ""
            Dim List_Machine_Feat_ID As New ArrayList
            ' Counts the matching lines of the current identifier during one pass; it decides
            ' whether the last open piece is saved after the pass.
            Dim Nb_Point_In_Line As Integer = 0

            ' For example, PathProjet "C:\P" and ImportWifi "Imp" give
            ' "C:\P\Fichier\Imp\Wpts_Joint_ALL.txt"; the "\Fichier\" part is concatenated, not
            ' combined.
            Dim Wifi_Fichier_Joint_All As String = SettingsModule.Settings.PathProjet & "\Fichier\" & System.IO.Path.Combine(SettingsModule.Settings.ImportWifi, "Wpts_Joint_ALL.txt")
            Dim My_Line As Polyline = New Polyline
            ' A freshly created Coordinate is treated as empty, so the first matching point of
            ' each pass starts the line instead of being distance-tested.
            Dim My_Last_Point_Coord_InMachineOK As New Coordinate
            ' Timestamp of the last accepted point, used only by the "#" format to compute speed
            ' between points.
            Dim My_Last_Time As Int64

            Dim r_point_wifi As String = ""
            Dim Wpts_Feat_ID As String = ""

            If File.Exists(Wifi_Fichier_Joint_All) = True Then
                ' FileShare.ReadWrite lets the file be read while another process still has it
                ' open for writing.
                Using reader3 As StreamReader = New StreamReader(New FileStream(Wifi_Fichier_Joint_All, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                    r_point_wifi = reader3.ReadLine ' skip the first String
                    Do
                        r_point_wifi = reader3.ReadLine
                        If r_point_wifi IsNot Nothing Then
                            ' Each line is split both ways; the "|" form wins whenever it yields
                            ' four or more fields, so a line counts as "#" only if it has fewer
                            ' than four "|" fields.
                            Dim wpts_days_ori() As String = r_point_wifi.Split("|")
                            Dim wpts_days_Windows() As String = r_point_wifi.Split("#")
                            If wpts_days_ori.Length >= 4 Then
                                Wpts_Feat_ID = wpts_days_ori(0)
                                ' Replace removes every occurrence of the prefix, so "WPTS_WLI12"
                                ' and "12" become the same identifier "12" and are merged into one
                                ' track.
                                If Wpts_Feat_ID.ToString.StartsWith("WPTS_WLI") = True Then
                                    Wpts_Feat_ID = Replace(Wpts_Feat_ID, "WPTS_WLI", "")
                                End If
                                ' Keeps identifiers distinct in first-seen order; an identifier is
                                ' collected once any of its lines has a non-empty column 1.
                                ' Five-field waypoint lines also pass the length test and can add
                                ' identifiers here.
                                If List_Machine_Feat_ID.IndexOf(Wpts_Feat_ID) < 0 Then
                                    If wpts_days_ori(1) <> "" Then
                                        List_Machine_Feat_ID.Add(Wpts_Feat_ID)
                                    End If
                                End If

                            ElseIf wpts_days_Windows.Length >= 4 Then
                                Wpts_Feat_ID = wpts_days_Windows(0)
                                If Wpts_Feat_ID.ToString.StartsWith("WPTS_WLI") = True Then
                                    Wpts_Feat_ID = Replace(Wpts_Feat_ID, "WPTS_WLI", "")
                                End If
                                If List_Machine_Feat_ID.IndexOf(Wpts_Feat_ID) < 0 Then
                                    If wpts_days_Windows(1) <> "" Then
                                        List_Machine_Feat_ID.Add(Wpts_Feat_ID)
                                    End If
                                End If
                            End If
                        End If
                    Loop Until r_point_wifi Is Nothing
                End Using

                ' The machine filter is active only when UseListMachine is set and the list string
                ' is non-empty.
                If SettingsModule.Settings.UseListMachine = True Then
                    Is_List_Machine = True
                    If SettingsModule.Settings.ListeDeMAchine = "" Then
                        Is_List_Machine = False
                    Else
                        List_Machine_Name.Clear()
                        ' The setting is split on "|", blanks are dropped and names upper-cased;
                        ' lines are later compared using their upper-cased raw column 0, prefix
                        ' included.
                        Dim TotoTest() = Split(SettingsModule.Settings.ListeDeMAchine, "|")
                        For Each Machine_Name In TotoTest
                            If Machine_Name <> "" Then
                                List_Machine_Name.Add(Machine_Name.ToUpper)
                            End If
                        Next
                    End If
                End If


                ' One full reread of the file per identifier, so the file is read once plus once
                ' per identifier.
                For s = 0 To List_Machine_Feat_ID.Count - 1
                    List_Machine_Name_Use = ""
                    ' Line, reference point and label are reset so nothing carries over from the
                    ' previous identifier.
                    My_Line = New Polyline
                    My_Last_Point_Coord_InMachineOK = New Coordinate
                    Using reader4 As StreamReader = New StreamReader(New FileStream(Wifi_Fichier_Joint_All, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                        r_point_wifi = reader4.ReadLine ' skip the first String
                        Nb_Point_In_Line = 0
                        Do
                            r_point_wifi = reader4.ReadLine
                            If r_point_wifi IsNot Nothing Then
                                Dim wpts_days_ori() As String = r_point_wifi.Split("|")
                                Dim wpts_days_Windows() As String = r_point_wifi.Split("#")
                                ' Exactly four "|" fields marks a projected track point; five
                                ' fields marks a waypoint line handled further down.
                                If wpts_days_ori.Length = 4 Then

                                    ' Lines with non-numeric coordinates are skipped before the
                                    ' filter and are not counted.
                                    If IsNumeric(wpts_days_ori(2)) = False Then
                                        Continue Do
                                    End If
                                    If IsNumeric(wpts_days_ori(3)) = False Then
                                        Continue Do
                                    End If
                                    If Is_List_Machine = True Then
                                        If List_Machine_Name.IndexOf(wpts_days_ori(0).ToUpper) < 0 Then
                                            Continue Do
                                        End If
                                    End If

                                    ' Compared after stripping the prefix, matching how
                                    ' identifiers were collected in the first pass.
                                    If If(wpts_days_ori(0).StartsWith("WPTS_WLI"), Replace(wpts_days_ori(0), "WPTS_WLI", ""), wpts_days_ori(0)) = List_Machine_Feat_ID(s) Then

                                        ' The label is taken from the first matching line; if it
                                        ' is not a known name it is cleared, so the next matching
                                        ' line's column 1 is tried. For example, "Bleu" is kept,
                                        ' while an unknown name ends as "Wifi_Test" unless a later
                                        ' line gives a known one.
                                        If List_Machine_Name_Use = "" Then
                                            List_Machine_Name_Use = wpts_days_ori(1)
                                        End If
                                        If CoulNameList.IndexOf(List_Machine_Name_Use) < 0 Then
                                            List_Machine_Name_Use = ""
                                        End If

                                        Dim wpts_text_c = New Coordinate
                                        Try
                                            ' Implicit String-to-Double conversion here follows
                                            ' the current culture; a failure jumps to the Catch
                                            ' below and the point is dropped but still counted.
                                            wpts_text_c.X = wpts_days_ori(2)
                                            wpts_text_c.Y = wpts_days_ori(3)
                                            ' Gap threshold in coordinate units: the setting as
                                            ' given up to 250, 50 above that, and 350 whenever
                                            ' UseBluetoothSensor is set. For example, 120 stays
                                            ' 120 and 300 becomes 50.
                                            Dim tempp_sstestt As Double = SettingsModule.Settings.DistanceEntre2P
                                            If tempp_sstestt > 250 Then
                                                tempp_sstestt = 50
                                            End If

                                            If SettingsModule.Settings.UseBluetoothSensor = True Then
                                                tempp_sstestt = 350
                                            End If

                                            If My_Last_Point_Coord_InMachineOK IsNot Nothing Then
                                                Try
                                                    If My_Last_Point_Coord_InMachineOK.IsEmpty = False Then

                                                        ' Distance is measured in the file's own coordinate
                                                        ' units, since "|" coordinates are not reprojected.
                                                        Dim my_dis_pt As Double = wpts_text_c.Distance(My_Last_Point_Coord_InMachineOK)
                                                        ' Points closer than the threshold to the last
                                                        ' accepted point extend the current piece.
                                                        If my_dis_pt < tempp_sstestt Then
                                                            My_Line.AddCoordinate(wpts_text_c)
                                                            My_Last_Point_Coord_InMachineOK = wpts_text_c
                                                        Else
                                                            My_Last_Point_Coord_InMachineOK = wpts_text_c
                                                            If My_Line.IsEmpty = False Then
                                                                If My_Line.Length > 1 Then
                                                                    If List_Machine_Name_Use = "" Then
                                                                        List_Machine_Name_Use = "Wifi_Test"
                                                                    End If
                                                                    SaveTrackFeature(My_Line, List_Machine_Name_Use)
                                                                End If
                                                            End If

                                                            My_Line = New Polyline
                                                        End If
                                                    Else
                                                        ' First point of the pass: starts the line and
                                                        ' becomes the reference for the distance test.
                                                        My_Line.AddCoordinate(wpts_text_c)
                                                        My_Last_Point_Coord_InMachineOK = wpts_text_c
                                                    End If
                                                Catch ex As Exception

                                                End Try
                                            Else
                                                My_Line.AddCoordinate(wpts_text_c)
                                                My_Last_Point_Coord_InMachineOK = wpts_text_c
                                            End If
                                        Catch ex As Exception
                                        End Try

                                        Nb_Point_In_Line += 1
                                    End If

                                ElseIf wpts_days_ori.Length = 5 Then

                                    ' Waypoint lines are imported only during the first identifier
                                    ' pass, so each is saved once; they bypass the machine filter,
                                    ' and none are imported when no identifier was collected.
                                    If s = 0 Then ImportWaypointLine(r_point_wifi)
                                ElseIf wpts_days_Windows.Length >= 4 Then

                                    ' "#" lines use the same machine filter and identifier
                                    ' matching as the "|" format.
                                    If Is_List_Machine = True Then
                                        If List_Machine_Name.IndexOf(wpts_days_Windows(0).ToUpper) < 0 Then
                                            Continue Do
                                        End If
                                    End If

                                    If If(wpts_days_Windows(0).StartsWith("WPTS_WLI"), Replace(wpts_days_Windows(0), "WPTS_WLI", ""), wpts_days_Windows(0)) = List_Machine_Feat_ID(s) Then

                                        If List_Machine_Name_Use = "" Then
                                            List_Machine_Name_Use = wpts_days_Windows(1)
                                        End If
                                        If CoulNameList.IndexOf(List_Machine_Name_Use) < 0 Then
                                            List_Machine_Name_Use = ""
                                        End If

                                        Dim wpts_text_c_ll = New Coordinate
                                        Try
                                            ' Invariant culture is used, so "." is always the
                                            ' decimal separator; an unparsable line is skipped
                                            ' without being counted.
                                            If Double.TryParse(wpts_days_Windows(2), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, wpts_text_c_ll.X) = False Then
                                                Continue Do
                                            End If
                                            If Double.TryParse(wpts_days_Windows(3), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, wpts_text_c_ll.Y) = False Then
                                                Continue Do
                                            End If
                                            Dim MyTime As Int64
                                            ' Column 4 must be an integer time, parsed with the
                                            ' current culture; the speed test divides distance by
                                            ' the difference of these values.
                                            If Int64.TryParse(wpts_days_Windows(4), MyTime) = False Then
                                                Continue Do
                                            End If

                                            ' Reprojects from WGS84 into the cache's spatial
                                            ' reference, so the distances below are in map units.
                                            Dim wpts_text_c As Coordinate = MobileCache1.SpatialReference.FromWgs84(wpts_text_c_ll)

                                            If My_Last_Point_Coord_InMachineOK IsNot Nothing Then
                                                Try
                                                    If My_Last_Point_Coord_InMachineOK.IsEmpty = True Then
                                                        My_Line.AddCoordinate(wpts_text_c)
                                                        My_Last_Point_Coord_InMachineOK = wpts_text_c
                                                        My_Last_Time = MyTime

                                                    Else
                                                        ' A point joins the piece only if it lies under 500
                                                        ' units away and distance divided by time difference
                                                        ' is under 40. For example, 300 over 10 gives 30 and
                                                        ' joins, while 300 over 5 gives 60 and starts a new
                                                        ' piece. Equal times divide by zero, giving infinity
                                                        ' or NaN, which fails the test and forces a break.
                                                        Dim My_Dist_m As Double = wpts_text_c.Distance(My_Last_Point_Coord_InMachineOK)
                                                        Dim my_Dist_s As Double = Math.Abs(My_Last_Time - MyTime)
                                                        Dim my_Dist_Coeff As Double = My_Dist_m / my_Dist_s
                                                        If My_Dist_m < 500 AndAlso my_Dist_Coeff < 40 Then
                                                            My_Line.AddCoordinate(wpts_text_c)
                                                            My_Last_Point_Coord_InMachineOK = wpts_text_c
                                                            My_Last_Time = MyTime
                                                        Else
                                                            ' On a break the current piece is saved if its
                                                            ' length exceeds 1, and the new piece already
                                                            ' contains the current point.
                                                            My_Last_Point_Coord_InMachineOK = wpts_text_c
                                                            My_Last_Time = MyTime
                                                            If My_Line.IsEmpty = False Then
                                                                If My_Line.Length > 1 Then
                                                                    If List_Machine_Name_Use = "" Then
                                                                        List_Machine_Name_Use = "Wifi_Test"
                                                                    End If
                                                                    SaveTrackFeature(My_Line, List_Machine_Name_Use)
                                                                End If
                                                            End If
                                                            My_Line = New Polyline
                                                            My_Line.AddCoordinate(wpts_text_c)
                                                        End If

                                                    End If
                                                Catch ex As Exception

                                                End Try
                                            Else
                                                My_Line.AddCoordinate(wpts_text_c)
                                                My_Last_Point_Coord_InMachineOK = wpts_text_c
                                                My_Last_Time = MyTime
                                            End If
                                        Catch ex As Exception
                                        End Try
                                        Nb_Point_In_Line += 1
                                    End If

                                End If
                            End If

                        Loop Until r_point_wifi Is Nothing
                    End Using

                    ' After the pass, the remaining open piece is saved if it is not empty and more
                    ' than one matching line was counted for this machine. The count includes "|"
                    ' lines whose coordinates failed to convert.
                    If Nb_Point_In_Line > 1 Then
                        If List_Machine_Name_Use = "" Then
                            List_Machine_Name_Use = "Wifi_Test"
                        End If
                        If My_Line.IsEmpty = False Then SaveTrackFeature(My_Line, List_Machine_Name_Use)
                        My_Line = New Polyline
                        ' Clears the receive button's text once a track has been finished, and
                        ' Invalidate forces a repaint.
                        ButTReceiveWifi.Text = ""
                        ButTReceiveWifi.Invalidate()
                        Nb_Point_In_Line = 0
                    End If
                Next
            End If

            ' The received-location counter is reset whether or not the file existed.
            _receivedLocationCount = 0


            Return True
        Catch ex As Exception

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds a new list on each call in a fixed order; "Wifi_Test", the fallback label, is one of
    ''' the entries.
    ''' </summary>
    Public Shared Function GetColor() As System.Collections.ArrayList
        Dim col_name As New ArrayList

        col_name.Add("Aucune")
        col_name.Add("Aqua")
        col_name.Add("Aquamarine")
        col_name.Add("Bleu")
        col_name.Add("Bleu_Cyan")
        col_name.Add("Bleu_Cyan_Foncé")
        col_name.Add("Bleu_Foncé")
        col_name.Add("Bleu_Ardoise")
        col_name.Add("Bleu_Ardoise_Moyen")
        col_name.Add("Bleu_Royal")
        col_name.Add("Bois_De_Rose")
        col_name.Add("Brown")
        col_name.Add("Burly_Wood")
        col_name.Add("Cadet_Blue")
        col_name.Add("Chaîne")
        col_name.Add("Chaux")
        col_name.Add("Chaux_Vert")
        col_name.Add("Cyan")
        col_name.Add("Dark_Cyan")
        col_name.Add("Dark_Golden_Rod")
        col_name.Add("Gris_Foncé")
        col_name.Add("Jaune_Foncé")
        col_name.Add("Dark_Khaki")
        col_name.Add("Violet_Foncé")
        col_name.Add("OliveDrab_Foncé")
        col_name.Add("Orange_Foncé")
        col_name.Add("Orchidée_Foncé")
        col_name.Add("Turquoise_Foncé")
        col_name.Add("Wifi_Test")
        col_name.Add("Jaune")
        col_name.Add("Fuchsia")
        col_name.Add("Goldenro")
        col_name.Add("Gris")
        col_name.Add("Vert")
        col_name.Add("Vert_Clair")
        col_name.Add("Green_Yellow")
        col_name.Add("Honeydew")
        col_name.Add("Indigo")

        Return col_name
    End Function


    ''' <summary>
    ''' Saves a single five-field "|" line as a waypoint polygon named by column 4; malformed lines
    ''' and every error are silently ignored.
    ''' </summary>
    Private Sub ImportWaypointLine(ByVal wptsLine As String)


        ' Waypoint import as a whole is switched off by the SendWpts setting.
        If SettingsModule.Settings.SendWpts = False Then
            Exit Sub
        End If

        Try

            Dim wptsName As String
            Dim wpts_days As New Point
            Dim wpts_days_ori() As String = wptsLine.Split("|")
            ' Requires exactly five fields with numeric X and Y in columns 2 and 3, the same
            ' layout ImportWaypoints reads.
            If wpts_days_ori.Length <> 5 Then
                Exit Sub
            End If
            If IsNumeric(wpts_days_ori(2)) = False Then
                Exit Sub
            End If
            If IsNumeric(wpts_days_ori(3)) = False Then
                Exit Sub
            End If
            wptsName = wpts_days_ori(4)
            Dim wpts_text_c = New Coordinate
            Try
                ' Conversion goes through ParseLocaleDouble, whereas ImportWaypoints assigns the
                ' strings directly.
                wpts_text_c.X = ParseLocaleDouble(wpts_days_ori(2))
                wpts_text_c.Y = ParseLocaleDouble(wpts_days_ori(3))
                wpts_days.AddCoordinate(wpts_text_c)

                If wpts_days IsNot Nothing Then
                    If wpts_days.IsEmpty = False Then
                        SaveWaypointFeature(wpts_days, wptsName)
                    End If
                End If

            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Imports every five-field line of ACTIVE_WPTS.TXT as a waypoint, grouped by column 0. Returns
    ''' True when waypoints are disabled or the file is missing, and False only if an exception
    ''' escapes the outer Try.
    ''' </summary>
    Private Function ImportWaypoints() As Boolean
        If SettingsModule.Settings.SendWpts = False Then
            Return True
        End If

        Try

            Dim Is_List_Machine As Boolean = False
            Dim List_Machine_Name As New ArrayList
            Dim List_Machine_Name_Use As String = ""

            Dim List_Machine_Feat_ID As New ArrayList

            ' Same folder layout as the track file, but reads ACTIVE_WPTS.TXT.
            Dim Wifi_Fichier_Joint_All As String = SettingsModule.Settings.PathProjet & "\Fichier\" & System.IO.Path.Combine(SettingsModule.Settings.ImportWifi, "ACTIVE_WPTS.TXT")
            Dim wpts_days As New Point
            Dim wpts_days_ori() As String

            If File.Exists(Wifi_Fichier_Joint_All) = False Then
                Return True
            End If

            Dim r_point_wifi As String = ""
            Using reader3 As StreamReader = New StreamReader(New FileStream(Wifi_Fichier_Joint_All, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                r_point_wifi = reader3.ReadLine ' skip the first String
                Do
                    r_point_wifi = reader3.ReadLine
                    If r_point_wifi IsNot Nothing Then
                        wpts_days_ori = r_point_wifi.Split("|")
                        If wpts_days_ori.Length = 5 Then
                            ' Identifiers are kept raw here, without prefix stripping, and each
                            ' needs a non-empty column 1 on at least one line.
                            If List_Machine_Feat_ID.IndexOf(wpts_days_ori(0)) < 0 Then
                                If wpts_days_ori(1) <> "" Then
                                    List_Machine_Feat_ID.Add(wpts_days_ori(0))
                                End If
                            End If
                        End If
                    End If
                Loop Until r_point_wifi Is Nothing
            End Using
            If SettingsModule.Settings.UseListMachine = True Then
                Is_List_Machine = True
                If SettingsModule.Settings.ListeDeMAchine = "" Then
                    Is_List_Machine = False
                Else
                    List_Machine_Name.Clear()
                    Dim TotoTest() = Split(SettingsModule.Settings.ListeDeMAchine, "|")
                    For Each Machine_Name In TotoTest
                        If Machine_Name <> "" Then
                            List_Machine_Name.Add(Machine_Name.ToUpper)
                        End If
                    Next
                End If
            End If

            ' One reread per identifier; within a pass only that identifier's lines are saved, so
            ' each qualifying line yields one feature.
            For s = 0 To List_Machine_Feat_ID.Count - 1
                List_Machine_Name_Use = ""
                ' This pass starts at the file's first line without skipping it, so that line is
                ' excluded only if it fails the field-count, numeric or identifier checks.
                Using reader4 As StreamReader = New StreamReader(New FileStream(Wifi_Fichier_Joint_All, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                    Do
                        r_point_wifi = reader4.ReadLine
                        If r_point_wifi Is Nothing Then
                            ' Forces a collection when the end of the file is reached, before
                            ' leaving the pass.
                            GC.Collect()
                            Exit Do
                        End If
                        wpts_days_ori = r_point_wifi.Split("|")
                        If wpts_days_ori.Length = 5 Then
                            If IsNumeric(wpts_days_ori(2)) = False Then
                                Continue Do
                            End If
                            If IsNumeric(wpts_days_ori(3)) = False Then
                                Continue Do
                            End If
                            If Is_List_Machine = True Then
                                If List_Machine_Name.IndexOf(wpts_days_ori(0).ToUpper) < 0 Then
                                    Continue Do
                                End If
                            End If
                            If wpts_days_ori(0) = List_Machine_Feat_ID(s) Then
                                ' The waypoint name comes from column 4 of each line, not from the
                                ' first line of the identifier.
                                List_Machine_Name_Use = wpts_days_ori(4)
                                Dim wpts_text_c = New Coordinate
                                Try
                                    wpts_text_c.X = wpts_days_ori(2)
                                    wpts_text_c.Y = wpts_days_ori(3)
                                    ' A new Point per line makes every line a separate feature
                                    ' rather than a multipoint.
                                    wpts_days = New Point
                                    wpts_days.AddCoordinate(wpts_text_c)
                                    If wpts_days IsNot Nothing Then
                                        If wpts_days.IsEmpty = False Then
                                            SaveWaypointFeature(wpts_days, List_Machine_Name_Use)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Loop Until r_point_wifi Is Nothing
                End Using

            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends one row holding the polyline to the LINE_MEASURE feature source and saves it at
    ''' once, so each call is a separate write.
    ''' </summary>
    Private Sub SaveTrackFeature(MyPolyLine As Polyline, ByVal NameLyr As String)

        Dim MTtable As FeatureDataTable = Me.MobileCache1.FeatureSources("LINE_MEASURE").GetDataTable
        Dim MTrow As FeatureDataRow = MTtable.NewRow
        Try

            ' The row is added to the table before its geometry and name are set; the values are
            ' written only by SaveInFeatureSource.
            MTtable.Rows.Add(MTrow)
            MTrow.Geometry = MyPolyLine
            ' The label is written only if the source has a Name_Line column; otherwise the track
            ' is saved unnamed.
            If MTtable.FeatureSource.Columns.IndexOf("Name_Line") > -1 Then
                MTrow.Item("Name_Line") = NameLyr
            End If

            Dim lastID As Integer = MTtable.SaveInFeatureSource()
            ' Marks the table's pending changes as accepted after the save has written them to the
            ' feature source.
            MTtable.AcceptChanges()
        Catch ex As Exception
            ' Errors are shown to the user instead of being raised, so the calling import
            ' continues with the next piece.
            MsgBox(ex.Message)
        Finally
            MTtable = Nothing
            MTrow = Nothing
            ' Forces a collection after every save, which repeats for each piece and waypoint.
            GC.Collect()

        End Try
    End Sub

    ''' <summary>
    ''' Saves a waypoint to the WPTS source as a polygon, not as a point, with the given name in
    ''' THEMATIQU.
    ''' </summary>
    Private Sub SaveWaypointFeature(Mypoint As Point, ByVal NameLyr As String)

        Dim MTtable As FeatureDataTable = Me.MobileCache1.FeatureSources("WPTS").GetDataTable
        Dim MTrow As FeatureDataRow = MTtable.NewRow
        Try
            ' Buffers the point by 5 units of the cache's spatial reference, turning it into a
            ' small polygon.
            Dim wpt_pt_buffer As Polygon = Mypoint.BufferGeometry(5)
            MTtable.Rows.Add(MTrow)
            MTrow.Geometry = wpt_pt_buffer
            If MTtable.FeatureSource.Columns.IndexOf("Name_Line") > -1 Then
                ' Name_Line is always "Wifi_Test" for waypoints; the caller's name goes to
                ' THEMATIQU when that column exists.
                MTrow.Item("Name_Line") = "Wifi_Test"
            End If

            If MTtable.FeatureSource.Columns.IndexOf("THEMATIQU") > -1 Then

                MTrow.Item("THEMATIQU") = NameLyr
            End If
            MTtable.SaveInFeatureSource()

            MTtable.AcceptChanges()
        Catch ex As Exception
            Dim mm As MsgBoxResult
            ' Failures are reported in a message box and not returned, so the caller keeps
            ' importing.
            mm = MsgBox(ex.Message)
        Finally
            MTtable = Nothing
            MTrow = Nothing
            GC.Collect()

        End Try
    End Sub


End Class
End Namespace
