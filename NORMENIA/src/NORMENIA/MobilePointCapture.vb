' Captures point features into the feature data table inherited from the base class and writes
' each new row straight back to its feature source. There are three entry points: a bare point, a
' waypoint built from an attribute array, and a track point that also records cache file details
' and sensor state. Attributes are written only when the feature source schema has the column.
' Depending on settings and helper flags, a polygon buffer of the point is also saved into the
' "Layer_Polygon" source of the mobile cache passed to the constructor.
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile
Imports System.IO
Imports Support

Namespace NORMENIA
Public Class MobilePointCapture
    Inherits MobileCapture


    ''' <summary>
    ''' Used only to reach the "Layer_Polygon" feature source for buffers; point rows go to the base
    ''' class table.
    ''' </summary>
    Private ReadOnly _mobileCache As MobileCache

    Public Sub New(ByVal featureSource As FeatureSource, ByVal map As Map, ByVal mobileCache As MobileCache)
        MyBase.New(featureSource, map)
        Me._mobileCache = mobileCache
    End Sub

    ''' <summary>
    ''' The row is added before its geometry is set, then saved to the source; AcceptChanges
    ''' afterwards marks the table's rows unchanged.
    ''' </summary>
    Public Sub CapturePoint(ByVal coordinate As Coordinate)
        Dim record As FeatureDataRow = Me._featureDataTable.NewRow
        Me._featureDataTable.Rows.Add(record)
        Dim point As New Point()
        point.AddCoordinate(coordinate)
        record.Geometry = point

        'save the external datatable to the feature source
        Me._featureDataTable.SaveInFeatureSource()
        Me._featureDataTable.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Reads values by position: 1 name, 2 annotation, 3 latitude, 4 longitude; index 0 is not
    ''' read. Returns without adding or saving anything when values(1) is Nothing.
    ''' </summary>
    Public Sub CapturePoint(ByVal coordinate As Coordinate, ByVal values() As Object)
        Dim record As FeatureDataRow = _featureDataTable.NewRow
        If values(1) Is Nothing Then Exit Sub
        If Not record.FeatureSource.Columns.IndexOf("WP_Name") < 0 Then
            If values.Count > 0 Then record("WP_Name") = values(1)
        End If
        If Not record.FeatureSource.Columns.IndexOf("gta_jenis") < 0 Then
            ' Every row captured here is tagged as a waypoint, whatever the array holds.
            record("gta_jenis") = "WAYPOINT"
        End If

        If Not record.FeatureSource.Columns.IndexOf("gta_annotation") < 0 Then
            record("gta_annotation") = values(2)
        End If

        If Not record.FeatureSource.Columns.IndexOf("gtb_lat") < 0 Then
            record("gtb_lat") = values(3)
        End If
        If Not record.FeatureSource.Columns.IndexOf("gtb_lon") < 0 Then
            record("gtb_lon") = values(4)
        End If

        Me._featureDataTable.Rows.Add(record)
        Dim point As New Point()
        point.AddCoordinate(coordinate)
        record.Geometry = point
        ' Unlike the attribute-less overload, AcceptChanges is not called after this save.
        Dim Protect As Integer = _featureDataTable.SaveInFeatureSource()

        ' When BigWaypoint is on, a buffer polygon around the coordinate is saved to Layer_Polygon
        ' with an empty WP_Name.
        If SettingsModule.Settings.BigWaypoint Then
            Dim buffered As Boolean = BufferPolygon(coordinate, "")
        End If
    End Sub

    ''' <summary>
    ''' Wraps the coordinate in a Point and buffers it with a radius of 12; the checks that follow
    ''' change the radius only if it is non-numeric or below 3.
    ''' </summary>
    Private Function BufferPolygon(ByVal coordinat As Coordinate, ByVal WP_Name As String) As Boolean
        Dim FtCache = _mobileCache.FeatureSources.Item("Layer_Polygon").GetDataTable
        Dim rowGen = FtCache.NewRow
        Dim outBuffered As Polygon
        Dim p As New Point
        p.AddCoordinate(coordinat)
        Dim Radius As Integer = 12
        If Not IsNumeric(Radius) Then
            Radius = 5
        End If
        If Radius < 3 Then Radius = 3
        Try
            outBuffered = p.BufferGeometry(Radius)
            ' The row joins the table before its geometry and attributes are assigned, the same
            ' order used for point capture.
            FtCache.Rows.Add(rowGen)
            rowGen.Geometry = outBuffered
            If FtCache.FeatureSource.Columns.IndexOf("LP") > -1 Then rowGen("LP") = "Buffer"
            If FtCache.FeatureSource.Columns.IndexOf("WP_Name") > -1 Then rowGen("WP_Name") = WP_Name
            Dim ll As Integer = FtCache.SaveInFeatureSource()
            FtCache.AcceptChanges()
            Return True

        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        Finally
            FtCache = Nothing
            rowGen = Nothing
            GC.Collect()
        End Try
    End Function
    ''' <summary>
    ''' Reads values by position: 0 longitude, 1 latitude, 2 legend, 3 and 4 time parts, 4 also kec
    ''' and buffer name, 5 name. Any exception in the body is caught and the call returns quietly.
    ''' </summary>
    Public Sub CapturePointTrack(ByVal coordinate As Coordinate, ByVal values() As Object, ByVal LmRefresh As Boolean)
        Try



            ' Widens the column in both the table and its source ahead of the long file-name text
            ' built below.
            Me._featureDataTable.Columns.Item("gta_namafile").MaxLength = 254
            Me._featureDataTable.FeatureSource.Columns.Item("gta_namafile").MaxLength = 254
            Dim record As FeatureDataRow = _featureDataTable.NewRow
            If Not record.FeatureSource.Columns.IndexOf("WP_Name") < 0 Then
                If values(5) IsNot Nothing Then
                    ' With ViewTrackPoint off, each track row gets the fixed name "Track Point"
                    ' instead of values(5).
                    If SettingsModule.Settings.ViewTrackPoint = False Then
                        record("WP_Name") = "Track Point"
                    Else
                        record("WP_Name") = values(5)
                    End If

                End If
            End If
            If Not record.FeatureSource.Columns.IndexOf("gtb_tim_loc") < 0 Then
                If values(3) IsNot Nothing Then
                    ' For example, values(3) "10:15" and values(4) "3" give "10:15 WIB3".
                    record("gtb_tim_loc") = values(3) + " WIB" + values(4)
                End If
            End If
            If Not record.FeatureSource.Columns.IndexOf("gtb_kec") < 0 Then
                ' UseSweep overrides values(4) with "-".
                If SettingsModule.Settings.UseSweep Then
                    record("gtb_kec") = "-"
                Else
                    If values(4) IsNot Nothing Then
                        record("gtb_kec") = values(4)
                    End If
                End If
            End If

            If Not record.FeatureSource.Columns.IndexOf("gtb_legend") < 0 Then
                If values(2) IsNot Nothing Then record("gtb_legend") = values(2)
            End If
            If Not record.FeatureSource.Columns.IndexOf("gtb_lat") < 0 Then
                If values(1) IsNot Nothing Then record("gtb_lat") = values(1)
            End If
            If Not record.FeatureSource.Columns.IndexOf("gtb_lon") < 0 Then
                If values(0) IsNot Nothing Then record("gtb_lon") = values(0)
            End If
            ' Sensor on: when ready, "High" if IsDirty, else "Low", and "High" if reading it
            ' throws; when not ready, always "Low". Sensor off: "High" only when ready, otherwise
            ' the column is left unset.
            If SettingsModule.Settings.UseBluetoothSensor = True Then
                If Not record.FeatureSource.Columns.IndexOf("GA_BTS_LO") < 0 Then
                    If SystemHelper.ReadyFlag Then
                        Try
                            record("GA_BTS_LO") = If(SystemHelper.IsDirty, "High", "Low")
                        Catch ex As Exception
                            record("GA_BTS_LO") = "High"
                        End Try
                    Else
                        record("GA_BTS_LO") = If(SystemHelper.IsDirty, "Low", "Low")
                    End If

                End If
            Else
                If Not record.FeatureSource.Columns.IndexOf("GA_BTS_LO") < 0 And SettingsModule.Settings.UseBluetoothSensor = False Then
                    If SystemHelper.ReadyFlag Then
                        record("GA_BTS_LO") = "High"
                    End If
                End If
            End If

            ' The last segment of the storage path; for example, "\Data\Cache1" gives "Cache1".
            Dim NamaFile As String = System.IO.Path.GetFileName(_featureDataTable.FeatureSource.MobileCache.StoragePath)
            ' This is the creation time of the cache storage, in UTC, formatted with 24-hour "HH".
            Dim createT As DateTime = System.IO.File.GetCreationTime(_featureDataTable.FeatureSource.MobileCache.StoragePath).ToUniversalTime
            record("gta_namafile") = NamaFile + " Created Dates : " + createT.ToString("MM/dd/yyyy HH:mm:ss")

            Me._featureDataTable.Rows.Add(record)
            Dim point As New Point()
            point.AddCoordinate(coordinate)
            record.Geometry = point
            Dim jlk As Integer = _featureDataTable.SaveInFeatureSource()
            ' The buffer uses the Point overload and is named by values(4).
            If SystemHelper.LaunchPending Then
                Dim buffered As Boolean = BufferPolygon(point, CStr(values(4)))
            End If
            ' The map redraws only when LmRefresh is True.
            If LmRefresh Then _map.Refresh()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the Coordinate overload, but it buffers the given Point directly and ignores
    ''' the count returned by the save.
    ''' </summary>
    Private Function BufferPolygon(ByVal coordinat As Point, ByVal WP_Name As String) As Boolean
        Dim FtCache = _mobileCache.FeatureSources.Item("Layer_Polygon").GetDataTable
        Dim rowGen = FtCache.NewRow
        Dim outBuffered As Polygon

        Dim Radius As Integer = 12
        If Not IsNumeric(Radius) Then
            Radius = 5
        End If
        If Radius < 3 Then Radius = 3
        Try
            outBuffered = coordinat.BufferGeometry(Radius)
            FtCache.Rows.Add(rowGen)
            rowGen.Geometry = outBuffered
            If FtCache.FeatureSource.Columns.IndexOf("LP") > -1 Then rowGen("LP") = "Buffer"
            If FtCache.FeatureSource.Columns.IndexOf("WP_Name") > -1 Then rowGen("WP_Name") = WP_Name

            FtCache.SaveInFeatureSource()
            FtCache.AcceptChanges()

            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        Finally
            FtCache = Nothing
            rowGen = Nothing
            GC.Collect()
        End Try
    End Function
End Class
End Namespace
