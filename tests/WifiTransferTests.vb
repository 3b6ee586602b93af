Imports System.IO
Imports NORMENIA
Imports Xunit

''' <summary>
''' The Wi-Fi file transfer between two instances on this machine: the receiver announces itself to
''' the address of the WifiBroadcastAddress setting, here the loopback address.
''' </summary>
Public Class WifiTransferTests

    <Fact>
    Public Sub SenderFilesArriveAtTheReceiverThroughTheBroadcastSetting()
        Dim sendFolder As String = NewFolder()
        Dim receiveFolder As String = NewFolder()
        Support.SettingsModule.Settings.ArchDir = sendFolder
        Support.SettingsModule.Settings.WifiBroadcastAddress = "127.0.0.1"
        Dim random As New Random(24)
        Dim contents As New Dictionary(Of String, Byte())
        For Each file As KeyValuePair(Of String, Integer) In {New KeyValuePair(Of String, Integer)("Trace.gpx", 10000), New KeyValuePair(Of String, Integer)("wpts.csv", 300)}
            Dim bytes(file.Value - 1) As Byte
            random.NextBytes(bytes)
            IO.File.WriteAllBytes(Path.Combine(sendFolder, file.Key), bytes)
            contents(Path.Combine(receiveFolder, file.Key)) = bytes
        Next

        Dim received As List(Of String) = Nothing
        Dim receiver As New WifiTransferReceive(receiveFolder)
        AddHandler receiver.OnFinish, Sub(files) received = files
        ' A sender of its own: the program's one (WifiTransferFacade) may already be running,
        ' started by an earlier main window, and watching the folder of that time.
        Dim sender As New WifiTransferAutoSend
        sender.Start()
        receiver.Start()
        Try
            WaitFor(Function() received IsNot Nothing, 30)
        Finally
            receiver.Stop()
            sender.Stop()
            WaitFor(Function() Not receiver.IsRunning AndAlso Not sender.IsRunning, 30)
        End Try

        Assert.NotNull(received)
        Assert.Equal(contents.Keys.OrderBy(Function(f) f), received.OrderBy(Function(f) f))
        For Each file As String In received
            Assert.Equal(contents(file), IO.File.ReadAllBytes(file))
        Next
    End Sub
End Class
