' Provides three helpers for the main form: clearing the project's Temp folder, writing the last
' UI-thread exception to a log file, and asking Windows through COM whether the firewall is on.
' None lets an exception escape, and each failure is swallowed or becomes a default value.
Imports System.Threading
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Math
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.FeatureServer
Imports System.Net.Sockets
Imports Rebex.Net
Imports System.Data.SQLite
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.Features
Imports ESRI.ArcGIS.Mobile.Rendering
Imports ESRI.ArcGIS.Mobile.Geometries.Utility
Imports ESRI.ArcGIS.Mobile.Geometries.Projection
Imports Microsoft.Win32.TaskScheduler
Imports System.Reflection.Assembly


Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

    Public WithEvents _valvobexMobileMap As ValvobexMobileMap
    Private WithEvents _tracePolylineMapAction As AddPolylineMapAction
    Public WithEvents GpsConnection1 As ESRI.ArcGIS.Mobile.Gps.GpsConnection


    Private Sub DeleteDirectoryFiles()
        Try
            Dim folder As String = My.Settings.PathProjet + "\Temp"
            If Directory.Exists(folder) Then
                Dim files As String() = Directory.GetFiles(folder)
                ' Each delete has its own Try, so one locked file doesn't stop the rest;
                ' subfolders are left alone.
                For Each f As String In files
                    Try
                        File.Delete(f)
                    Catch ex As Exception

                    End Try

                Next

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LogThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        Try

            Dim ex As Exception = e.Exception
            Dim filepath As String = System.IO.Path.Combine(My.Settings.PathProjet, "CrashLog.txt")

            ' The log is replaced rather than appended, so only the latest crash is kept.
            If File.Exists(filepath) Then File.Delete(filepath)
            File.WriteAllText(filepath, ex.Message & vbNewLine & ex.StackTrace)

        Catch
        End Try
    End Sub

    Private Shadows Function IsFirewallEnabled() As Boolean

        Try

            ' With False, an unregistered ProgID yields Nothing, so CreateInstance throws and the
            ' function returns False.
            Dim oFwType As Type = System.Type.GetTypeFromProgID("HNetCfg.FwMgr", False)
            Dim oFwMgr As NetFwTypeLib.INetFwMgr
            oFwMgr = CType(Activator.CreateInstance(oFwType), NetFwTypeLib.INetFwMgr)
            Dim retVal As Boolean = oFwMgr.LocalPolicy.CurrentProfile.FirewallEnabled
            oFwMgr = Nothing
            oFwType = Nothing
            Return retVal
        Catch ex As Exception
            ' False here means either disabled or unknown.
            Return False
        End Try
    End Function

End Class
End Namespace
