' The service's log: writes to the Windows Application event log under the source that
' AccelerometerManager reads ("VALVOBEX Accéléromètre"). Written from the callers in
' AccelerometerWindowsService (AccelerometerService.vb, Logging.vb).

''' <summary>
''' Shared only. The source is created in the Application log on first use.
''' </summary>
Public Class EventLog

    ' Must match the provider name in AccelerometerManager's event query (Form1.vb).
    Private Const Source As String = "VALVOBEX Accéléromètre"

    Public Shared Sub LogInfo(message As String)
        Write(message, EventLogEntryType.Information)
    End Sub

    Public Shared Sub LogError(message As String)
        Write(message, EventLogEntryType.Error)
    End Sub

    Private Shared Sub Write(message As String, type As EventLogEntryType)
        If Not Diagnostics.EventLog.SourceExists(Source) Then
            Diagnostics.EventLog.CreateEventSource(Source, "Application")
        End If
        Diagnostics.EventLog.WriteEntry(Source, message, type)
    End Sub

End Class
