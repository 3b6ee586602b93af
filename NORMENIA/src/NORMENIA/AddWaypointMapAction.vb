' Adds named waypoint features one tap at a time. Each tap opens a dialog titled with the rounded
' coordinates. Unless the user cancels, the entered name, a timestamp and the Y and X values are
' written into an attribute array and captured as a point at the tapped location.
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.FeatureCaching

Namespace NORMENIA
Public Class AddWaypointMapAction
    Inherits ESRI.ArcGIS.Mobile.WinForms.MapAction

    Private _Capture As MobilePointCapture


    Public Sub New(ByVal featureSource As FeatureSource, ByVal map As ESRI.ArcGIS.Mobile.WinForms.Map, ByVal mobileCache As MobileCache)
        _Capture = New MobilePointCapture(featureSource, map, mobileCache)
    End Sub

    Protected Overrides Sub OnMapMouseDown(ByVal e As ESRI.ArcGIS.Mobile.MapMouseEventArgs)
        Me.Map.Focus()

        If e.MapCoordinate Is Nothing Then Exit Sub

        Me.ActionInProgress = True

        Dim ptName As String = ""
        Using frm As New FrmSetWaypoint
            ' Coordinates are rounded to two decimals, so X = 512345.6789 appears as 512345.68.
            frm.Text = frm.Text & Math.Round(e.MapCoordinate.X, 2).ToString & " , " & Math.Round(e.MapCoordinate.Y, 2).ToString
            frm._coordinate = e.MapCoordinate
            frm.ShowDialog()
            ' Cancelling captures nothing, and the Using block still disposes the form.
            If frm.Cancel Then Exit Sub
            ptName = CStr(frm.Value)
        End Using

        ' There is one slot per column of the feature source; slots not set below, including index
        ' 0, stay Nothing.
        Dim attributesArr(_Capture.FeatureSource.Columns.Count - 1) As Object
        attributesArr(1) = ptName
        attributesArr(2) = Date.Now.ToString("MM/dd/yyyy HH:mm:ss")
        ' Y is stored before X, at indices 3 and 4.
        attributesArr(3) = e.MapCoordinate.Y
        attributesArr(4) = e.MapCoordinate.X

        _Capture.CapturePoint(e.MapCoordinate, attributesArr)

        Try : Me.Map.Invalidate() : Catch ex As Exception : End Try
    End Sub

    Protected Overrides Sub OnMapMouseUp(ByVal e As ESRI.ArcGIS.Mobile.MapMouseEventArgs)
        MyBase.OnMapMouseUp(e)
    End Sub

    Private Sub MapControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnMapKeyDown(e)
    End Sub

    Protected Overrides Sub OnActiveChanged(ByVal active As Boolean)
        If active Then
            AddHandler Me.Map.KeyDown, AddressOf Me.MapControl_KeyDown
        Else
            RemoveHandler Me.Map.KeyDown, AddressOf Me.MapControl_KeyDown
            Try : Me.Map.Invalidate() : Catch ex As Exception : End Try
        End If

        MyBase.OnActiveChanged(active)
    End Sub

End Class
End Namespace
