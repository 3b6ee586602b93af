' Sends a list of files to a Bluetooth device over OBEX in two background stages. The first stage
' picks a device: the address saved in the settings, then a discovery scan matched on DeviceName,
' then a pairing dialog followed by another scan. It keeps only an authenticated device and saves
' its address. When that stage ends, a second worker pushes each file in turn, and callers learn
' the outcome through OnDeviceFound, OnTransferProgress and OnFinish.
Imports System.ComponentModel
Imports System.IO
Imports InTheHand.Net
Imports InTheHand.Net.Bluetooth
Imports InTheHand.Net.Sockets
Imports InTheHand.Windows.Forms

Namespace NORMENIA
Public Class SendFilesBluetooth

    Private _files As New List(Of String)
    Private WithEvents _discoverDevicesWorker As BackgroundWorker
    '//Texto que identifica el receptor (usualmente el fabricante de la PDA)
    Public DeviceName As String

#Region "METHODS"

    '//Permite enviar una lista de archivos a una pocket con sistema Windows Mobile.
    Public Sub SendFiles(ByVal filePaths As List(Of String))
        _files = filePaths
        ' Assigning a fresh worker to the WithEvents field moves the DoWork and RunWorkerCompleted
        ' handlers onto it, so each call starts a new search; the caller's list is held by
        ' reference.
        _discoverDevicesWorker = New BackgroundWorker
        _discoverDevicesWorker.RunWorkerAsync()
    End Sub


    Private Sub _discoverDevicesWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _discoverDevicesWorker.DoWork
        '//Buscar el último equipo con el que transirieron los archivos y dejarlo seleccionado
        Dim bluetoothDevice As BluetoothDeviceInfo = GetLastTransferDevice()
        If bluetoothDevice Is Nothing Then
            bluetoothDevice = FindDevice()
        End If
        If bluetoothDevice Is Nothing Then
            bluetoothDevice = FindDeviceAndPromptToPair()
        End If
        If bluetoothDevice Is Nothing Then
            Return
        End If
        ' An unauthenticated device leaves e.Result empty, which the completion handler reports as
        ' CANNOT_FIND_DEVICE.
        If Not bluetoothDevice.Authenticated Then
            Return
        End If
        e.Result = bluetoothDevice
        ' The address is stored as a 64-bit number so GetLastTransferDevice can rebuild it on a
        ' later call.
        My.Settings.lastDevice = bluetoothDevice.DeviceAddress.ToInt64()
        My.Settings.Save()
    End Sub

    Private Function GetLastTransferDevice() As BluetoothDeviceInfo
        ' A value of -1 in the setting means no device has been saved yet.
        If (My.Settings.lastDevice = -1) Then Return Nothing

        Dim lastAddr As New BluetoothAddress(My.Settings.lastDevice)
        Dim device As New BluetoothDeviceInfo(lastAddr)
        ' The saved device is reused only if its name still equals DeviceName exactly, case
        ' included, unlike the case-insensitive match in FindDevice.
        If device.DeviceName = DeviceName Then
            device.Update()
            device.Refresh()
            device.SetServiceState(BluetoothService.ObexFileTransfer, True)
            If device.Authenticated Then
                Return device
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

#End Region


