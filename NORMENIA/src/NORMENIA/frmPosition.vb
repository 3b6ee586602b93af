' Shows the current GPS position as latitude and longitude labels in degrees, minutes and seconds.
' On load, the form reads one coordinate from the GPS object and converts it through the
' SpatialReference field. It then splits the returned text into the two label strings.
' SpatialReference is used without a null check, so it has to be assigned before the form loads
' whenever a GPS connection exists.
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.SpatialReferences
Imports System.Collections.Generic


Namespace NORMENIA
Public Class FrmPosition
    Private vertBars As VertBarArray
    Private labels As LabelArray
    Friend WithEvents _serialPortConnection As ESRI.ArcGIS.Mobile.Gps.GpsConnection
    Friend WithEvents LmmobileGPS As MobileGPS
    Friend SpatialReference As ESRI.ArcGIS.Mobile.SpatialReferences.SpatialReference

    Private count As Integer = 0


    Private Delegate Sub LabelSetter(ByVal control As Label, ByVal value As String)

    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().


    End Sub

   
    ''' <summary>
    ''' Returns False early, leaving both labels unchanged, when there is no GPS object or no
    ''' connection.
    ''' </summary>
    Private Function DispPosition() As Boolean
        If LmmobileGPS Is Nothing Then Return False
        If LmmobileGPS.Connection Is Nothing Then Return False
        Dim nProj As New List(Of Coordinate)
        Dim p As Coordinate = LmmobileGPS.GetCoordinate
        nProj.Add(p)
        Dim listCoordinate As IList(Of String)
        listCoordinate = SpatialReference.ToDegreeMinuteSecond(3, nProj)
        If listCoordinate.Count > 0 Then
            Dim StrPoint() As String = Split(listCoordinate(0), " ")
            ' The converted text is split on spaces and needs at least six tokens. Tokens 0 to 2
            ' form the latitude and tokens 3 to 5 the longitude. The third and sixth tokens are
            ' cut at their first colon, and anything after it is dropped.
            If StrPoint.Length > 5 Then
                Dim tmp() As String = Split(StrPoint(2), ":")
                LabPosiX.Text = "Lat: " & StrPoint(0) & " " & StrPoint(1) & " " & tmp(0)
                tmp = Split(StrPoint(5), ":")
                LabPosiY.Text = "Long: " & StrPoint(3) & " " & StrPoint(4) & " " & tmp(0)
            End If
        End If
    End Function

    Private Sub FrmPosition_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DispPosition()
    End Sub

    Private Sub ButQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButQuit.Click
        Me.Close()
        System.GC.Collect()

    End Sub


End Class
End Namespace
