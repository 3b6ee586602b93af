Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports ESRI.ArcGIS.Mobile.WinForms
Imports ESRI.ArcGIS.Mobile.Geometries

Namespace NORMENIA
Public Class MobileGpsPointCapture
    Inherits MobileGpsCapture

    ' Class to send value(s) from user back to subscriber
    Public Class SetValuesEventArgs
        Inherits EventArgs

        ' Public variables - where necessary
        Public currentGPSCoordinate As Coordinate
        Public dateTime As DateTime
        Public values() As Object

        Sub New(ByVal coordinate As Coordinate, ByVal d As DateTime)
            currentGPSCoordinate = coordinate
            dateTime = d
        End Sub
    End Class
    Public Event SetValues(ByVal sender As Object, ByVal values As SetValuesEventArgs)

    ' Count that is incremented until it reaches the number of
    ' minimum intervals after a fix to add to MobileCache
    Dim dictionary As Integer = 0
    Dim pointCapture As MobilePointCapture

    ' Create the new mobile gps point capture from an mobile gps instance, feature class manager and mobile cache.
    Sub New(ByVal mobileGPS As NORMENIA.MobileGPS, ByRef featureSource As FeatureCaching.FeatureSource, ByVal mobileCache As MobileCache, Optional ByVal captureInterval As Integer = 5)
        ' Call base constructor
        MyBase.New(mobileGPS, captureInterval)

        ' Create point capture object
        Try
            ' If creation throws, pointCapture and map stay Nothing. The OnTick call on
            ' pointCapture is then caught by its own Try.
            pointCapture = New MobilePointCapture(featureSource, mobileGPS.Map, mobileCache)
            map = mobileGPS.Map
        Catch ex As System.Exception

        End Try
    End Sub

    Private WithEvents map As WinForms.Map

    Public Overrides Sub OnTick()
        Dim currentGPSCoordinate As Coordinate = _mobileGPS.GetCoordinate

        ' Send message
        Dim setValueEvent As New SetValuesEventArgs(currentGPSCoordinate, _mobileGPS.GetDateTime)
        ' Subscribers may fill setValueEvent.values during this event, and those values are stored
        ' with the point below. Values stay Nothing if no handler sets them.
        RaiseEvent SetValues(Me, setValueEvent)

        ' Add point to point capture
        Dim addToCache As Boolean = False
        ' Adding 1 per tick (interval under 20) sends every 10th point to the cache. Adding 2 per
        ' tick (20 to 60) sends every 5th point. Above 60, every point goes to the cache.
        Select Case CaptureInterval
            Case Is < 20
                dictionary += 1
            Case 20 To 60
                dictionary += 2
            Case Else
                addToCache = True
        End Select
        ' The exact match against 10 relies on the counter counting up from 0 by a step that
        ' divides 10.
        If dictionary = 10 Then
            addToCache = True
            dictionary = 0
        End If

        Try
            pointCapture.CapturePointTrack(currentGPSCoordinate, setValueEvent.values, addToCache)
        Catch ex As System.Exception

        End Try
    End Sub

    ' Implement all abstract methods from MobileGpsCapture

    Private Sub map_ExtentChanged() Handles map.ExtentChanged
    End Sub

    Public Overrides Sub OnStartCapture()

    End Sub

    Public Overrides Sub OnStopCapture()
    End Sub
End Class
End Namespace
