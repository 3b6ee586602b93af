Namespace NORMENIA
''' <summary>
''' Writes the "H data" lines that the serial link receives from the server into
''' PathProjet\Fichier\&lt;ImportWifi&gt;\HData.txt, beside the positions received from the other
''' machines.
''' </summary>
Public Class HDataWriter

    Private Shared ReadOnly _writer As New QueuedLineWriter("HData.txt", Nothing)

    Public Shared Sub AddLineToWrite(ByVal line As String)
        _writer.AddLine(line)
    End Sub

    ''' <summary>
    ''' Writes what is still queued and stops the background thread.
    ''' </summary>
    Public Shared Sub [Stop]()
        _writer.Stop()
    End Sub

End Class
End Namespace
