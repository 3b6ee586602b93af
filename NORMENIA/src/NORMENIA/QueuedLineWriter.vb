Imports System.IO
Imports System.Threading
Imports Support

Namespace NORMENIA
''' <summary>
''' Appends queued lines to a file of PathProjet\Fichier\&lt;ImportWifi&gt; (DebugLog, HDataWriter).
''' AddLine only queues the line; a background thread appends the queue every second, so the
''' receiving thread is not held up. A new file starts with the header line, when there is one.
''' </summary>
Friend Class QueuedLineWriter

    Private ReadOnly _fileName As String
    Private ReadOnly _header As String
    Private ReadOnly _lines As New List(Of String)
    Private _isRunning As Boolean

    Public Sub New(ByVal fileName As String, ByVal header As String)
        _fileName = fileName
        _header = header
    End Sub

    Public Sub AddLine(ByVal line As String)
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
    Public Sub [Stop]()
        SyncLock _lines
            _isRunning = False
        End SyncLock
        WriteLines()
    End Sub

    Private Sub WriteLoop()
        While _isRunning
            Thread.Sleep(1000)
            WriteLines()
        End While
    End Sub

    Private Sub WriteLines()
        SyncLock _lines
            If _lines.Count = 0 Then Exit Sub
            Try
                ' Same path as ImportWifiTrack builds it.
                Dim fileName As String = SettingsModule.Settings.PathProjet & "\Fichier\" & System.IO.Path.Combine(SettingsModule.Settings.ImportWifi, _fileName)
                Dim dirName As String = Path.GetDirectoryName(fileName)
                If Not Directory.Exists(dirName) Then
                    Directory.CreateDirectory(dirName)
                End If
                Dim isNew As Boolean = Not File.Exists(fileName)
                ' ReadWrite sharing, as ImportWifiTrack reads it, so neither side blocks the other.
                Using sw As New StreamWriter(New FileStream(fileName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite))
                    If isNew AndAlso _header IsNot Nothing Then
                        sw.WriteLine(_header & " " & Now.ToString("yyyy-MM-dd HH:mm:ss"))
                    End If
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
