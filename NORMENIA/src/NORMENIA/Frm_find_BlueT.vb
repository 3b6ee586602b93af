Imports System
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports System.Data.OleDb
Imports System.Math
Imports System.Threading
Imports Support

Namespace NORMENIA
''' <summary>
''' Settings window that scans for a Bluetooth GPS receiver by name, pairs and installs it if
''' needed, and saves its COM port.
''' </summary>
Public Class Frm_find_BlueT

    ''' <summary>
    ''' Upper-case text that is searched for inside each discovered device name.
    ''' </summary>
    Dim DeviceName As String
    Friend _lastPort As String
    ''' <summary>
    ''' Set by Manager_OnDeviceFound and read by Manager_OnDiscoveringCompleted to decide whether to
    ''' show the not-found help.
    ''' </summary>
    Dim DeviceFound As Boolean
    Private WithEvents Manager As wclBluetooth.wclBluetoothManager
    Private WithEvents FPowerMonitor As wclCommon.wclPowerEventsMonitor

    Private Sub Frm_find_BlueT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Created here but only opened in ButOpen_Click, so every Manager handler runs after a
        ' search was started.
        Manager = New wclBluetooth.wclBluetoothManager

        ' Opened here and closed in FormClosing, so both steps must stay paired.
        FPowerMonitor = New wclCommon.wclPowerEventsMonitor
        Dim Res As Integer = FPowerMonitor.Open

        ' The Contains test in Manager_OnDeviceFound compares against an upper-cased name, so this
        ' value must be upper case to match.
        DeviceName = SettingsModule.Settings.LaDevName
        Label_Dev.Text = DeviceName

        ' Shows the last saved port until a search saves a new one.
        LabPort.Text = SettingsModule.Settings.BluetoothSensorPort

    End Sub

    Private Sub ButOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOpen.Click

        ' Reset on every search so the completed event reports only this run.
        DeviceFound = False

        'Close fist
        If Manager.Active Then Manager.Close()

        ' Opened after any earlier session was closed, so a second click starts a fresh discovery.
        Dim Res As Integer = Manager.Open 'Open system manager
        If Res <> wclBluetooth.wclBluetoothError.WCL_E_SUCCESS Then
            Alert(Res) 'when error
            Exit Sub
        End If
        ' Open can succeed while the manager is still inactive when the computer has no radio, so
        ' both checks are needed.
        If Manager.Active = False Then
            If SettingsModule.Settings.UseFrench Then
                MsgBox("Vous n'avez pas d'équipement Bluetooth dans votre ordinateur. " & vbCrLf & _
                "Quittez cette fonction avec le logo rouge 'Quitte'", MsgBoxStyle.Information, "Message")
            Else
                MsgBox("You don't have any Bluetooth equipment in your computer." & vbCrLf & _
                "Leave this function with the red 'leave' logo.", MsgBoxStyle.Information, "Information")
            End If

            Exit Sub

        End If

        ' Only the first radio is used.
        Dim Radio As wclBluetooth.wclBluetoothRadio = Manager(0)

        If Radio.Available = False Then
            ' TurnOn is tried once; if it fails the user has to enable Bluetooth by hand.
            Res = Radio.TurnOn
            If Res <> wclBluetooth.wclBluetoothError.WCL_E_SUCCESS Then
                If SettingsModule.Settings.UseFrench Then
                    MsgBox("Vous n'avez pas activé votre connexion blueTooth. " & vbCrLf & _
                        "Vous devez aller dans le Panneau de Configuration et" & vbCrLf & _
                        "activer le 'gestionnaire de périphériques (Bluetooth) " & vbCrLf & _
                        "ou dans le tray d'icone." & vbCrLf & _
                        "Ensuite il faut utiliser cette fonction", MsgBoxStyle.Information, "Message")
                Else
                    MsgBox("You didn't turn on your blueTooth connection." & vbCrLf & _
                        "You must go to the Control Panel and " & vbCrLf & _
                        "activate 'manager of Sources (Bluetooth)." & vbCrLf & _
                        " or in the tray of icon." & vbCrLf & _
                        "and use this function", MsgBoxStyle.Information, "Information")
                End If

                Exit Sub
            End If
        End If

        'enumeration devices, required by windows
        Dim DeviceKind As wclBluetooth.wclBluetoothDiscoverKind
        DeviceKind = wclBluetooth.wclBluetoothDiscoverKind.dkClassic
        ' Discover returns at once and only classic devices are searched; results arrive through
        ' OnDeviceFound and then OnDiscoveringCompleted.
        Res = Radio.Discover(Convert.ToByte(10), DeviceKind)
        If Res <> wclBluetooth.wclBluetoothError.WCL_E_SUCCESS Then
            Alert(Res)
        End If

        'The answer will be on OnDeviceFound delegate

    End Sub

    Private Sub Alert(ByVal AErrorCode As Integer)

        ' CStr(Nothing) as the format gives the plain number, for example -5 gives "-5".
        Dim ret As DialogResult = MessageBox.Show("Error code=" & AErrorCode.ToString(CStr(Nothing)), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub

    ''' <summary>
    ''' Called once per device found during the search, on every device in range and not only the
    ''' wanted one.
    ''' </summary>
    Private Sub Manager_OnDeviceFound(ByVal ASender As Object, ByVal ARadio As wclBluetooth.wclBluetoothRadio, ByVal ADevice As Long) Handles Manager.OnDeviceFound

        'find name of the device
        Dim DevName As String = ""
        Dim CodRegister As UInteger

        ' The class-of-device value is not used below, and Res is overwritten by the next call.
        Dim Res As Integer = ARadio.GetRemoteCod(ADevice, CodRegister) 'is not necessary for finding the device but is simpler to see

        ' The test below is a substring match, so a device named "MY GPS STREAM 2" matches the
        ' name "GPS STREAM".
        Res = ARadio.GetRemoteName(ADevice, DevName)

        'is this the Device we searched
        If DevName.ToUpper.Contains(DeviceName) Then
            DeviceFound = True

            LabDevice.Text = "The device is " & DevName & " on your tray icon"
            Dim Paired As Boolean
            ' A paired device only needs its port read; an unpaired one goes through install and
            ' pairing.
            Res = ARadio.GetRemotePaired(ADevice, Paired)

            If Paired Then 'if the computer is paired with the receiver
                Dim fComPorts As wclBluetooth.wclVirtualComPort() = Nothing
                ' The ports are listed for the radio, and the loop below does not check which
                ' device each port belongs to.
                Res = ARadio.EnumComPorts(fComPorts)
                If Res <> wclBluetooth.wclBluetoothError.WCL_E_SUCCESS Then
                    Dim ret As DialogResult = MessageBox.Show("The serial Bluetooth Port can't be found ErrorCode = " & Res.ToString(CStr(Nothing)))
                    Exit Sub
                End If

                'Use the Com # and not the UUID
                Dim CollecCom As New ArrayList
                If fComPorts IsNot Nothing Then
                    If fComPorts.Length > 0 Then
                        For i As Integer = 0 To fComPorts.Length - 1
                            Dim aw As wclBluetooth.wclVirtualComPort = fComPorts(i)
                            ' Only the port number is kept and "COM" is added when saving, so
                            ' number 5 is saved as "COM5".
                            Dim n As Integer = CollecCom.Add(aw.Number.ToString)
                        Next
                    End If

                    ' The port is saved only when exactly one exists; with several, the list is
                    ' shown and nothing is saved, and with none nothing happens.
                    If CollecCom.Count = 1 Then

                        ' Saved at once, so the port survives even if the form is closed another
                        ' way.
                        SettingsModule.Settings.BluetoothSensorPort = "COM" + CollecCom(0).ToString
                        SettingsModule.Settings.Save()

                        LabPort.Text = SettingsModule.Settings.BluetoothSensorPort

                        If SettingsModule.Settings.UseFrench Then
                            MsgBox("Le GPS Connecté est sur le port " + CollecCom(0).ToString, MsgBoxStyle.Information, "Information")
                        Else
                            MsgBox("The GPS connected is on the port " + CollecCom(0).ToString, MsgBoxStyle.Information, "Information")
                        End If


                    ElseIf CollecCom.Count > 1 Then 'never seen

                        Dim PrtConn As String = ""
                        For k As Integer = 0 To CollecCom.Count - 1
                            If k < CollecCom.Count - 1 Then
                                ' Joins the numbers with no trailing comma, for example 3, 5 and 7
                                ' give "3, 5, 7".
                                PrtConn += CollecCom(k) + ", "
                            Else
                                PrtConn += CollecCom(k)
                            End If
                        Next

                        If SettingsModule.Settings.UseFrench Then
                            MsgBox("Le GPS Connecté est sur le port " + PrtConn, MsgBoxStyle.Information, "Information")
                        Else
                            MsgBox("The GPS connected is on the port " + PrtConn, MsgBoxStyle.Information, "Information")
                        End If

                    ElseIf (CollecCom.Count = 0) Then
                        ' no comPort
                    End If

                End If

            Else

                ' The result is not used; PairRemoteDevice shows its own messages.
                Dim out As Boolean = PairRemoteDevice(ARadio, ADevice)

            End If
        Else
            ' Names that don't match are shown, so the label ends with the last device seen.
            LabDevice.Text = DevName
        End If


    End Sub

    ''' <summary>
    ''' Guid.Empty asks for every service of the device, and the first one returned is the one
    ''' installed.
    ''' </summary>
    Private Function PairRemoteDevice(ByVal ARadio As wclBluetooth.wclBluetoothRadio, ByVal ADevice As Long) As Boolean

        Dim s As Boolean

        Dim services As wclBluetooth.wclBluetoothService() = Nothing

        Dim uuid As Guid = Guid.Empty 'all services are enumerated
        Dim res As Integer = ARadio.EnumRemoteServices(ADevice, uuid, services)
        If res <> wclBluetooth.wclBluetoothError.WCL_E_SUCCESS Then
            Alert(res)
            Exit Function
        End If

        If services Is Nothing OrElse services.Length = 0 Then Return s
        PairRemoteDevice(ARadio, ADevice, services(0))

        Return s

    End Function

    Private Function PairRemoteDevice(ByVal ARadio As wclBluetooth.wclBluetoothRadio, ByVal ADevice As Long, _
          ByVal AService As wclBluetooth.wclBluetoothService) As Boolean

        'installs a service on a device
        'if a device was installed before then re-install (strengthen)
        Dim res As Integer = ARadio.InstallDevice(ADevice, AService.Uuid)
        ' Only this return code leads to an uninstall followed by a second install; any other
        ' failure stops below.
        If res = 327818 Then 'device already installed
            ARadio.UninstallDevice(ADevice, AService.Uuid) 're-install
            res = ARadio.InstallDevice(ADevice, AService.Uuid)
        End If
        If res <> wclBluetooth.wclBluetoothError.WCL_E_SUCCESS Then
            Alert(res)
            Return False
        End If

        'when installed, create the serial Bluetooth port
        MessageBox.Show("Device installed successfuly, you can create COM port now")

        Dim fComPorts As wclBluetooth.wclVirtualComPort() = Nothing
        ' The ports are listed before RemotePair runs, so the list reflects the state before
        ' pairing.
        res = ARadio.EnumComPorts(fComPorts)
        If res <> wclBluetooth.wclBluetoothError.WCL_E_SUCCESS Then
            Dim ret As DialogResult = MessageBox.Show("The serial Bluetooth Port can't be found ErrorCode = " & res.ToString(CStr(Nothing)))
            Exit Function
        End If

        'Ensure connectivity for data at serial port
        Dim AMethod As wclBluetooth.wclBluetoothPairingMethod = wclBluetooth.wclBluetoothPairingMethod.pmFailTryUsePIN
        ' The port steps run only when pairing succeeds.
        res = ARadio.RemotePair(ADevice, AMethod)
        If res <> wclBluetooth.wclBluetoothError.WCL_E_SUCCESS Then
            Alert(res)
            Return False
        End If

        Dim CollecCom As New ArrayList
        If fComPorts IsNot Nothing Then
            If fComPorts.Length > 0 Then
                For i As Integer = 0 To fComPorts.Length - 1
                    Dim aw As wclBluetooth.wclVirtualComPort = fComPorts(i)
                    Dim n As Integer = CollecCom.Add(aw.Number.ToString)
                Next
            End If

            ' An existing single port is reused and no new port is created.
            If CollecCom.Count = 1 Then

                SettingsModule.Settings.BluetoothSensorPort = "COM" + CollecCom(0).ToString
                SettingsModule.Settings.Save()

                LabPort.Text = SettingsModule.Settings.BluetoothSensorPort

                If SettingsModule.Settings.UseFrench Then
                    MsgBox("Le GPS Connecté est sur le port " + CollecCom(0).ToString, MsgBoxStyle.Information, "Information")
                Else
                    MsgBox("The GPS connected is on the port " + CollecCom(0).ToString, MsgBoxStyle.Information, "Information")
                End If

                Return True

            ElseIf CollecCom.Count > 1 Then 'never seen

                Dim PrtConn As String = ""
                For k As Integer = 0 To CollecCom.Count - 1
                    If k < CollecCom.Count - 1 Then
                        PrtConn += CollecCom(k) + ", "
                    Else
                        PrtConn += CollecCom(k)
                    End If
                Next

                If SettingsModule.Settings.UseFrench Then
                    MsgBox("Le GPS Connecté est sur le port " + PrtConn, MsgBoxStyle.Information, "Information")
                Else
                    MsgBox("The GPS connected is on the port " + PrtConn, MsgBoxStyle.Information, "Information")
                End If

                Return True

            ElseIf (CollecCom.Count = 0) Then
                ' no comPort
            End If


        End If

        ', device is ready (paired), create communication port
        Dim ComPort As UShort
        ' Reached only when no existing port was listed; the new port is bound to the chosen
        ' service, and for example 7 becomes "COM7".
        res = ARadio.CreateComPort(ADevice, AService.Uuid, ComPort)
        If res <> wclBluetooth.wclBluetoothError.WCL_E_SUCCESS Then
            Alert(res)
            Return False
        End If

        SettingsModule.Settings.BluetoothSensorPort = "COM" + ComPort.ToString
        SettingsModule.Settings.Save()

        LabPort.Text = SettingsModule.Settings.BluetoothSensorPort

        If SettingsModule.Settings.UseFrench Then
            MsgBox("Le GPS Connecté est sur le port " + ComPort.ToString, MsgBoxStyle.Information, "Information")
        Else
            MsgBox("The GPS connected is on the port " + ComPort.ToString, MsgBoxStyle.Information, "Information")
        End If

        Return False

    End Function


    ''' <summary>
    ''' Runs once when the search ends. DeviceFound still False means no name matched during this
    ''' search.
    ''' </summary>
    Private Sub Manager_OnDiscoveringCompleted(ByVal ASender As Object, _
      ByVal ARadio As wclBluetooth.wclBluetoothRadio, ByVal AErrorCode As Integer) Handles Manager.OnDiscoveringCompleted
        'This event is where the code should pass to process the just discovered devices.
        'Discovering is run in background (in a separate thread).

        EndDiscovering()

        If Not DeviceFound Then
            If SettingsModule.Settings.UseFrench Then
                MsgBox("Impossible de trouver le GPS. Vérifiez que votre GPS soit allumé " & _
                    "Si la lampe rouge est allumée, et si cette lampe disparait, cela signifia qu'il faut déconnecter et reconnecter le bluetooth du GPS." & vbCrLf & _
                    "Il faut utiliser aussi ce BlueTooth dans les réglages du GPS avant cette fonction." & vbCrLf & _
                    "Sous Windows Xp, il faut utiliser le bouton de droit de la souris et utiliser la commande d'activation." & vbCrLf & _
                    "Dans Seven ou Vista, cliquer sur le Bluetooth " & vbCrLf & _
                    "Possible vous devez démarrer le gestionnaire post du port avec la commande de votre VPS Virtuel Port Soft" & vbCrLf & _
                    "pour utiliser le GPS via 'RegFrmGPS' comme GPS Channel", MsgBoxStyle.Information, "Information")
            Else
                MsgBox("Unable to find the receiver. Check that your receiver is connected. " & vbCrLf & _
                    "If the red lamp is lit, and if this lamp disappears, this means that it is hard to disconnect and reconnect blueTooth of GPS." & vbCrLf & _
                    "It is necessary to use this Bluetooth in the settings of the receiver before this function." & vbCrLf & _
                    "With Windows Xp, you need to use the right mouse button and use the ActivAte command." & vbCrLf & _
                    "for seven and vista, click on «Bluetooth»" & vbCrLf & _
                    "you must start the manager of the post with the Command of your VPS Virtual Port Soft" & vbCrLf & _
                    "To use GPS via 'RegFrmGPS' as Receiver GPS Channel", MsgBoxStyle.Information, "Information")
            End If
        Else

            'Ok de device was found

        End If

    End Sub

    Private Sub EndDiscovering()

    End Sub

    Private Sub Manager_OnDiscoveringStarted(ByVal ASender As Object, _
      ByVal ARadio As wclBluetooth.wclBluetoothRadio) Handles Manager.OnDiscoveringStarted

    End Sub

    Private Sub Manager_OnIoCapabilityRequest(ByVal ASender As Object, _
      ByVal ARadio As wclBluetooth.wclBluetoothRadio, ByVal ADevice As Long, _
      ByRef AMitmProtection As wclBluetooth.wclBluetoothMitmProtection, _
      ByRef IoCapability As wclBluetooth.wclBluetoothIoCapability, ByRef Handled As Boolean) Handles Manager.OnIoCapabilityRequest
        'This example is to show the main idea only and it almost surely 
        'should be enhanced on a real application. 

        'Device asks for IO capabilities of our program 
        AMitmProtection = 3
        IoCapability = 1
        Handled = False ' True if handled in code here

    End Sub

    Private Sub Manager_OnNumericComparison(ByVal ASender As Object, _
      ByVal ARadio As wclBluetooth.wclBluetoothRadio, ByVal ADevice As Long, _
      ByVal APasskey As UInteger, ByRef AAccept As Boolean) Handles Manager.OnNumericComparison
        'This example is to show the main idea only and it almost surely 
        'should be enhanced on a real application. 

        'Device asks for NumericComparison confirmation 
        Dim Question As String
        If SettingsModule.Settings.UseFrench Then
            ' "D6" pads to six digits, so 42 is shown as "000042".
            Question = "Confirmez l'appairage avec le périphérique. Code : " & APasskey.ToString("D6")
        Else
            Question = "Confirm pairing with the device. Passkey: " & APasskey.ToString("D6")
        End If
        Dim Answer As DialogResult = MessageBox.Show(Question, "Bluetooth", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' Any answer other than Yes rejects the pairing.
        AAccept = (Answer = DialogResult.Yes) ' accept pair with device when the user confirms the code

    End Sub

    Private Sub Manager_OnOobDataRequest(ByVal ASender As Object, _
      ByVal ARadio As wclBluetooth.wclBluetoothRadio, ByVal ADevice As Long, _
      ByRef AOobData As wclBluetooth.wclBluetoothOobData) Handles Manager.OnOobDataRequest
        'This example is to show the main idea only and it almost surely 
        'should be enhanced on a real application. 

        'Device asks for "out of band" data 
        'Note: application have to find the OOB data by itself
        '(e.g. it may be received over NFC: "Near field communication")
        AOobData = Nothing

    End Sub

    Private Sub Manager_OnPasskeyNotification(ByVal ASender As Object, _
      ByVal ARadio As wclBluetooth.wclBluetoothRadio, ByVal ADevice As Long, _
      ByVal APasskey As UInteger) Handles Manager.OnPasskeyNotification
        'This example is to show the main idea only and it almost surely 
        'should be enhanced on a real application. 

        'PassKey should be showed to the user to enter it on the device 
        'This example don't show PassKey, because does not request it on OnPinRequest event 

    End Sub

    Private Sub Manager_OnPasskeyRequest(ByVal ASender As Object, _
      ByVal ARadio As wclBluetooth.wclBluetoothRadio, ByVal ADevice As Long, _
      ByRef APasskey As UInteger) Handles Manager.OnPasskeyRequest
        'This example is to show the main idea only and it almost surely 
        'should be enhanced on a real application. 

        'Device request the numeric PassKey (not PIN!) 
        APasskey = 123456

    End Sub

    Private Sub Manager_OnPinRequest(ByVal ASender As Object, _
      ByVal ARadio As wclBluetooth.wclBluetoothRadio, ByVal ADevice As Long, _
      ByRef APin As String) Handles Manager.OnPinRequest

        'This example is to show the main idea only and it almost surely 
        'should be enhanced on a real application. 

        APin = "1234" 'Device request the PIN 

    End Sub

    Private Sub Manager_OnProtectionLevelRequest(ByVal ASender As Object, _
      ByVal ARadio As wclBluetooth.wclBluetoothRadio, ByVal ADevice As Long, _
      ByRef AProtectionLevel As wclBluetooth.wclBluetoothleProtectionLevel) _
      Handles Manager.OnProtectionLevelRequest
        'This example is to show the main idea only and it almost surely 
        'should be enhanced on a real application. 

        'Application asks for protection level 
        AProtectionLevel = 0 'PlDefault

    End Sub

    Private Sub Manager_OnStatusChanged(ByVal ASender As Object, _
      ByVal ARadio As wclBluetooth.wclBluetoothRadio) Handles Manager.OnStatusChanged

        Dim status As String
        If ARadio.Available Then
            status = "Connection OK"
        Else
            If ARadio.Plugged Then
                status = "Currently disable, activate in control panel"
            Else
                status = "End of connection, not plugged"
            End If
        End If

    End Sub

    Private Sub Frm_find_BlueT_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' An empty label leaves _lastPort unchanged.
        If LabPort.Text <> "" Then _lastPort = LabPort.Text

        ' Closed before the references are cleared, because once they are Nothing they can no
        ' longer be closed.
        If Manager.Active Then Manager.Close()
        If FPowerMonitor.Active Then FPowerMonitor.Close()

        Manager = Nothing
        FPowerMonitor = Nothing

        System.GC.Collect()

    End Sub

    Private Sub Dev_Name_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles But_Device_Name.Click

        Dim NewDevName As String = "GPS STREAM"
        ' InputBox returns an empty string on Cancel.
        NewDevName = InputBox("Name of the Receiver", "Name of the futur device found", "GPS STREAM")
        ' Upper-cased to match the upper-cased device names in Manager_OnDeviceFound.
        NewDevName = NewDevName.ToUpper

        ' Cancel or blank input falls back to the default name, which is saved like any other.
        If NewDevName = "" Then
            NewDevName = "GPS STREAM"
        End If
        DeviceName = NewDevName
        SettingsModule.Settings.LaDevName = NewDevName
        SettingsModule.Settings.Save()
        Label_Dev.Text = NewDevName

    End Sub


    Private Sub ButQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButQuit.Click
        Me.Close()
        System.GC.Collect()
    End Sub
End Class
End Namespace
