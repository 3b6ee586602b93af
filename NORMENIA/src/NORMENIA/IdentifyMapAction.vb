' Tapping the map collects the features from the cache's point and polygon sources that intersect
' the tapped point. They are shown in an identify dialog, or a not-found message appears when
' there are none.
Imports ESRI.ArcGIS.Mobile.WinForms
Imports System.Drawing
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports System.Data
Imports Support

Namespace NORMENIA
Public Class IdentifyMapAction
    Inherits ESRI.ArcGIS.Mobile.WinForms.MapAction

    Private _mobileCache As MobileCache

    Public Sub New(ByVal mobileCache As ESRI.ArcGIS.Mobile.FeatureCaching.MobileCache)
        _mobileCache = mobileCache
    End Sub

    Protected Overrides Sub OnMapMouseDown(ByVal e As ESRI.ArcGIS.Mobile.MapMouseEventArgs)
        MyBase.OnMapMouseDown(e)

        Dim res As New List(Of FrmIdentify.IdentifyResult)

        Dim pt As New ESRI.ArcGIS.Mobile.Geometries.Point(e.MapCoordinate)

        ' Line sources are skipped, and each remaining source is filtered by an intersects test
        ' against the tapped point.
        For Each fs As FeatureSource In _mobileCache.FeatureSources.Where(Function(f) f.GeometryType = GeometryType.Point Or f.GeometryType = GeometryType.Polygon)
            Dim qf As New QueryFilter(pt, ESRI.ArcGIS.Mobile.Geometries.GeometricRelationshipType.Intersects, "")
            Dim dt As FeatureDataTable = fs.GetDataTable(qf)

            For Each row As DataRow In dt.Rows
                ' Each row becomes a column-name-to-value dictionary tagged with its source name,
                ' so results from several layers can be listed together.
                Dim dtAttributes As New Dictionary(Of String, Object)
                For Each col As DataColumn In dt.Columns
                    dtAttributes.Add(col.ColumnName, row.Item(col))
                Next

                Dim IdentifyResult As New FrmIdentify.IdentifyResult(fs.Name, dtAttributes)
                res.Add(IdentifyResult)
            Next

        Next

        If Not res.Any Then
            ' The not-found text comes from the regional sentence lookup when the French setting
            ' is on, and is English otherwise.
            If SettingsModule.Settings.UseFrench Then
                MsgBox(pintent.getregionalsentence("STR208")) 'pas de donnees trouvees
            Else
                MsgBox("No features have been found")
            End If

        Else
            Dim frm As New FrmIdentify(res)
            frm.ShowDialog()

        End If

    End Sub

End Class
End Namespace
