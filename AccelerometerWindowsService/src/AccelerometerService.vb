' Reads the polling interval, database folder and machine name from the registry and then starts
' the accelerometer, location and logging components in that order. The interval defaults to 10000
' when it is absent. A location start failure is only logged, so the service keeps running without
' position data. Any other startup failure is logged and rethrown. OnStop halts the same three
' components.
Imports System.ServiceProcess

Public Class AccelerometerService

    Protected Overrides Sub OnStart(args() As String)
        Try
            AccelerometerWindowsService.EventLog.LogInfo("Démarrage du service.")
            Dim intervalRegistry As Object
            Dim pathRegistry As Object
            Dim machineRegistry As Object
            ' CreateSubKey opens each key and creates it if missing, so a first run works with an
            ' empty registry. Absent "databasePath" or "machine" values come back as Nothing and
            ' are rejected later by Logging.Start's empty checks, because VB compares Nothing as
            ' equal to "".
            Using softwareKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE", True), valvobexKey As Microsoft.Win32.RegistryKey = softwareKey.CreateSubKey("VALVOBEX"), accelerometerKey As Microsoft.Win32.RegistryKey = valvobexKey.CreateSubKey("ACCELEROMETER")
                intervalRegistry = accelerometerKey.GetValue("interval", 10000)
                pathRegistry = accelerometerKey.GetValue("databasePath")
                machineRegistry = accelerometerKey.GetValue("machine")
            End Using

            Accelerometer.Start()
            ' This inner Try keeps a location failure from aborting startup. Logged rows then
            ' carry null coordinates, since Logging only uses a recent fix.
            Try
                Location.Start()
            Catch ex As Exception
                AccelerometerWindowsService.EventLog.LogError(ex.Message + vbCrLf + ex.StackTrace)
            End Try
            Logging.Start(CInt(intervalRegistry), CStr(machineRegistry), CStr(pathRegistry))

            AccelerometerWindowsService.EventLog.LogInfo(String.Format("Service démarré: interval:{0}, outputFolder:{1}, machine:{2}.", intervalRegistry.ToString(), pathRegistry, machineRegistry))
        Catch ex As Exception
            AccelerometerWindowsService.EventLog.LogError(ex.Message + vbCrLf + ex.StackTrace)
            ' Rethrowing makes the start fail, so the service does not report itself as running
            ' while it writes nothing.
            Throw
        End Try
    End Sub

    Protected Overrides Sub OnStop()
        Accelerometer.Stop()
        Location.Stop()
        Logging.Stop()
    End Sub

End Class
