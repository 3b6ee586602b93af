Namespace NORMENIA
''' <summary>
''' Writes the positions received from the other machines (serial radio or IP link) into
''' PathProjet\Fichier\&lt;ImportWifi&gt;\Wpts_Joint_ALL.txt, the file that ImportWifiTrack reads
''' (first line a header, then one position per line).
''' </summary>
Public Class DebugLog

    Private Shared ReadOnly _writer As New QueuedLineWriter("Wpts_Joint_ALL.txt", "Wpts_Joint_ALL")

    Public Shared Sub AddLine(ByVal line As String)
        _writer.AddLine(line)
    End Sub

    ''' <summary>
    ''' Writes what is still queued and stops the background thread.
    ''' </summary>
    Public Shared Sub Stop2()
        _writer.Stop()
    End Sub

End Class
End Namespace
