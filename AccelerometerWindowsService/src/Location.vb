' Stand-in for the GPS receiver part of the service: there is no receiver on this machine, so
' there is never a fix and CurrentLocation stays Nothing (rows get no position). Written from the
' callers in AccelerometerWindowsService (AccelerometerService.vb, Logging.vb).

''' <summary>
''' One position fix; the shared members hold the newest fix of the receiver.
''' </summary>
Public Class Location

    ''' <summary>Local time at which the fix was received.</summary>
    Public WindowsTimeStamp As Date
    ''' <summary>Time given by the GPS, when the sentence had one.</summary>
    Public GPSTimeStamp As Date?
    Public Latitude As Double
    Public Longitude As Double

    Private Shared _currentLocation As Location

    ''' <summary>
    ''' The newest fix, or Nothing while there is none.
    ''' </summary>
    Public Shared ReadOnly Property CurrentLocation As Location
        Get
            Return _currentLocation
        End Get
    End Property

    ''' <summary>
    ''' No receiver is opened: there is none here, so no fix arrives.
    ''' </summary>
    Public Shared Sub Start()
        _currentLocation = Nothing
    End Sub

    Public Shared Sub [Stop]()
        _currentLocation = Nothing
    End Sub

End Class
