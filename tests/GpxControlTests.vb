Imports System.IO
Imports Xunit

Public Class GpxControlTests
    ' The serial number that GpxControl.vb itself holds. The program passes none that matches it
    ' (FrmImportData passes "", FrmTransfertMachine My.Resources.CritIdentifier): the control's
    ' serial check is a licence check and stays in force.
    Private Const SerialNumber As String = "28-0670-975-5"

    Private Shared Function WriteGpx() As String
        Dim path As String = IO.Path.Combine(NewFolder(), "sortie.gpx")
        File.WriteAllText(path,
            "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<gpx version=""1.1"" creator=""test"" xmlns=""http://www.topografix.com/GPX/1/1"">" &
            "<wpt lat=""46.5"" lon=""6.25""><ele>512</ele><name>Borne 1</name><cmt>angle</cmt></wpt>" &
            "<wpt lat=""46.6"" lon=""6.35""><name>Borne 2</name></wpt>" &
            "<trk><name>Piste nord</name><trkseg>" &
            "<trkpt lat=""46.51"" lon=""6.26""><ele>500</ele><time>2026-05-01T08:00:00Z</time></trkpt>" &
            "<trkpt lat=""46.52"" lon=""6.27""><time>2026-05-01T08:00:10Z</time></trkpt>" &
            "</trkseg></trk>" &
            "<trk><name>Piste sud</name><trkseg><trkpt lat=""46.41"" lon=""6.16""/></trkseg></trk>" &
            "</gpx>")
        Return path
    End Function

    <Fact>
    Public Sub GetAllGpxPointReadsTracksAndWaypointsByOption()
        Dim path As String = WriteGpx()

        Dim all As ArrayList = GpxControl.GpxControl.GetAllGpxPoint(path, 0, SerialNumber)
        Assert.Equal(3, all.Count)
        Dim north As DataTable = CType(all(0), DataTable)
        Assert.Equal("Piste nord", north.TableName)
        Assert.Equal(2, north.Rows.Count)
        Assert.Equal("46.51", north.Rows(0)("Latitude"))
        Assert.Equal("6.26", north.Rows(0)("Longitude"))
        Assert.Equal("500", north.Rows(0)("Elevation"))
        Assert.Equal("", north.Rows(1)("Elevation"))
        Assert.Equal(1, CType(all(1), DataTable).Rows.Count)
        Dim waypoints As DataTable = CType(all(2), DataTable)
        Assert.Equal("Waypoint", waypoints.TableName)
        Assert.Equal("Borne 1", waypoints.Rows(0)("Name"))
        Assert.Equal("6.25", waypoints.Rows(0)("Longitude"))

        Assert.Equal(2, GpxControl.GpxControl.GetAllGpxPoint(path, 1, SerialNumber).Count)
        Dim onlyWaypoints As ArrayList = GpxControl.GpxControl.GetAllGpxPoint(path, 2, SerialNumber)
        Assert.Equal(2, CType(onlyWaypoints.Item(0), DataTable).Rows.Count)

        Assert.Equal(New Object() {"TRACK", 2, 3}, GpxControl.GpxControl.GetTracksCount(path, SerialNumber).ToArray())
    End Sub

    <Fact>
    Public Sub WrongSerialNumberIsRefused()
        Dim path As String = WriteGpx()
        Dim result As ArrayList = New ArrayList From {"unchanged"}
        CloseDialogsDuring(Sub() result = GpxControl.GpxControl.GetAllGpxPoint(path, 0, "00-0000-000-0"))
        Assert.Null(result)
    End Sub

    <Fact>
    Public Sub MergeGPXTracksGivesAStandstillZeroDistanceAndAPause()
        ' Two points at one position a second apart: the average interval rounds to 0 s, and the
        ' cosine sum of the distance comes out a hair above 1 at this latitude.
        Dim path As String = IO.Path.Combine(NewFolder(), "arret.gpx")
        File.WriteAllText(path,
            "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<gpx version=""1.1"" creator=""test"" xmlns=""http://www.topografix.com/GPX/1/1"">" &
            "<trk><name>Arret</name><trkseg>" &
            "<trkpt lat=""40.0032"" lon=""6.26""><time>2026-05-01T08:00:00Z</time></trkpt>" &
            "<trkpt lat=""40.0032"" lon=""6.26""><time>2026-05-01T08:00:01Z</time></trkpt>" &
            "</trkseg></trk></gpx>")

        Dim merged As ArrayList = GpxControl.GpxControl.MergeGPXTracks(New ArrayList From {path}, SerialNumber)
        Dim rows As DataTable = CType(Assert.Single(merged), DataTable)
        Assert.Equal(2, rows.Rows.Count)
        Assert.Equal(0.0, CDbl(rows.Rows(1)("distance")))
        Assert.Equal(0.0, CDbl(rows.Rows(1)("Speed")))
        Assert.Equal("X", CStr(rows.Rows(1)("Pause")))
    End Sub
End Class
