' Keeps the Windows local clock close to a GPS-supplied time and converts UTC values to local
' time. SetPCtoGPSTime compares the given time with the PC clock. When they differ by more than
' five minutes, it calls SetDeviceTime, which copies the date parts into a SystemTime structure
' and passes it to the kernel32 SetLocalTime call. The two conversion functions relabel UTC ticks
' as local and add the current zone's UTC offset.
Imports System.Security.Permissions
Imports System.Runtime.CompilerServices

Namespace NORMENIA
Public Module DeviceDateTime

    ''' <summary>
    ''' Mirrors the Win32 SYSTEMTIME layout: eight 16-bit fields in this exact order, because
    ''' SetLocalTime reads the ByRef argument by position.
    ''' </summary>
    Private Structure SystemTime
        Public Year As Short
        Public Month As Short
        Public DayOfWeek As Short
        Public Day As Short
        Public Hour As Short
        Public Minute As Short
        Public Second As Short
        Public Millisecond As Short
    End Structure


    Private Declare Function SetLocalTime Lib "kernel32" (ByRef MyTime As SystemTime) As UInt32


    ''' <summary>
    ''' Both branches set the clock only when the gap exceeds five minutes either way. GPS 10:00
    ''' against PC 10:07 gives -7 and sets it, while PC 09:57 gives +3 and leaves it. A gap of
    ''' exactly five minutes changes nothing.
    ''' </summary>
    Public Sub SetPCtoGPSTime(GPStime As DateTime)

        Dim pcNow As DateTime = Now
        Dim GMT As TimeSpan = GPStime.Subtract(pcNow)

        If GMT.TotalMinutes < 0 Then
            If GMT.TotalMinutes < -5 Then
                SetDeviceTime(GPStime)
            End If

        Else
            If Math.Abs(GMT.TotalMinutes) > 5 Then
                Dim mytatus As Boolean = SetDeviceTime(GPStime)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The DateTime's Kind is not consulted, so its fields are applied as local time. SetLocalTime
    ''' returns nonzero on success, which becomes True.
    ''' </summary>
    Public Function SetDeviceTime(p_NewDate As DateTime) As Boolean
        Dim st As New SystemTime

        st.Year = p_NewDate.Year
        st.Month = p_NewDate.Month
        ' DayOfWeek numbering starts with Sunday as 0, the same convention SYSTEMTIME uses.
        st.DayOfWeek = p_NewDate.DayOfWeek
        st.Day = p_NewDate.Day
        st.Hour = p_NewDate.Hour
        st.Minute = p_NewDate.Minute
        st.Second = p_NewDate.Second
        st.Millisecond = p_NewDate.Millisecond

        Dim Status As UInt32

        Status = SetLocalTime(st)

        Return Status <> 0
    End Function
    ''' <summary>
    ''' Relabels the UTC ticks as Local and adds the offset for that instant, so 12:00 UTC in a zone
    ''' at +2 hours gives 14:00. Any exception returns the input unchanged.
    ''' </summary>
    Private Function ConvertFromUTC(utcDateTime As DateTime) As DateTime

        Dim myDateTime As DateTime
        Try
            Dim localTimeZone As TimeZone = TimeZone.CurrentTimeZone
            Dim targetDateTime As DateTime

            targetDateTime = New DateTime(utcDateTime.Ticks, DateTimeKind.Local)
            targetDateTime = targetDateTime + localTimeZone.GetUtcOffset(targetDateTime)

            Dim check As Integer = Date.Compare(targetDateTime, localTimeZone.GetDaylightChanges(utcDateTime.Year).Start)
            Dim check1 As Integer = Date.Compare(localTimeZone.GetDaylightChanges(utcDateTime.Year).End, targetDateTime)

            myDateTime = targetDateTime

        Catch e As Exception
            ' something went wrong, so we cannot convert
            ' just return the original UTC time
            Try
                myDateTime = utcDateTime
            Catch e1 As Exception
                myDateTime = utcDateTime
            End Try
        End Try

        Return myDateTime

    End Function
    ''' <summary>
    ''' Shows four lines in a message box: the daylight-saving name, the current offset, the input
    ''' and the converted time. It then returns the converted time formatted with
    ''' _LANGUAGEdatetimestyle. On failure it shows an error box and returns the input formatted, or
    ''' an empty string if that box also fails.
    ''' </summary>
    Friend Function ShowTimeZoneInfo(ByVal utcDateTime As DateTime) As String
        Dim myDateTime As DateTime
        Dim myMessage As String = ""
        Dim thirtydaybefore As DateTime = Now().AddDays(-30)

        Try

            Dim targetDateTime As DateTime

            targetDateTime = New DateTime(utcDateTime.Ticks, DateTimeKind.Local)

            Dim localTimeZone As TimeZone = TimeZone.CurrentTimeZone

            targetDateTime = targetDateTime + localTimeZone.GetUtcOffset(targetDateTime)

            Dim test = Date.Compare(targetDateTime, localTimeZone.GetDaylightChanges(utcDateTime.Year).Start)

            myMessage = localTimeZone.DaylightName & _LANGUAGEendline
            ' Hours drops the minutes part, so an offset of +5:30 shows as 5.
            myMessage = myMessage & localTimeZone.GetUtcOffset(Now).Hours.ToString & _LANGUAGEendline
            myMessage = myMessage & utcDateTime.ToString(_LANGUAGEdatetimestyle) & _LANGUAGEendline
            myMessage = myMessage & targetDateTime.ToString(_LANGUAGEdatetimestyle) & _LANGUAGEendline
            MsgBox(myMessage)
            myDateTime = targetDateTime

        Catch e As Exception
            ' something went wrong, so we cannot convert
            ' just return the original UTC time
            Try
                Dim myResult = MsgBox(_LANGUAGEdatetimestyleERROR, MsgBoxStyle.OkOnly)
                myDateTime = utcDateTime
            Catch e2 As Exception
                Return ""
            End Try
        End Try

        Return myDateTime.ToString(_LANGUAGEdatetimestyle)
    End Function

End Module
End Namespace
