Imports NORMENIA

Namespace Support
''' <summary>
''' Holds one shared sender and one shared receiver for the whole application and forwards start,
''' stop and status calls to them.
''' </summary>
Module WifiTransferFacade

    Private WithEvents _wifiTransferAutoSend As New WifiTransferAutoSend
    Private WithEvents _wifiTransferAutoReceive As New WifiTransferAutoReceive

    Private _lastMessage As String

    Public Function IsSenderRunning() As Boolean
        Return _wifiTransferAutoSend.IsRunning
    End Function
    Public Function IsReceiverRunning() As Boolean
        Return _wifiTransferAutoReceive.IsRunning
    End Function

    Public Sub StartSender()
        _wifiTransferAutoSend.Start()
    End Sub
    Public Sub StartAdHoc()
        AdHocTransfer.Start()
    End Sub

    Public Sub StopSender()
        _wifiTransferAutoSend.Stop()
    End Sub

    Public Sub StartReceiver()
        _wifiTransferAutoReceive.Start()
    End Sub
    Public Sub StopReceiver()
        _wifiTransferAutoReceive.Stop()
    End Sub

    Public ReadOnly Property LastMessage As String
        Get
            Return _lastMessage
        End Get
    End Property

    Public Delegate Sub ErrorMessageHandler(message As String)

    Public Event ErrorOccurred As ErrorMessageHandler
    ''' <summary>
    ''' Errors from both the sender and the receiver are merged into the single ErrorOccurred event,
    ''' so subscribers cannot tell which side reported the error.
    ''' </summary>
    Private Sub _wifiTransferAutoSend_OnError(message As String) Handles _wifiTransferAutoSend.OnError, _wifiTransferAutoReceive.OnError
        RaiseEvent ErrorOccurred(message)
    End Sub

End Module
End Namespace
