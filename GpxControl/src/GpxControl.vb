' Reads GPX files with LINQ to XML and turns their waypoints and trackpoints into plain text,
' per-track DataTables or one merged and annotated table. Every public function first compares its
' SerialNum argument with the shared SerialNumber. On a mismatch it shows a message and returns an
' empty string or Nothing. Otherwise it loads the file through GetGpxDoc, picks the element
' namespace with GetGpxNameSpace and queries the wpt or trk/trkpt elements. MergeGPXTracks runs a
' fixed pipeline: it appends all points from many files into one table, then SelectDistinct keeps
' one row per timestamp second in time order. AddAttribut then derives distance, speed, interval,
' pause and traction flags from each pair of consecutive rows, and SuppPauseCourte clears pause
' runs that are too short. The speed and pause thresholds come from stored application settings
' read through GetSetting, with built-in defaults.
Imports System.Text
''' <summary>
''' Every member is Shared, and the class keeps no per-instance state, so callers use it only
''' through its public Shared functions.
''' </summary>
Public Class GpxControl

    ''' <summary>
    ''' Reference value that each public entry point compares against its SerialNum argument before
    ''' doing any work.
    ''' </summary>
    Private Shared SerialNumber As String = "28-0670-975-5"

    ''' <summary>
    ''' Loads the GPX file as an XDocument, or returns Nothing on any load or parse failure without
    ''' showing a message; every caller checks for Nothing and returns early.
    ''' </summary>
    Private Shared Function GetGpxDoc(ByVal sFile As String) As XDocument
        Dim gpxDoc As XDocument

        Try
            gpxDoc = XDocument.Load(sFile)
            Return gpxDoc
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Picks the namespace used to build the wpt, trk, trkpt and child element names. It searches
    ''' the whole serialized document text, so a URI found anywhere, even inside an attribute value,
    ''' counts. The tests run in order: GPX 1.1 wins over GPX 1.0, which wins over the GPX
    ''' extensions v3 namespace. Elements in any other namespace are not found by the queries.
    ''' </summary>
    Private Shared Function GetGpxNameSpace(ByVal gpxDoc As XDocument) As XNamespace
        If InStr(gpxDoc.ToString, "http://www.topografix.com/GPX/1/1") > 0 Then
            Return XNamespace.Get("http://www.topografix.com/GPX/1/1")
        ElseIf InStr(gpxDoc.ToString, "http://www.topografix.com/GPX/1/0") > 0 Then
            Return XNamespace.Get("http://www.topografix.com/GPX/1/0")
        ElseIf InStr(gpxDoc.ToString, "http://www.garmin.com/xmlschemas/GpxExtensions/v3") > 0 Then
            Return XNamespace.Get("http://www.garmin.com/xmlschemas/GpxExtensions/v3")
        Else
            ' With no known URI in the text, GPX 1.1 is assumed, and a file using no namespace
            ' then yields no elements.
            Return XNamespace.Get("http://www.topografix.com/GPX/1/1")
        End If
    End Function
    ''' <summary>
    ''' Shows the invalid-number message; callers ignore the False it returns and return their own
    ''' empty value.
    ''' </summary>
    Private Shared Function BadNumber() As Boolean
        MsgBox("Invalid serial number")
        Return False
    End Function


    ''' <summary>
    ''' Returns one text line per wpt element with name, coordinates, elevation and comment. It
    ''' returns an empty string on a serial mismatch or an unreadable file.
    ''' </summary>
    Public Shared Function LoadGPXWaypoints(ByVal sFile As String, ByVal SerialNum As String) As String
        ' The same guard opens every public function, and nothing is read from disk before the
        ' serial matches.
        If SerialNum <> SerialNumber Then
            BadNumber()
            Return ""
        End If

        Dim gpxDoc As XDocument = GetGpxDoc(sFile)
        If gpxDoc Is Nothing Then
            Return ""
        End If
        Dim gpxWithNamespace_Renamed As XNamespace = GetGpxNameSpace(gpxDoc)
        ' The query is lazy and runs during the For Each below. Optional child elements that are
        ' absent become Nothing and print as empty. The lat and lon attributes are read through
        ' .Value, so a wpt without them raises an exception during enumeration.
        Dim query = From waypoint In gpxDoc.Descendants(gpxWithNamespace_Renamed + "wpt") Select New With {.Latitude = waypoint.Attribute("lat").Value, .Longitude = waypoint.Attribute("lon").Value, .Elevation = If((waypoint.Element(gpxWithNamespace_Renamed + "ele") IsNot Nothing), waypoint.Element(gpxWithNamespace_Renamed + "ele").Value, Nothing), .Name = If((waypoint.Element(gpxWithNamespace_Renamed + "name") IsNot Nothing), waypoint.Element(gpxWithNamespace_Renamed + "name").Value, Nothing), .cmt = If((waypoint.Element(gpxWithNamespace_Renamed + "cmt") IsNot Nothing), waypoint.Element(gpxWithNamespace_Renamed + "cmt").Value, Nothing)}
        Dim sb As New StringBuilder()
        For Each wpt In query
            ' Each line ends with a space followed by a line feed, for example "Name:A
            ' Latitude:45.1 Longitude:5.2 Elevation:210 Cmt: ".
            sb.Append(String.Format("Name:{0} Latitude:{1} Longitude:{2} Elevation:{3} Cmt:{4} " & vbLf, wpt.Name, wpt.Latitude, wpt.Longitude, wpt.Elevation, wpt.cmt))
        Next
        Return sb.ToString


    End Function
    ''' <summary>
    ''' Returns one text line per trackpoint, prefixed by its track name, then the track name alone
    ''' after that track's points. It also shows a message box with the track count, the point count
    ''' and the text length.
    ''' </summary>
    Public Shared Function LoadGPXTracks(ByVal sFile As String, ByVal SerialNum As String) As String

        If SerialNum <> SerialNumber Then
            BadNumber()
            Return ""
        End If

        Dim gpxDoc As XDocument = GetGpxDoc(sFile)
        If gpxDoc Is Nothing Then
            Return ""
        End If
        Dim gpxWithNamespace_Renamed As XNamespace = GetGpxNameSpace(gpxDoc)
        Dim nbTrack As Integer = 0
        Dim nbtrPoint As Integer = 0
        ' Descendants gathers trkpt elements from every trkseg of the track into one flat
        ' sequence, so segment boundaries are lost. Segs is itself a lazy query, evaluated again
        ' each time it is enumerated.
        Dim query = From track In gpxDoc.Descendants(gpxWithNamespace_Renamed + "trk") Select New With {.Name = If((track.Element(gpxWithNamespace_Renamed + "name") IsNot Nothing), track.Element(gpxWithNamespace_Renamed + "name").Value, Nothing), .Segs = From trackpoint In track.Descendants(gpxWithNamespace_Renamed + "trkpt") Select New With {.Latitude = trackpoint.Attribute("lat").Value, .Longitude = trackpoint.Attribute("lon").Value, .Elevation = If((trackpoint.Element(gpxWithNamespace_Renamed + "ele") IsNot Nothing), trackpoint.Element(gpxWithNamespace_Renamed + "ele").Value, Nothing), .Time = If((trackpoint.Element(gpxWithNamespace_Renamed + "time") IsNot Nothing), trackpoint.Element(gpxWithNamespace_Renamed + "time").Value, Nothing)}}
        Dim sb As New StringBuilder()
        For Each track In query
            For Each trp In track.Segs
                sb.Append(String.Format("Track:{0} - Latitude:{1} Longitude:{2} Elevation:{3} Date:{4}" & vbLf, track.Name, trp.Latitude, trp.Longitude, trp.Elevation, trp.Time))
                nbtrPoint += 1
            Next
            ' A line holding only the track name closes each track's block of points.
            sb.Append(track.Name & vbLf)

            nbTrack += 1
        Next
        ' The counts are shown to the user here, and only the text is returned.
        MsgBox("Nbtrack = " & nbTrack.ToString & vbCrLf & "nbtrPoint = " & nbtrPoint.ToString & vbCrLf & sb.Length.ToString)
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Builds the "Waypoint" table from the GetWpTable layout, one row per usable wpt. It returns
    ''' Nothing when the file cannot be loaded or holds no wpt element.
    ''' </summary>
    Private Shared Function GetGPSWPoint(ByVal sFile As String) As DataTable
        Dim gpxDoc As XDocument = GetGpxDoc(sFile)
        If gpxDoc Is Nothing Then
            Return Nothing
        End If
        Dim gpxWithNamespace_Renamed As XNamespace = GetGpxNameSpace(gpxDoc)
        Dim dtWP As DataTable = New DataTable
        Dim bOk As Boolean = False
        Dim fArray As ArrayList = New ArrayList

        ' This query adds sym and time to the waypoint fields used in LoadGPXWaypoints, matching
        ' the seven columns of GetWpTable by position.
        Dim query = From waypoint In gpxDoc.Descendants(gpxWithNamespace_Renamed + "wpt") Select New With {.Latitude = waypoint.Attribute("lat").Value, .Longitude = waypoint.Attribute("lon").Value, .Elevation = If((waypoint.Element(gpxWithNamespace_Renamed + "ele") IsNot Nothing), waypoint.Element(gpxWithNamespace_Renamed + "ele").Value, Nothing), .Name = If((waypoint.Element(gpxWithNamespace_Renamed + "name") IsNot Nothing), waypoint.Element(gpxWithNamespace_Renamed + "name").Value, Nothing), .cmt = If((waypoint.Element(gpxWithNamespace_Renamed + "cmt") IsNot Nothing), waypoint.Element(gpxWithNamespace_Renamed + "cmt").Value, Nothing), .sym = If((waypoint.Element(gpxWithNamespace_Renamed + "sym") IsNot Nothing), waypoint.Element(gpxWithNamespace_Renamed + "sym").Value, Nothing), .time = If((waypoint.Element(gpxWithNamespace_Renamed + "time") IsNot Nothing), waypoint.Element(gpxWithNamespace_Renamed + "time").Value, Nothing)}

        dtWP = GetWpTable("Waypoint")
        For Each fw In query
            ' Set for every enumerated waypoint, even one later dropped for a missing coordinate,
            ' so only a file with no wpt at all returns Nothing.
            bOk = True
            Dim drPoint As DataRow = dtWP.NewRow
            ' Missing optional text (Nothing) is stored as an empty string instead of DBNull, so
            ' readers of Name, Elevation, Cmt, Sym and Time always see a string.
            If Not IsDBNull(fw.Name) Then
                If Not fw.Name Is Nothing Then
                    drPoint.Item(0) = fw.Name.ToString
                Else
                    drPoint.Item(0) = ""
                End If
            Else
                drPoint.Item(0) = ""
            End If
            ' A waypoint without latitude or longitude skips to the next one before Rows.Add, so
            ' no partial row enters the table.
            If Not IsDBNull(fw.Latitude) Then
                If Not fw.Latitude Is Nothing Then
                    ' Any comma in the coordinate becomes a dot, so stored coordinates always use
                    ' a dot as decimal separator.
                    drPoint.Item(1) = Replace(fw.Latitude.ToString, ",", ".")
                Else : Continue For
                End If
            Else : Continue For
            End If
            If Not IsDBNull(fw.Longitude) Then
                If Not fw.Longitude Is Nothing Then
                    drPoint.Item(2) = Replace(fw.Longitude.ToString, ",", ".")
                Else : Continue For
                End If
            Else : Continue For
            End If

            If Not IsDBNull(fw.Elevation) Then
                If Not fw.Elevation Is Nothing Then
                    drPoint.Item(3) = fw.Elevation.ToString
                Else
                    drPoint.Item(3) = ""
                End If
            Else
                drPoint.Item(3) = ""
            End If
            If Not IsDBNull(fw.cmt) Then
                If Not fw.cmt Is Nothing Then
                    drPoint.Item(4) = fw.cmt.ToString
                Else
                    drPoint.Item(4) = ""
                End If
            Else
                drPoint.Item(4) = ""
            End If
            If Not IsDBNull(fw.sym) Then
                If Not fw.sym Is Nothing Then
                    drPoint.Item(5) = fw.sym.ToString
                Else
                    drPoint.Item(5) = ""
                End If
            Else
                drPoint.Item(5) = ""
            End If

            If Not IsDBNull(fw.time) Then
                If Not fw.time Is Nothing Then
                    drPoint.Item(6) = fw.time.ToString
                Else
                    drPoint.Item(6) = ""
                End If
            Else
                drPoint.Item(6) = ""
            End If

            dtWP.Rows.Add(drPoint)

        Next
        If Not bOk Then
            Return Nothing
        Else
            Return dtWP
        End If
    End Function
    ''' <summary>
    ''' Returns a list with one GetTpTable-shaped DataTable per trk, named after the track, holding
    ''' latitude, longitude, elevation and time as strings.
    ''' </summary>
    Public Shared Function GetGPXTracks(ByVal sFile As String, ByVal SerialNum As String) As ArrayList

        If SerialNum <> SerialNumber Then
            BadNumber()
            Return Nothing
        End If
        Dim gpxDoc As XDocument = GetGpxDoc(sFile)
        If gpxDoc Is Nothing Then
            Return Nothing
        End If
        Dim gpxWithNamespace_Renamed As XNamespace = GetGpxNameSpace(gpxDoc)
        Dim nbTrack As Integer = 0
        Dim nbtrPoint As Integer = 0
        Dim ArrayFsource As New DataTable
        Dim ArrayFile As New ArrayList
        Dim query = From track In gpxDoc.Descendants(gpxWithNamespace_Renamed + "trk") Select New With {.Name = If((track.Element(gpxWithNamespace_Renamed + "name") IsNot Nothing), track.Element(gpxWithNamespace_Renamed + "name").Value, Nothing), .Segs = From trackpoint In track.Descendants(gpxWithNamespace_Renamed + "trkpt") Select New With {.Latitude = trackpoint.Attribute("lat").Value, .Longitude = trackpoint.Attribute("lon").Value, .Elevation = If((trackpoint.Element(gpxWithNamespace_Renamed + "ele") IsNot Nothing), trackpoint.Element(gpxWithNamespace_Renamed + "ele").Value, Nothing), .Time = If((trackpoint.Element(gpxWithNamespace_Renamed + "time") IsNot Nothing), trackpoint.Element(gpxWithNamespace_Renamed + "time").Value, Nothing)}}

        Dim sb As New StringBuilder()
        For Each track In query
            ' A fresh table is created for each track, so rows never mix between tracks.
            ArrayFsource = GetTpTable(track.Name)

            For Each trp In track.Segs
                Dim drPoint As DataRow = ArrayFsource.NewRow
                drPoint.Item(0) = Replace(trp.Latitude.ToString, ",", ".")
                drPoint.Item(1) = Replace(trp.Longitude.ToString, ",", ".")
                ' Elevation and Time are converted with ToString without a Nothing check, so here
                ' each trackpoint needs ele and time elements or an exception leaves the method.
                drPoint.Item(2) = trp.Elevation.ToString
                drPoint.Item(3) = trp.Time.ToString
                nbtrPoint += 1
                ArrayFsource.Rows.Add(drPoint)

            Next
            ' Tracks keep their file order in the returned list, and a track with no points still
            ' adds an empty table.
            ArrayFile.Add(ArrayFsource)
            nbTrack += 1
        Next
        Return ArrayFile

    End Function
    ''' <summary>
    ''' Takes a list whose items convert with ToString to GPX file paths. It returns a one-element
    ''' list holding a single table of every trackpoint from all readable files, deduplicated by
    ''' timestamp second, sorted by time and annotated by AddAttribut.
    ''' </summary>
    Public Shared Function MergeGPXTracks(ByVal ArrayFile As ArrayList, ByVal SerialNum As String) As ArrayList

        If SerialNum <> SerialNumber Then
            BadNumber()
            Return Nothing
        End If
        Dim lReturn As ArrayList = New ArrayList
        Dim MasterTable As DataTable = New DataTable
        ' The master table shares the GetTrieTpTable schema with each per-track table, which Merge
        ' below relies on to line up the columns.
        MasterTable = GetTrieTpTable("AllData")
        For i As Integer = 0 To ArrayFile.Count - 1
            Dim sfile As String = ArrayFile(i).ToString
            Dim gpxDoc As XDocument = GetGpxDoc(sfile)
            If gpxDoc Is Nothing Then
                ' An unreadable file is skipped silently, and the merge goes on with the next
                ' path.
                Continue For
            End If
            Dim gpxWithNamespace_Renamed As XNamespace = GetGpxNameSpace(gpxDoc)
            Dim nbTrack As Integer = 0
            Dim nbtrPoint As Integer = 0
            Dim ArrayFsource As DataTable = New DataTable
            Dim query = From track In gpxDoc.Descendants(gpxWithNamespace_Renamed + "trk") Select New With {.Name = If((track.Element(gpxWithNamespace_Renamed + "name") IsNot Nothing), track.Element(gpxWithNamespace_Renamed + "name").Value, Nothing), .Segs = From trackpoint In track.Descendants(gpxWithNamespace_Renamed + "trkpt") Select New With {.Latitude = trackpoint.Attribute("lat").Value, .Longitude = trackpoint.Attribute("lon").Value, .Elevation = If((trackpoint.Element(gpxWithNamespace_Renamed + "ele") IsNot Nothing), trackpoint.Element(gpxWithNamespace_Renamed + "ele").Value, Nothing), .Time = If((trackpoint.Element(gpxWithNamespace_Renamed + "time") IsNot Nothing), trackpoint.Element(gpxWithNamespace_Renamed + "time").Value, Nothing)}}

            Dim datInt As DateTime
            Dim sb As New StringBuilder()
            For Each track In query
                ' Indexes written below follow GetTrieTpTable: 0 Latitude, 1 Longitude, 3 DateTP,
                ' then 9 to 14 for year down to second; Elevation and the computed columns stay
                ' DBNull here.
                ArrayFsource = GetTrieTpTable(track.Name)
                For Each trp In track.Segs
                    Dim drPoint As DataRow = ArrayFsource.NewRow
                    drPoint.Item(0) = Replace(trp.Latitude.ToString, ",", ".")
                    drPoint.Item(1) = Replace(trp.Longitude.ToString, ",", ".")
                    drPoint.Item(3) = trp.Time.ToString

                    ' CDate parses the time with the current culture, and there is no handler in
                    ' this loop, so a trackpoint without a parsable time raises an exception out
                    ' of the method.
                    datInt = CDate(trp.Time.ToString)

                    ' The date parts go into Int32 columns so SelectDistinct can sort and compare
                    ' on them, for example 2023-05-04T10:15:30Z fills 2023, 5, 4, 10, 15, 30 (hour
                    ' as parsed, possibly shifted to local time).
                    drPoint.Item(9) = datInt.Year
                    drPoint.Item(10) = datInt.Month
                    drPoint.Item(11) = datInt.Day
                    drPoint.Item(12) = datInt.Hour
                    drPoint.Item(13) = datInt.Minute
                    drPoint.Item(14) = datInt.Second

                    nbtrPoint += 1
                    ArrayFsource.Rows.Add(drPoint)
                Next
                ' No primary key is defined, so Merge appends the track's rows to the master table
                ' instead of matching existing ones.
                MasterTable.Merge(ArrayFsource)
                nbTrack += 1
            Next
        Next


        ' Key columns for deduplication and sorting; the order from year to second makes the sort
        ' chronological.
        Dim fArray As ArrayList = New ArrayList
        fArray.Add("annee")
        fArray.Add("Mois")
        fArray.Add("Jour")
        fArray.Add("Heures")
        fArray.Add("Minutes")
        fArray.Add("Seconde")

        Dim MasterTableRED As DataTable = New DataTable
        ' Must run before AddAttribut, because that method pairs each row with the one before it
        ' and so needs rows in time order with one per second.
        MasterTableRED = SelectDistinct(MasterTable, fArray)
        MasterTableRED = AddAttribut(MasterTableRED)
        lReturn.Add(MasterTableRED)

        Return lReturn
    End Function
    ''' <summary>
    ''' Fills Distance, Speed, Frequence, Pause and traction on every row except the first, each
    ''' from the row and its predecessor in table order. It then commits the changes and hands the
    ''' table to SuppPauseCourte for pause cleanup.
    ''' </summary>
    Private Shared Function AddAttribut(ByVal dt As DataTable) As DataTable
        Dim Count As Integer = 0
        Dim drOld As DataRow
        For Each dr As DataRow In dt.Rows
            ' The first row has no predecessor, so its computed columns stay DBNull; later methods
            ' skip DBNull pause values.
            If Count = 0 Then
                drOld = dr
            Else
                ' The string coordinates at indexes 0 and 1 are converted to Double on the call;
                ' "M" makes distance return meters.
                Dim D As Double = distance(drOld(0), drOld(1), dr(0), dr(1), "M")

                ' The names "distance" and "traction" resolve to the Distance and traction columns
                ' through the DataColumnCollection's case-insensitive fallback.
                dr("distance") = D

                ' Speed in km/h from the meters above and the two DateTP strings at index 3.
                Dim Speed As Double = GetSpeed(D, drOld(3), dr(3))

                dr("Speed") = Speed

                ' Interval between the two points as text such as "5 sec.", later parsed back by
                ' SpeedVersusFrequence and by the pause methods.
                Dim Freq As String = GetFrequence(drOld(3), dr(3))
                dr("Frequence") = Freq

                ' UseRecolt True with a user speed of 0 sets the threshold at 0.1 km/h, so only
                ' near-stationary points get "X".
                Dim Pause As String = GetTMPPauseBySp(Speed, True, 0)
                dr("Pause") = Pause

                Dim Traction As String = GetTraction(Speed, Freq)
                dr("traction") = Traction

                ' The current row becomes the predecessor, so each row is compared only with the
                ' one just before it.
                drOld = dr

            End If

            Count += 1


            ' Commits pending edits every 5000 rows so the table does not keep both original and
            ' current values for every edited row. Resetting to 1 rather than 0 keeps later rows
            ' out of the first-row branch above.
            If Count > 5000 Then dt.AcceptChanges() : Count = 1

        Next

        dt.AcceptChanges()
        ' Pause flags must already be set for every row before short runs can be measured and
        ' cleared.
        dt = SuppPauseCourte(dt)

        Return dt

    End Function
    ''' <summary>
    ''' Extends pause runs across short gaps. After each run of "X" rows it looks ahead a small
    ''' window, and if another "X" appears there, the rows in between are marked too. For example,
    ''' an average interval of 5 s gives 10 minutes of pause, 10 * 60 / 5 = 120 points, and a window
    ''' of 12 rows.
    ''' </summary>
    Private Shared Function AddSeqPause(ByVal dt As DataTable) As DataTable
        Dim moyFreq As Integer
        Dim SomFreq As Double = 0
        Dim drp As DataRow
        For Each dr As DataRow In dt.Rows
            ' Rows with DBNull Frequence still count in the divisor below, so they pull the
            ' average interval down.
            If Not IsDBNull(dr("Frequence")) Then
                Dim sFreq As String = dr("Frequence")
                sFreq = Replace(sFreq, " sec.", "")
                SomFreq = SomFreq + Val(Replace(sFreq, ",", "."))
            End If
        Next
        ' The average interval is rounded to a whole number of seconds, because it picks the pause
        ' setting and divides the pause duration.
        moyFreq = Math.Round(SomFreq / dt.Rows.Count, 0)
        Dim pausem As Double = TempPauseVersusFreq(moyFreq)
        ' The pause duration is treated as minutes: times 60 gives seconds, and dividing by the
        ' average seconds between points gives a count of points.
        Dim totalisation As Integer = CInt(Math.Round(pausem * 60 / moyFreq, 0))

        ' The window is 10 percent of that point count, with a minimum of one row.
        Dim interval As Integer = CInt(Math.Round(totalisation * 10 / 100, 0))
        If interval = 0 Then interval = 1
        Dim counttotal As Integer = 0
        Dim countbef As Integer = 0
        For j As Integer = 0 To dt.Rows.Count - 1
            drp = dt.Rows(j)
            If Not IsDBNull(drp("Pause")) Then
                If drp("Pause") = "X" Then


                    ' Moves j to the first row after the current run of "X" rows, or to the last
                    ' row; changing j inside the For loop also changes where the outer scan
                    ' resumes.
                    Do While (drp("Pause") = "X") And j < dt.Rows.Count - 1
                        j = j + 1
                        drp = dt.Rows(j)
                    Loop
                    Dim Start As Integer = j
                    Dim i As Integer
                    ' Looks ahead from the first non-pause row. Exit For leaves i on the next "X",
                    ' and if the window ends without one, i is one past the window.
                    For i = Start To interval + Start

                        ' Reaching the last row during the look-ahead ends the whole scan through
                        ' EndRows, which commits and returns.
                        If i = dt.Rows.Count - 1 Then GoTo EndRows

                        drp = dt.Rows(i)

                        If drp("Pause") = "X" Then
                            Exit For
                        End If

                    Next
                    ' When i differs from j, rows j through i are set to "X", and the outer loop
                    ' resumes after i.
                    If i <> j Then
                        For m As Integer = j To i
                            Dim drp2 As DataRow = dt.Rows(m)
                            drp2("Pause") = "X"
                        Next
                        j = i
                    End If
                End If
            End If
            counttotal = counttotal + 1

            ' Same batched AcceptChanges as in AddAttribut.
            If counttotal > 5000 Then dt.AcceptChanges() : counttotal = 1
        Next
EndRows:
        dt.AcceptChanges()
        Return dt
    End Function
    ''' <summary>
    ''' Clears the pause flag on runs of consecutive "X" rows that are shorter than the configured
    ''' pause duration, counted in points. Longer runs keep their marks. Rows whose Pause is DBNull
    ''' are skipped and do not end a run.
    ''' </summary>
    Private Shared Function SuppPauseCourte(ByVal dt As DataTable) As DataTable
        Dim moyFreq As Double
        Dim SomFreq As Double = 0
        Dim drp As DataRow
        Dim countPause As Integer = 0
        For Each dr As DataRow In dt.Rows
            If Not IsDBNull(dr("Frequence")) Then
                Dim sFreq As String = dr("Frequence")
                sFreq = Replace(sFreq, " sec.", "")
                SomFreq = SomFreq + Val(Replace(sFreq, ",", "."))
            End If
        Next
        Dim moyf As Integer
        ' An empty table falls back to an interval of 150 s, which selects the above-19-seconds
        ' pause setting.
        If dt.Rows.Count <= 0 Then
            moyf = 150
        Else
            ' Math.Max keeps the divisor below at least 1 when the rounded average interval is 0.
            moyf = Math.Max(1, CInt(Math.Round(SomFreq / dt.Rows.Count, 0)))
        End If
        Dim pausem As Double = TempPauseVersusFreq(moyf)
        ' Example: an average of 30 s selects the 25-minute default, so 25 * 60 / 30 = 50; runs of
        ' fewer than 50 "X" rows are cleared.
        Dim timeinter As Integer = Math.Round(pausem * 60 / moyf, 0)

        Dim indexbefore As Integer = 0
        Dim countPause2 As Integer = 0
        For j As Integer = 0 To dt.Rows.Count - 1
            drp = dt.Rows(j)
            ' Rows with a DBNull pause, such as the first row, are skipped and leave the current
            ' run count unchanged.
            If Not IsDBNull(drp("Pause")) Then
                If drp("Pause") = "X" Then
                    Dim count As Integer = j
                    ' indexbefore = 0 marks that no run is open, so the first "X" sets it to j - 1
                    ' and the contiguity test below succeeds; a run starting at row 0 sets it to
                    ' -1.
                    If indexbefore = 0 Then
                        indexbefore = count - 1
                    End If
                    ' An "X" directly after the previous "X" extends the run.
                    If count = (indexbefore + 1) Then
                        countPause2 = countPause2 + 1
                        indexbefore = count
                    Else
                        ' An "X" that does not directly follow the previous one closes the open
                        ' run and is not itself counted into a new run.
                        If countPause2 > 0 Then
                            If countPause2 < timeinter Then
                                Dim begin As Integer = j - 1 - countPause2
                                For k As Integer = begin To j - 1
                                    Dim drp2 As DataRow = dt.Rows(k)
                                    drp2("Pause") = ""
                                Next
                                countPause2 = 0
                                indexbefore = 0
                            Else
                                countPause2 = 0
                                indexbefore = 0
                            End If
                        End If
                    End If
                Else
                    ' A non-pause row closes the open run. Example: "X" at rows 5 and 6, then row
                    ' 7 blank, gives countPause2 = 2 and begin = 7 - 1 - 2 = 4, so rows 4 to 6 get
                    ' "" when 2 is below the point threshold.
                    If countPause2 > 0 Then
                        If countPause2 < timeinter Then
                            Dim begin As Integer = j - 1 - countPause2
                            For k As Integer = begin To j - 1
                                Dim drp2 As DataRow = dt.Rows(k)
                                drp2("Pause") = ""
                            Next
                            countPause2 = 0
                            indexbefore = 0
                        Else
                            countPause2 = 0
                            indexbefore = 0
                        End If
                    End If
                End If

            End If

            countPause += 1
            If countPause > 5000 Then dt.AcceptChanges() : countPause = 1
        Next
        ' A run still open when the last row is reached is not measured, so it keeps its marks
        ' whatever its length.
        dt.AcceptChanges()
        Return dt
    End Function

    ''' <summary>
    ''' Returns a new table with dt's schema holding one row per distinct combination of the fArray
    ''' columns, in ascending order of those columns. Within a group of equal keys, the first row in
    ''' sort order is kept.
    ''' </summary>
    Private Shared Function SelectDistinct(ByVal dt As DataTable, ByVal fArray As ArrayList) As DataTable
        Dim prevRow As DataRow = Nothing
        Dim lastIndex As Integer
        Dim order As String = ""
        For lastIndex = 0 To fArray.Count - 1
            order = order & CStr(fArray(lastIndex)) & " ASC, "
        Next
        ' Removes only the final comma, leaving a trailing space, for example "annee ASC, Mois ASC
        ' " for two keys, which Select accepts as a sort expression.
        order = order.Remove(order.LastIndexOf(","), 1)
        Dim table As DataTable = dt.Clone
        table.Clear()
        ' An empty filter selects every row, and the second argument only sets their order.
        Dim allRows As DataRow() = dt.Select("", order)
        Dim index As Integer = 0

        Do While index < allRows.Length
            Dim curRow As DataRow = allRows(index)

            ' Rows with equal keys are adjacent after sorting, so comparing with the previous row
            ' alone is enough to drop duplicates; ImportRow copies the row's values into the new
            ' table.
            If ((prevRow Is Nothing) OrElse (Not CompareRows(prevRow, curRow, fArray))) Then
                table.ImportRow(curRow)
            End If

            prevRow = curRow
            index = index + 1
        Loop
        Return table
    End Function
    ''' <summary>
    ''' Returns True only when every listed column holds the same text in both rows. Values are
    ''' compared as strings, and every column is checked even after a difference is found.
    ''' </summary>
    Private Shared Function CompareRows(ByVal prevRow As DataRow, ByVal curRow As DataRow, ByVal fArray As ArrayList) As Boolean
        Dim areSame As Boolean = True
        Dim lastIndex As Integer
        Dim ColName As String

        For lastIndex = 0 To fArray.Count - 1
            ColName = fArray(lastIndex)
            If CStr(prevRow(ColName)) <> CStr(curRow(ColName)) Then
                areSame = False
            End If
        Next
        Return areSame
    End Function
    ''' <summary>
    ''' Returns per-track tables and/or the waypoint table, depending on OptioTransfert. It returns
    ''' Nothing on a serial mismatch or an unreadable file.
    ''' </summary>
    Public Shared Function GetAllGpxPoint(ByVal sFile As String, ByVal OptioTransfert As Integer, ByVal SerialNum As String) As ArrayList

        If SerialNum <> SerialNumber Then
            BadNumber()
            Return Nothing
        End If
        Dim gpxDoc As XDocument = GetGpxDoc(sFile)
        If gpxDoc Is Nothing Then
            Return Nothing
        End If
        Dim gpxWithNamespace_Renamed As XNamespace = GetGpxNameSpace(gpxDoc)
        Dim nbTrack As Integer = 0
        Dim nbtrPoint As Integer = 0
        Dim ArrayFsource As New DataTable
        Dim ArrayFile As New ArrayList
        ' 0 returns every track table followed by the waypoint table when any waypoint exists; 1
        ' returns track tables only; any other value returns only the waypoint table.
        If OptioTransfert = 0 Then
            Dim query = From track In gpxDoc.Descendants(gpxWithNamespace_Renamed + "trk") Select New With {.Name = If((track.Element(gpxWithNamespace_Renamed + "name") IsNot Nothing), track.Element(gpxWithNamespace_Renamed + "name").Value, Nothing), .Segs = From trackpoint In track.Descendants(gpxWithNamespace_Renamed + "trkpt") Select New With {.Latitude = trackpoint.Attribute("lat").Value, .Longitude = trackpoint.Attribute("lon").Value, .Elevation = If((trackpoint.Element(gpxWithNamespace_Renamed + "ele") IsNot Nothing), trackpoint.Element(gpxWithNamespace_Renamed + "ele").Value, Nothing), .Time = If((trackpoint.Element(gpxWithNamespace_Renamed + "time") IsNot Nothing), trackpoint.Element(gpxWithNamespace_Renamed + "time").Value, Nothing)}}

            Dim sb As New StringBuilder()
            For Each track In query

                ArrayFsource = GetTpTable(track.Name)
                ' Unlike GetGPXTracks, a missing ele or time is stored as an empty string here,
                ' and a read error ends only the current track.
                Try
                    For Each trp In track.Segs
                        Dim drPoint As DataRow = ArrayFsource.NewRow
                        If Not IsDBNull(trp.Latitude) Then
                            If Not trp.Latitude Is Nothing Then
                                drPoint.Item(0) = Replace(trp.Latitude.ToString, ",", ".")
                            Else : Continue For
                            End If
                        Else : Continue For
                        End If
                        If Not IsDBNull(trp.Longitude) Then
                            If Not trp.Latitude Is Nothing Then
                                drPoint.Item(1) = Replace(trp.Longitude.ToString, ",", ".")
                            Else : Continue For
                            End If
                        Else : Continue For
                        End If

                        If Not IsDBNull(trp.Elevation) Then
                            If Not trp.Elevation Is Nothing Then
                                drPoint.Item(2) = trp.Elevation.ToString
                            Else
                                drPoint.Item(2) = ""
                            End If
                        Else
                            drPoint.Item(2) = ""
                        End If
                        If Not IsDBNull(trp.Time) Then
                            If Not trp.Time Is Nothing Then
                                drPoint.Item(3) = trp.Time.ToString
                            Else
                                drPoint.Item(3) = ""
                            End If
                        Else
                            drPoint.Item(3) = ""
                        End If
                        nbtrPoint += 1
                        ArrayFsource.Rows.Add(drPoint)

                    Next
                Catch ex As Exception
                    ' The error is shown per track, and the remaining tracks are still read.
                    MsgBox("Erreur lors de la lecture du tracée " & track.Name, MsgBoxStyle.OkOnly, "Importation de points GPX")
                End Try


                ' The track's table is added even after an error, holding the points read before
                ' the failure.
                ArrayFile.Add(ArrayFsource)
                nbTrack += 1
            Next
            ' GetGPSWPoint loads the file a second time, and since it returns Nothing when there
            ' is no wpt, no empty waypoint table is added.
            Dim Dwp As DataTable = GetGPSWPoint(sFile)
            If Not Dwp Is Nothing Then ArrayFile.Add(Dwp)
        ElseIf OptioTransfert = 1 Then
            Dim query = From track In gpxDoc.Descendants(gpxWithNamespace_Renamed + "trk") Select New With {.Name = If((track.Element(gpxWithNamespace_Renamed + "name") IsNot Nothing), track.Element(gpxWithNamespace_Renamed + "name").Value, Nothing), .Segs = From trackpoint In track.Descendants(gpxWithNamespace_Renamed + "trkpt") Select New With {.Latitude = trackpoint.Attribute("lat").Value, .Longitude = trackpoint.Attribute("lon").Value, .Elevation = If((trackpoint.Element(gpxWithNamespace_Renamed + "ele") IsNot Nothing), trackpoint.Element(gpxWithNamespace_Renamed + "ele").Value, Nothing), .Time = If((trackpoint.Element(gpxWithNamespace_Renamed + "time") IsNot Nothing), trackpoint.Element(gpxWithNamespace_Renamed + "time").Value, Nothing)}}

            Dim sb As New StringBuilder()
            For Each track In query
                ArrayFsource = GetTpTable(track.Name)
                Try
                    For Each trp In track.Segs
                        Dim drPoint As DataRow = ArrayFsource.NewRow
                        If Not IsDBNull(trp.Latitude) Then
                            If Not trp.Latitude Is Nothing Then
                                drPoint.Item(0) = Replace(trp.Latitude.ToString, ",", ".")
                            Else
                                Continue For
                            End If
                        Else : Continue For
                        End If
                        If Not IsDBNull(trp.Longitude) Then
                            If Not trp.Latitude Is Nothing Then
                                drPoint.Item(1) = Replace(trp.Longitude.ToString, ",", ".")
                            Else
                                Continue For
                            End If
                        Else : Continue For
                        End If

                        If Not IsDBNull(trp.Elevation) Then
                            If Not trp.Elevation Is Nothing Then
                                drPoint.Item(2) = trp.Elevation.ToString
                            Else
                                drPoint.Item(2) = ""
                            End If
                        Else
                            drPoint.Item(2) = ""
                        End If
                        If Not IsDBNull(trp.Time) Then
                            If Not trp.Time Is Nothing Then
                                drPoint.Item(3) = trp.Time.ToString
                            Else
                                drPoint.Item(3) = ""
                            End If
                        Else
                            drPoint.Item(3) = ""
                        End If
                        nbtrPoint += 1
                        ArrayFsource.Rows.Add(drPoint)

                    Next
                Catch ex As Exception
                    MsgBox("Erreur lors de la lecture du tracée " & track.Name, MsgBoxStyle.OkOnly, "Importation de points GPX")
                End Try


                ArrayFile.Add(ArrayFsource)
                nbTrack += 1
            Next
        Else
            ' Only the waypoint table, which is Nothing and so not added when the file has no wpt,
            ' leaving an empty list.
            Dim D As DataTable = GetGPSWPoint(sFile)
            If Not D Is Nothing Then ArrayFile.Add(D)
        End If

        Return ArrayFile

    End Function
    ''' <summary>
    ''' Returns a three-item list: a kind label, a track count and a point count. It returns Nothing
    ''' on a serial mismatch or an unreadable file.
    ''' </summary>
    Public Shared Function GetTracksCount(ByVal sFile As String, ByVal SerialNum As String) As ArrayList

        If SerialNum <> SerialNumber Then
            BadNumber()
            Return Nothing
        End If

        Dim gpxDoc As XDocument = GetGpxDoc(sFile)
        If gpxDoc Is Nothing Then
            Return Nothing
        End If
        Dim gpxWithNamespace_Renamed As XNamespace = GetGpxNameSpace(gpxDoc)
        Dim nbTrack As Integer = 0
        Dim nbtrPoint As Integer = 0
        Dim ArrayFile As New ArrayList

        Dim query = From track In gpxDoc.Descendants(gpxWithNamespace_Renamed + "trk") Select New With {.Name = If((track.Element(gpxWithNamespace_Renamed + "name") IsNot Nothing), track.Element(gpxWithNamespace_Renamed + "name").Value, Nothing), .Segs = From trackpoint In track.Descendants(gpxWithNamespace_Renamed + "trkpt") Select New With {.Latitude = trackpoint.Attribute("lat").Value, .Longitude = trackpoint.Attribute("lon").Value, .Elevation = If((trackpoint.Element(gpxWithNamespace_Renamed + "ele") IsNot Nothing), trackpoint.Element(gpxWithNamespace_Renamed + "ele").Value, Nothing), .Time = If((trackpoint.Element(gpxWithNamespace_Renamed + "time") IsNot Nothing), trackpoint.Element(gpxWithNamespace_Renamed + "time").Value, Nothing)}}

        Dim sb As New StringBuilder()
        For Each track In query
            For Each trp In track.Segs
                nbtrPoint += 1
            Next
            nbTrack += 1
        Next
        ' A file is reported as a track file only when it holds at least one trkpt; trk elements
        ' without points fall through to the waypoint branch.
        If nbtrPoint > 0 Then
            ArrayFile.Add("TRACK")
            ArrayFile.Add(nbTrack)
            ArrayFile.Add(nbtrPoint)
        Else
            Dim nbwPoint As Integer = 0
            ' GetWPointCount reloads the file, and the track count is reported as 0 in this
            ' branch.
            nbwPoint = GetWPointCount(sFile)
            ArrayFile.Add("WAYPOINT")
            ArrayFile.Add(0)
            ArrayFile.Add(nbwPoint)
        End If
        Return ArrayFile
    End Function
    ''' <summary>
    ''' Counts wpt elements, returning 0 when the file cannot be loaded. Enumerating the query reads
    ''' each wpt's lat and lon attributes.
    ''' </summary>
    Private Shared Function GetWPointCount(ByVal sFile As String) As Integer
        Dim gpxDoc As XDocument = GetGpxDoc(sFile)
        If gpxDoc Is Nothing Then
            Return 0
        End If
        Dim gpxWithNamespace_Renamed As XNamespace = GetGpxNameSpace(gpxDoc)
        Dim nbWaypoint As Integer = 0
        Dim query = From waypoint In gpxDoc.Descendants(gpxWithNamespace_Renamed + "wpt") Select New With {.Latitude = waypoint.Attribute("lat").Value, .Longitude = waypoint.Attribute("lon").Value, .Elevation = If((waypoint.Element(gpxWithNamespace_Renamed + "ele") IsNot Nothing), waypoint.Element(gpxWithNamespace_Renamed + "ele").Value, Nothing), .Name = If((waypoint.Element(gpxWithNamespace_Renamed + "name") IsNot Nothing), waypoint.Element(gpxWithNamespace_Renamed + "name").Value, Nothing), .cmt = If((waypoint.Element(gpxWithNamespace_Renamed + "cmt") IsNot Nothing), waypoint.Element(gpxWithNamespace_Renamed + "cmt").Value, Nothing)}
        For Each wpt In query
            nbWaypoint += 1
        Next
        Return nbWaypoint

    End Function

    ''' <summary>
    ''' Four string columns in a fixed order: Latitude, Longitude, Elevation, DateTP. Callers fill
    ''' rows by index, so reordering the columns changes what lands where.
    ''' </summary>
    Private Shared Function GetTpTable(ByVal TbName As String) As DataTable
        Dim dtTrack As DataTable = New DataTable(TbName)
        Dim tcLong As DataColumn
        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Latitude"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Latitude"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Longitude"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Longitude"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Elevation"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Elevation"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "DateTP"
        tcLong.AutoIncrement = False
        tcLong.Caption = "DateTP"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        Return dtTrack
    End Function
    ''' <summary>
    ''' Fifteen columns by index: 0 to 3 as in GetTpTable, then 4 Distance, 5 Speed, 6 Frequence, 7
    ''' Pause, 8 traction and 9 to 14 for year, month, day, hour, minute and second. MergeGPXTracks
    ''' writes and SelectDistinct sorts by these positions and names.
    ''' </summary>
    Private Shared Function GetTrieTpTable(ByVal TbName As String) As DataTable
        Dim dtTrack As DataTable = New DataTable(TbName)
        Dim tcLong As DataColumn
        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Latitude"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Latitude"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Longitude"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Longitude"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Elevation"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Elevation"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "DateTP"
        tcLong.AutoIncrement = False
        tcLong.Caption = "DateTP"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        ' Distance and Speed are Double, so AddAttribut stores the numeric results directly.
        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.Double")
        tcLong.ColumnName = "Distance"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Distance"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.Double")
        tcLong.ColumnName = "Speed"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Speed"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Frequence"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Frequence"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Pause"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Pause"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "traction"
        tcLong.AutoIncrement = False
        tcLong.Caption = "traction"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        ' The date parts are Int32, so the sort in SelectDistinct is numeric, and month 10 sorts
        ' after month 9.
        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.Int32")
        tcLong.ColumnName = "annee"
        tcLong.AutoIncrement = False
        tcLong.Caption = "annee"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.Int32")
        tcLong.ColumnName = "Mois"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Mois"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.Int32")
        tcLong.ColumnName = "Jour"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Jour"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.Int32")
        tcLong.ColumnName = "Heures"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Heures"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.Int32")
        tcLong.ColumnName = "Minutes"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Minutes"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.Int32")
        tcLong.ColumnName = "Seconde"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Seconde"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        Return dtTrack
    End Function

    ''' <summary>
    ''' Seven string columns in a fixed order: Name, Latitude, Longitude, Elevation, Cmt, Sym, Time.
    ''' GetGPSWPoint fills them by index 0 to 6.
    ''' </summary>
    Private Shared Function GetWpTable(ByVal TbName As String) As DataTable
        Dim dtTrack As DataTable = New DataTable(TbName)
        Dim tcLong As DataColumn
        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Name"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Name"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Latitude"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Latitude"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Longitude"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Longitude"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Elevation"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Elevation"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Cmt"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Cmt"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Sym"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Sym"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        tcLong = New DataColumn
        tcLong.DataType = System.Type.GetType("System.String")
        tcLong.ColumnName = "Time"
        tcLong.AutoIncrement = False
        tcLong.Caption = "Time"
        tcLong.ReadOnly = False
        tcLong.Unique = False
        ' Add the column to the table.
        dtTrack.Columns.Add(tcLong)

        Return dtTrack
    End Function


    ''' <summary>
    ''' Great-circle distance by the spherical law of cosines. The central angle in degrees times 60
    ''' nautical miles times 1.1515 gives statute miles, which are then scaled by unit: "K" for
    ''' kilometers, "N" for nautical miles, "M" for meters, and any other unit leaves statute miles.
    ''' </summary>
    Private Shared Function distance(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double, ByVal unit As Char) As Double

        Dim theta As Double = lon1 - lon2
        Dim dist As Double = Math.Sin(deg2rad(lat1)) * Math.Sin(deg2rad(lat2)) + Math.Cos(deg2rad(lat1)) * Math.Cos(deg2rad(lat2)) * Math.Cos(deg2rad(theta))
        ' Rounding can push the cosine slightly outside -1 to 1 for identical or antipodal points,
        ' which would make Acos return NaN, so it is clamped first.
        dist = Math.Acos(Math.Min(1.0, Math.Max(-1.0, dist)))
        dist = rad2deg(dist)
        dist = dist * 60 * 1.1515
        If unit = "K" Then
            dist = dist * 1.609344
        ElseIf unit = "N" Then
            dist = dist * 0.8684
        ElseIf unit = "M" Then
            ' Dividing miles by 0.00062137 miles per meter gives meters; one degree of arc gives
            ' 69.09 miles, about 111,190 m.
            dist = dist / 0.00062137
        End If
        Return dist
    End Function

    ''' <summary>
    ''' Degree and radian conversions for the trigonometric calls in distance.
    ''' </summary>
    Private Shared Function deg2rad(ByVal deg As Double) As Double
        Return (deg * Math.PI / 180.0)
    End Function

    Private Shared Function rad2deg(ByVal rad As Double) As Double
        Return rad / Math.PI * 180
    End Function


    ''' <summary>
    ''' Speed in km/h from a distance in meters and two time strings parsed with CDate, rounded to
    ''' one decimal. It returns 0 when either time cannot be parsed.
    ''' </summary>
    Private Shared Function GetSpeed(ByVal Dist As Double, ByVal TDebut As String, ByVal TFin As String) As Double


        Try
            Dim dtdebut As DateTime = CDate(TDebut)
            Dim dtFin As DateTime = CDate(TFin)

            Dim ts As TimeSpan
            ' ts starts as a zero TimeSpan, so adding the difference simply sets it.
            ts += dtFin.Subtract(dtdebut)
            ' Example: 50 m over 10 s gives 0.05 / (10 / 3600) = 18 km/h.
            Dim Speed As Double = (Dist / 1000) / (ts.TotalHours)
            GetSpeed = Math.Round(Speed, 1)

        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Returns the seconds between two times as text with the suffix " sec.", for example "5 sec.".
    ''' It returns "0 sec." when either time cannot be parsed.
    ''' </summary>
    Private Shared Function GetFrequence(ByVal TDebut As String, ByVal TFin As String) As String

        Try
            Dim dtdebut As DateTime = CDate(TDebut)
            Dim dtFin As DateTime = CDate(TFin)

            Dim ts As TimeSpan
            ts += dtFin.Subtract(dtdebut)
            Dim Freq As Double = ts.TotalSeconds

            ' Gaps longer than an hour are reported as 0, which keeps them out of the average
            ' interval and selects the short-interval thresholds.
            If Freq > 3600 Then Freq = 0
            ' Double.ToString follows the current culture and may write a comma, which is why
            ' readers replace commas with dots before parsing with Val.
            GetFrequence = Freq.ToString & " sec."
        Catch ex As Exception
            Return "0 sec."
        End Try
    End Function

    ''' <summary>
    ''' Returns "X" when Sp is below the threshold and "" otherwise. The threshold starts at 1 km/h,
    ''' becomes 0.1 when UseRecolt is True, and is replaced by SpeedFromUser whenever that is
    ''' non-zero.
    ''' </summary>
    Private Shared Function GetTMPPauseBySp(ByVal Sp As Double, ByVal UseRecolt As Boolean, ByVal SpeedFromUser As Double) As String
        Dim Speed As Double = 1
        If UseRecolt Then Speed /= 10
        If SpeedFromUser <> 0 Then Speed = SpeedFromUser
        Try

            If Sp < Speed Then
                Return "X"
            Else
                Return ""
            End If

        Catch ex As Exception
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Returns "X" when the speed, rounded to one decimal, is strictly above the threshold for the
    ''' point's interval. Example: an interval of "30 sec." with the 2.5 default marks 3.2 km/h but
    ''' not 2.5.
    ''' </summary>
    Private Shared Function GetTraction(ByVal Speed As Double, ByVal Frequence As String) As String
        Dim Bool As Boolean = False
        Dim SpeedVsFreq As Double = SpeedVersusFrequence(Frequence)
        Try
            Speed = Math.Round(Speed, 1)

            If Speed > SpeedVsFreq Then
                Return "X"
            Else
                Return ""
            End If

        Catch ex As Exception
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Chooses the traction speed threshold from the interval text. Above 19 s it reads the
    ''' RTxtVitTrac setting, default 2.5, and otherwise TxtVitTrac, default 5.5. Val returns 0 for
    ''' text that is not numeric.
    ''' </summary>
    Private Shared Function SpeedVersusFrequence(ByVal Frequence As String) As Double

        Frequence = Replace(Frequence, " sec.", "")
        Dim freq As Double = Val(Replace(Frequence, ",", "."))
        Try
            Dim SpeedTrac As Double
            If freq > 19 Then
                SpeedTrac = Val(GetSetting("SMF_Pro", "CONFIG", "RTxtVitTrac", "2.5"))
            Else
                SpeedTrac = Val(GetSetting("SMF_Pro", "CONFIG", "TxtVitTrac", "5.5"))
            End If

            Return SpeedTrac
        Catch ex As Exception
            Return 5.5
        End Try

    End Function
    ''' <summary>
    ''' Chooses the pause duration used by the pause methods. Above 19 s it reads the RTxtDurPause
    ''' setting, default 25, and otherwise TxtDurPause, default 10. Both are read from the CONFIG
    ''' section of the stored settings, and any exception returns 25.
    ''' </summary>
    Private Shared Function TempPauseVersusFreq(ByVal Frequence As Integer) As Double

        Try
            Dim TempPause As Double
            If Frequence > 19 Then

                TempPause = Val(GetSetting("SMF_Pro", "CONFIG", "RTxtDurPause", "25"))
            Else

                TempPause = Val(GetSetting("SMF_Pro", "CONFIG", "TxtDurPause", "10"))


            End If

            Return TempPause

        Catch ex As Exception
            Return 25
        End Try

    End Function


End Class
