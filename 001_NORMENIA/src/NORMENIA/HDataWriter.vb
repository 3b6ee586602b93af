Imports System.IO
Imports System.Threading
Imports Support

Namespace NORMENIA
''' <summary>
''' Writes the "H data" lines that the serial link receives from the server into
''' PathProjet\Fichier\&lt;ImportWifi&gt;\HData.txt, beside the positions received from the other
''' machines. AddLineToWrite only queues the line; a background thread appends the queue every
''' second, so the receiving thread is not held up.
''' </summary>
Public Class HDataWriter

    Private Shared ReadOnly _lines As New List(Of String)
    Private Shared _isRunning As Boolean

    Public Shared Sub AddLineToWrite(ByVal line As String)
        SyncLock _lines
            _lines.Add(line)
            If Not _isRunning Then
                _isRunning = True
                Dim writer As New Thread(AddressOf WriteLoop)
                writer.IsBackground = True
                writer.Start()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Writes what is still queued and stops the background thread.
    ''' </summary>
    Public Shared Sub [Stop]()
        SyncLock _lines
            _isRunning = False
        End SyncLock
        WriteLines()
    End Sub

    Private Shared Sub WriteLoop()
        While _isRunning
            Thread.Sleep(1000)
            WriteLines()
        End While
    End Sub

    Private Shared Sub WriteLines()
        SyncLock _lines
            If _lines.Count = 0 Then Exit Sub
            Try
                Dim fileName As String = SettingsModule.Settings.PathProjet & "\Fichier\" & System.IO.Path.Combine(SettingsModule.Settings.ImportWifi, "HData.txt")
                Dim dirName As String = Path.GetDirectoryName(fileName)
                If Not Directory.Exists(dirName) Then
                    Directory.CreateDirectory(dirName)
                End If
                Using sw As New StreamWriter(New FileStream(fileName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite))
                    For Each line As String In _lines
                        sw.WriteLine(line)
                    Next
                End Using
                _lines.Clear()
            Catch ex As Exception
                ' The lines stay queued and are written on the next pass.
            End Try
        End SyncLock
    End Sub

End Class
End Namespace
