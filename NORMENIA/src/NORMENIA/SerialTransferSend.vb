' Sends queued text lines to a serial device from a background worker. Callers add strings to two
' locked queues. Start records the port name, raises the running flag and launches the worker.
' Once per second the worker drains all location entries, then all message entries, until Stop
' clears the flag. Each entry opens a fresh connection, writes its prefixed text and disconnects.
' Exceptions are passed to ReportProgress with -1, and the loop carries on.
Option Explicit On

Imports System
Imports System.Text
Imports System.Threading
Imports System.ComponentModel


Namespace NORMENIA
Public Class SerialTransferSend
    Private Shared WithEvents _backgroundWorker As New BackgroundWorker With {.WorkerReportsProgress = True}
    Public Shared Event OnError(message As String)
    Private Shared iPort As String
    Private Shared p_fRunning As Boolean
    Private Shared oSendLocationsQueue As New Queue(Of String)
    Private Shared oSendMessagesQueue As New Queue(Of String)

    Private Structure Coordinates
        Dim X As Double
        Dim Y As Double
    End Structure

    Public Shared Sub AddLocationToSend(location As String)
        SyncLock oSendLocationsQueue
            oSendLocationsQueue.Enqueue(location)
        End SyncLock
    End Sub
    Public Shared Sub AddMessageToSend(message As String)
        SyncLock oSendMessagesQueue
            oSendMessagesQueue.Enqueue(message)
        End SyncLock
    End Sub
    Public Shared ReadOnly Property IsRunning As Boolean
        Get
            Return p_fRunning
        End Get
    End Property
    ''' <summary>
    ''' RunWorkerAsync throws if the worker is still busy, so Start must not be called again until a
    ''' previous run has ended.
    ''' </summary>
    Public Shared Sub Start(serialPortName As String)
        iPort = serialPortName
        p_fRunning = True
        _backgroundWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Only clears the flag, so the worker exits after finishing its current pass and its
    ''' one-second pause.
    ''' </summary>
    Public Shared Sub [Stop]()
        p_fRunning = False
    End Sub

    Private Shared Sub backgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles _backgroundWorker.DoWork
        While p_fRunning = True
            ' An exception ends the current pass. The entry being sent has already been dequeued,
            ' while later entries wait for the next pass.
            Try
                Dim line As String

                While oSendLocationsQueue.Count > 0
                    SyncLock oSendLocationsQueue
                        line = oSendLocationsQueue.Dequeue()
                    End SyncLock
                    SendLocation(line)
                End While

                While oSendMessagesQueue.Count > 0
                    Dim message As String = ""
                    SyncLock oSendMessagesQueue
                        message = oSendMessagesQueue.Dequeue()
                    End SyncLock
                    SendMessage(message)
                End While
            Catch ex As Exception
                _backgroundWorker.ReportProgress(-1, ex.Message)
            End Try
            System.Threading.Thread.Sleep(1000)
        End While

    End Sub

    Private Shared Sub SendToSerialPort(ByVal message As String)
        Dim Comm As New wclSerial.wclSerialClient
        ' Comm port configuration
        Dim Cfg As wclSerial.wclSerialConfig
        Cfg = New wclSerial.wclSerialConfig()
        ' Baud rate
        Cfg.BaudRate = 9600
        Cfg.DtrControl = wclSerial.wclSerialDtrControl.DtrEnable
        Cfg.RtsControl = wclSerial.wclSerialRtsControl.RtsEnable

        Dim Res = Comm.SetConfig(Cfg)
        Comm.DeviceName = iPort
        Res = Comm.Connect

        ' bytes to write
        Dim Data As Byte() = Encoding.UTF8.GetBytes(message & _LANGUAGEendline)
        ' Get number of bytes to write
        Dim Count As Integer = Data.Length

        ' Each pass writes whatever the previous calls did not accept. For example, a 20-byte
        ' message written 12 bytes at first leaves Count at 8, so the next copy starts at index
        ' 12. A write reporting zero bytes ends the loop instead of repeating forever.
        While Count > 0
            Dim BytesWritten As Integer = 0
            Dim Pending(Count - 1) As Byte
            Array.Copy(Data, Data.Length - Count, Pending, 0, Count)
            Res = Comm.Write(Pending, BytesWritten)
            If BytesWritten <= 0 Then Exit While
            Count -= BytesWritten
        End While
        Res = Comm.Disconnect

    End Sub
    ''' <summary>
    ''' Each kind of entry is sent with its own fixed prefix ahead of the caller's text;
    ''' SendToSerialPort then appends the line ending.
    ''' </summary>
    Private Shared Sub SendLocation(ByVal message As String)
        SendToSerialPort("*$GPCIU" & message)
    End Sub
    Private Shared Sub SendMessage(ByVal message As String)
        SendToSerialPort("*$GPCTM" & message)
    End Sub

End Class
End Namespace
