Imports Support

Namespace NORMENIA
Public Class AdHocTransfer

    Public Shared WithEvents _wifiSoftAp As New wclWiFi.wclWiFiSoftAP

    Public Shared Sub Start()
        If My.Computer.Info.OSFullName.ToUpper.Contains("XP") Then
            Return

        End If

        Dim isNet61 As Boolean = False

        '7 has version 6.1
        If System.Environment.OSVersion.Version.ToString.StartsWith("6") = True Then
            If System.Environment.OSVersion.Version.Minor = 1 Then
                isNet61 = True
            End If
        End If


        If isNet61 = True Then
            Dim wifiMgr As New wclWiFi.wclWiFiHostedNetwork
            Dim err As Integer
            err = wifiMgr.Open

            Dim cs As New wclWiFi.wclWiFiHostedNetworkConnectionSettings
            cs.Ssid = "Gsf-" & My.Settings.IdMAchine
            cs.MaxNumberOfPeers = 10
            If err = 0 Then err = wifiMgr.SetConnectionSettings(cs)

            Dim bytes As New List(Of Byte)
            bytes.AddRange(System.Text.Encoding.ASCII.GetBytes(My.Settings.WifiNetworkKey))
            bytes.Add(0)

            'set key 
            If err = 0 Then err = wifiMgr.SetKey(bytes.ToArray, True, True)

            If err = 0 Then err = wifiMgr.SetState(True)

            If err = 0 Then err = wifiMgr.Restart()

            If err <> 0 Then
                wifiMgr.Close()
                If My.Settings.UseFrench Then
                    MsgBox("Échec de la configuration du réseau hébergé, code : " & err.ToString, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                Else
                    MsgBox("Hosted network setup failed, code: " & err.ToString, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                End If
            End If


        Else
            If IsConnectifyOn() Then Return
            Dim wifiMgr As wclWiFi.wclWiFiClient = Nothing
            Try
                wifiMgr = New wclWiFi.wclWiFiClient
                wifiMgr.Open()

                Dim wifiInterfaces() As wclWiFi.wclWiFiInterfaceData = Nothing

                Dim filter As wclWiFi.wclWiFiAvailableNetworkFilter
                Dim availNetwork() As wclWiFi.wclWiFiAvailableNetwork = Nothing

                If wifiMgr.EnumInterfaces(wifiInterfaces) <> 0 Then
                End If

                If wifiInterfaces IsNot Nothing AndAlso wifiInterfaces.Any Then
                    Dim netInterface = wifiInterfaces.First

                    Dim wifi2 As New wclWiFi.wclWiFiInterface(netInterface.Id)

                    If SystemHelper.Verified = False Then
                        If wifiMgr.EnumAvailableNetworks(wifiInterfaces.First.Id, filter, availNetwork) <> 0 Then
                            If IsFirewallEnabled() = False Then
                                If My.Settings.UseFrench Then
                                    MsgBox("Connection sans fil en ad hoc via Pdop indisponible. Activation la connection en ce moment.", MsgBoxStyle.Information, "Activating Wifi Card")
                                Else
                                    MsgBox("Pdop Wifi Ad Hoc is not available. Activating the Wifi Card now. Please allow 10 seconds.", MsgBoxStyle.Information, "Activating Wifi Card")
                                End If

                                Try 'enable 
                                    AirplaneMode.Manager.TurnOff()
                                Catch ex As Exception
                                    If My.Settings.UseFrench Then
                                        MsgBox("Problème activation de la carte sans fil pour connexion ad hoc :" & ex.Message, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                                    Else
                                        MsgBox("Problem activating wifi card for adhoc :" & ex.Message, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                                    End If
                                End Try

                            End If

                        End If
                        SystemHelper.Verified = True
                    End If

                    Dim err As Integer = wifi2.TurnOn

                Else 'no wifi on computer
                    If SystemHelper.Verified = False Then
                        SystemHelper.Verified = True
                    End If

                End If

                If _wifiSoftAp.Active = False Then
                    Try
                        _wifiSoftAp.Start("Gsf-" & My.Settings.IdMAchine, My.Settings.WifiNetworkKey)
                    Catch ex2 As Exception
                        MsgBox(ex2.Message)
                    End Try
                Else

                End If

            Catch ex As Exception

                If My.Settings.UseFrench Then
                    MsgBox(ex.Message & "Connection sans fil en ad hoc fils fails! Connexion via Pdop impossible! La carte sans fil de ce portable ne support pas le paramètres requis!", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                Else
                    MsgBox(ex.Message & "Wifi Ad Hoc connection failure! Pdop not able to connect to other devices! The wireless card on this computer does not support ad hoc mode!", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                End If

            Finally
                If wifiMgr IsNot Nothing Then wifiMgr.Close()
            End Try
        End If


        WifiTransferFacade.StartSender()
        WifiTransferFacade.StartReceiver()

    End Sub


    Private Shared Function IsFirewallEnabled() As Boolean
        Try
            Dim tipe = Type.GetTypeFromProgID("HNetCfg.FwMgr", False)
            Dim firewallMgr As NetFwTypeLib.INetFwMgr = DirectCast(Activator.CreateInstance(tipe), NetFwTypeLib.INetFwMgr)
            Dim result = firewallMgr.LocalPolicy.CurrentProfile.FirewallEnabled
            firewallMgr = Nothing
            tipe = Nothing
            Return result
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function resetWifiAdapter() As Boolean
        'shutdown
        Using p As Process = GetSystemProcess()

            p.StartInfo.Arguments = "/interface disable ""Wifi"" "
            Dim dd = Process.Start(p.StartInfo)
        End Using

        Threading.Thread.Sleep(1000)

        'startup
        Using p As Process = GetSystemProcess()
            p.StartInfo.Arguments = "/interface enable ""Wifi"" "
            Dim dd = Process.Start(p.StartInfo)
        End Using

    End Function


    Public Shared Sub [Stop]()
        Try
            WifiTransferFacade.StopSender()
            WifiTransferFacade.StopReceiver()
        Catch ex As Exception
        End Try

        If _wifiSoftAp.Active Then
            _wifiSoftAp.Stop()
        End If
    End Sub

    Public Shared Sub StopBluetoothCellular()

        Dim pinfo As New System.Diagnostics.ProcessStartInfo("BT-Config.exe", "stop")
        pinfo.CreateNoWindow = True
        pinfo.UseShellExecute = False


        Dim pExport As System.Diagnostics.Process = System.Diagnostics.Process.Start(pinfo)

    End Sub


    Private Shared Function GetStandardProcess() As Process

        Dim p As New Process
        p.StartInfo.UseShellExecute = False
        p.StartInfo.CreateNoWindow = True
        p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        p.StartInfo.FileName = "netsh.exe"
        Return p
    End Function

    Private Shared Function GetSystemProcess() As Process
        Dim p As New Process
        p.StartInfo.UseShellExecute = False
        p.StartInfo.Verb = "runas"
        p.StartInfo.CreateNoWindow = True
        p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        p.StartInfo.FileName = "netsh.exe"
        Return p

    End Function

    Private Shared Sub WifiSoftAp_OnStarted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _wifiSoftAp.OnStarted
        RaiseEvent OnStarted(Nothing, EventArgs.Empty)
    End Sub
    Private Shared Sub WifiSoftAp_OnStopped(ByVal sender As Object, ByVal e As System.EventArgs) Handles _wifiSoftAp.OnStopped
        RaiseEvent OnStopped(Nothing, EventArgs.Empty)
    End Sub
    Private Shared Sub WifiSoftAp_OnDeviceConnected(ByVal sender As Object, ByVal e As wclWiFi.wclWiFiDirectDevice) Handles _wifiSoftAp.OnDeviceConnected
        RaiseEvent OnDeviceConnected(Nothing, EventArgs.Empty)
    End Sub
    Private Shared Sub WifiSoftAp_OnDeviceDisconnected(ByVal sender As Object, ByVal e As wclWiFi.wclWiFiDirectDevice) Handles _wifiSoftAp.OnDeviceDisconnected
        RaiseEvent OnDeviceDisconnected(Nothing, EventArgs.Empty)
    End Sub

    Public Shared Event OnStarted As EventHandler
    Public Shared Event OnStopped As EventHandler
    Public Shared Event OnDeviceConnected As EventHandler
    Public Shared Event OnDeviceConnectError As EventHandler(Of DeviceConnectErrorEventArgs)
    Public Shared Event OnDeviceDisconnected As EventHandler

    Public Class DeviceConnectErrorEventArgs
        Inherits EventArgs
        Public ReadOnly ErrorCode As Integer
        Sub New(errorCode As Integer)
            MyBase.New()
            Me.ErrorCode = errorCode
        End Sub
    End Class

    Public Shared Function IsConnectifyOn() As Boolean
        Dim p() = Process.GetProcessesByName("ConnectifyMe")
        Return p.Length > 0
    End Function
End Class
End Namespace
