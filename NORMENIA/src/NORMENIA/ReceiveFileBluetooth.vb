Namespace NORMENIA
''' <summary>
''' Receiving side of SendFilesBluetooth (files pushed by OBEX). This program has no Bluetooth
''' radio or OBEX listener to receive with, so a receive ends at once with no file: OnFinish gets
''' an empty list and OnFileReceived is never raised.
''' </summary>
Public Class ReceiveFileBluetooth

    ' Each file received.
    Public Event OnFileReceived(ByVal file As String)

    ' The receive has ended, with the list of files received.
    Public Event OnFinish(ByVal files As List(Of String))

    Private ReadOnly _receivedFiles As New List(Of String)

    Public Sub Start()
        ' No radio: nothing can be received.
        RaiseEvent OnFinish(_receivedFiles)
    End Sub

End Class
End Namespace
