' Map action that forwards each pressed map coordinate, after the base mouse-down handling, to the
' GPS object supplied when the action is built.
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.WinForms

Namespace NORMENIA
Public Class GotoMapAction
    Inherits MapAction

    Private _gps As MobileGPS

    Public Sub New(mobileGPS As MobileGPS)
        _gps = mobileGPS

    End Sub

    Protected Overrides Sub OnMapMouseDown(ByVal e As MapMouseEventArgs)
        MyBase.OnMapMouseDown(e)
        _gps.GotoCoordinate(e.MapCoordinate)
    End Sub


End Class
End Namespace
