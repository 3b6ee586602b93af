' Stand-in for the accelerometer device part of the service: there is no accelerometer on this
' machine, so no shake is ever counted and every interval reads zero. Written from the callers in
' AccelerometerWindowsService (AccelerometerService.vb, Logging.vb).

''' <summary>
''' Shared state only: the shakes counted since the last read. Without a device nothing adds to
''' them, so each read returns zeros.
''' </summary>
Public Class Accelerometer

    ''' <summary>
    ''' The counts of one interval; the fields are the columns of the accelerometer table.
    ''' </summary>
    Public Class Shake
        Public SErreur As Integer
        Public SNull As Integer
        Public S00 As Integer
        Public S05 As Integer
        Public S10 As Integer
        Public S15 As Integer
        Public S20 As Integer
        Public S30 As Integer
        Public S40 As Integer
        Public S50 As Integer
        Public S75 As Integer
        Public S100 As Integer
        Public ShakeX As Double
        Public ShakeY As Double
        Public ShakeZ As Double
    End Class

    Private Shared _shakeLock As New Object
    Private Shared _shake As New Shake
    Private Shared _isStarted As Boolean

    Public Shared ReadOnly Property IsStarted As Boolean
        Get
            Return _isStarted
        End Get
    End Property

    ''' <summary>
    ''' Starts counting from zero. No device is opened: there is none here.
    ''' </summary>
    Public Shared Sub Start()
        SyncLock _shakeLock
            _shake = New Shake
        End SyncLock
        _isStarted = True
    End Sub

    Public Shared Sub [Stop]()
        _isStarted = False
    End Sub

    ''' <summary>
    ''' Returns the counts since the previous call and starts a new interval at zero.
    ''' </summary>
    Public Shared Function GetAccelerometerShakesAndReset() As Shake
        SyncLock _shakeLock
            Dim shake As Shake = _shake
            _shake = New Shake
            Return shake
        End SyncLock
    End Function

End Class