#Region "DISCOVER DEVICE"

    '//Buscar un dispositivo identificándolo por su nombre
    Private Function FindDevice() As BluetoothDeviceInfo
        Using btclient As New BluetoothClient
        For Each device As BluetoothDeviceInfo In btclient.DiscoverDevices
            device.Update()
            device.Refresh()
            device.SetServiceState(BluetoothService.ObexFileTransfer, True)
            ' Names are compared upper-cased, so case differences are ignored; the first
            ' authenticated match wins and its address is saved.
            If device.DeviceName.ToUpper = DeviceName.ToUpper Then
                If device.Authenticated Then
                    My.Settings.lastDevice = device.DeviceAddress.ToInt64
                    My.Settings.Save()
                    Return device
                End If
            End If
        Next
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the names of every discovered device, unfiltered, for a caller to show.
    ''' </summary>
    Public Function FindListDevice() As ArrayList
        Dim lista As New ArrayList
        Using btclient As New BluetoothClient
        For Each device As BluetoothDeviceInfo In btclient.DiscoverDevices
            device.Update()
            device.Refresh()
            device.SetServiceState(BluetoothService.ObexFileTransfer, True)
            lista.Add(device.DeviceName)
        Next
        End Using
        Return lista
    End Function


    '//Buscar el nombre de dispositivo a través de un formulario donde el usuario puede seleccionar el dispositivo y emparejarlo.
    Private Function FindDeviceAndPromptToPair() As BluetoothDeviceInfo
        Dim promptform As New SelectBluetoothDeviceDialog
        promptform.AddNewDeviceWizard = True
        promptform.ForceAuthentication = True
        Dim res As DialogResult = promptform.ShowDialog
        ' The dialog's result is not used; a fresh scan by name decides, so a device comes back
        ' only if it is now paired and named DeviceName.
        Return FindDevice()
    End Function

#End Region

#Region "EVENTS"

    '//Información de los dispositivos encontrados.
    Public Event OnDeviceFound(ByVal deviceName As String)

    '//Progreso de la transferencia de un dispositivo (index, File)
    Public Event OnTransferProgress(ByVal progress As Integer, ByVal file As String)

    '//Se finaliza la transferencia.
    Public Event OnFinish(ByVal result As TransferResult)

    '//Códigos de error.
    Public Enum TransferResult As Integer
        COMPLETED = 0
        CANNOT_FIND_DEVICE = 1
        TRANSMISSION_ERROR = 2
    End Enum

    Private Sub discoverDevicesWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _discoverDevicesWorker.RunWorkerCompleted
        ' Both an exception during the search and a search that set no result count as not finding
        ' the device.
        If e.Error IsNot Nothing OrElse e.Result Is Nothing Then
            RaiseEvent OnFinish(SendFilesBluetooth.TransferResult.CANNOT_FIND_DEVICE)
        Else
            Dim btClient As BluetoothDeviceInfo = e.Result


            RaiseEvent OnDeviceFound(btClient.DeviceName)

            ' The transfer runs on its own worker, with handlers attached by hand, and receives
            ' the chosen device as its argument.
            Dim bw As New BackgroundWorker
            AddHandler bw.DoWork, AddressOf _transferWorker_DoWork
            AddHandler bw.ProgressChanged, AddressOf _transferWorker_ProgressChanged
            AddHandler bw.RunWorkerCompleted, AddressOf _transferWorker_RunWorkerCompleted
            bw.WorkerReportsProgress = True
            bw.RunWorkerAsync(btClient)
        End If
    End Sub

    Private Sub _transferWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        Dim btClient As BluetoothDeviceInfo = e.Argument
        Try
            btClient.Update()
            btClient.Refresh()
            btClient.SetServiceState(BluetoothService.ObexObjectPush, True)
            If Not btClient.Authenticated Then
                e.Result = SendFilesBluetooth.TransferResult.TRANSMISSION_ERROR
                Return
            End If
            Dim i As Integer = 0
            ' Each file advances progress by an equal, rounded share: with 3 files, 100/3 rounds
            ' to 33, so the reports are 0, 33 and 66 before the final 100. With an empty list the
            ' division gives infinity, the conversion throws, and the catch turns that into
            ' TRANSMISSION_ERROR.
            Dim progressPer As Integer = Convert.ToInt32(100.0 / Convert.ToDouble(_files.Count))
            For Each item As String In _files
                ' Progress is reported before each file is sent, so the value shows how much was
                ' done when that file starts.
                worker.ReportProgress(i, Path.GetFileName(item))
                ' The target URI is built from the device address and the bare file name, so the
                ' receiver gets the name without the local folder.
                Dim fileUri As New Uri("obex://" & btClient.DeviceAddress.ToString() & "/" & Path.GetFileName(item))
                Dim request As New ObexWebRequest(fileUri)
                request.ReadFile(item)
                Dim response As ObexWebResponse = request.GetResponse
                ' Each response is closed before the next request begins.
                response.Close()
                i += progressPer
            Next

            worker.ReportProgress(100, "")
            e.Result = SendFilesBluetooth.TransferResult.COMPLETED
        Catch ex As Exception
            ' A failure on any file ends the loop, and the remaining files are not sent.
            e.Result = SendFilesBluetooth.TransferResult.TRANSMISSION_ERROR
        End Try
    End Sub

    Private Sub _transferWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        RaiseEvent OnTransferProgress(e.ProgressPercentage, CStr(e.UserState))
    End Sub

    Private Sub _transferWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ' Every path through the transfer work sets a result, so the cast always yields one of the
        ' enum values.
        RaiseEvent OnFinish(CType(e.Result, TransferResult))
    End Sub

#End Region

End Class
End Namespace
