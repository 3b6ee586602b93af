' Connects the PC to a nearby NORMENIA-numbered Wi-Fi network and reads Wi-Fi signal quality.
' ConnectToNormeNiaWifi runs netsh through a hidden cmd.exe built by NewProcess and extracts
' matching SSIDs with a regular expression. It asks the user to pick when several appear, then
' runs netsh again to connect. GetWifiSignalStrength uses the wclWiFi client instead of netsh and
' returns -1 when it finds nothing to report.
Imports System.Text.RegularExpressions

Namespace NORMENIA
Public Class Wifi
    ''' <summary>
    ''' Returns False only when no NORMENIA- network is listed. True means a connect command was run
    ''' or the chooser was dismissed.
    ''' </summary>
    Public Shared Function ConnectToNormeNiaWifi() As Boolean

        ' proc is never started itself. Its StartInfo serves as the template for both netsh runs,
        ' with only Arguments changed in between.
        Using proc As Process = NewProcess()
            proc.StartInfo.Arguments = "/c netsh wlan show network"
            proc.StartInfo.RedirectStandardOutput = True
            Dim output As String
            Using listProcess As Process = Process.Start(proc.StartInfo)
                ' Output is read to the end before WaitForExit, so the child cannot block on a
                ' full output pipe.
                output = listProcess.StandardOutput.ReadToEnd()
                listProcess.WaitForExit()
            End Using
            ' Matches lines such as "SSID 1 : NORMENIA-12" and captures "NORMENIA-12".
            Dim wifiRegex As Regex = New Regex("SSID\s+[0-9]+\s+:\s+(NORMENIA-[0-9]+)")

            Dim matches As MatchCollection = wifiRegex.Matches(output)
            If matches.Count = 0 Then
                Return False
            End If
            Dim wifiName As String
            ' With several matches, the user picks from a topmost dialog listing each captured
            ' name.
            If matches.Count > 1 Then
                Using frmchoose As New FrmChooseWifi
                    For Each wifiMatch As Match In matches
                        frmchoose.ListBox1.Items.Add(wifiMatch.Groups(1).Value.Trim)
                    Next
                    frmchoose.TopMost = True
                    If frmchoose.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                        Return True
                    End If
                    wifiName = frmchoose.ListBox1.SelectedItem.ToString()
                End Using
            Else
                ' A single match is connected without asking the user.
                wifiName = matches.Item(0).Groups(1).Value.Trim
            End If

            proc.StartInfo.Arguments = "/c netsh wlan connect name=" & wifiName
            Using connectProcess As Process = Process.Start(proc.StartInfo)
                connectProcess.WaitForExit()
            End Using
            Return True
        End Using

    End Function

    ''' <summary>
    ''' Concatenates each character's code in uppercase hex without padding, so "AB" gives "4142". A
    ''' code below 16 gives only one digit, so the output cannot always be split back into
    ''' characters.
    ''' </summary>
    Private Shared Function getPassword(ByVal p_password As String) As String

        Dim zj_Result As String = ""
        For i As Integer = 0 To p_password.Length - 1
            zj_Result += Asc(p_password.Substring(i, 1)).ToString("X").ToUpper
        Next
        Return zj_Result

    End Function

    Private Shared Sub disconnectNetwork(ByVal networkName As String)

    End Sub

    ''' <summary>
    ''' UseShellExecute must be False for RedirectStandardOutput to work. The actual command is
    ''' passed through Arguments after /c.
    ''' </summary>
    Private Shared Function NewProcess() As Process
        Dim proc As New Process()
        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.CreateNoWindow = True
        proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        proc.StartInfo.FileName = "cmd.exe"
        Return proc
    End Function
    ''' <summary>
    ''' Opens the client, takes the first enumerated interface and lists its available networks. It
    ''' returns the SignalQuality of the first network whose Flags are nonzero. No interface, no
    ''' networks or no flagged network gives -1. The Finally block closes the client on every return
    ''' path.
    ''' </summary>
    Public Shared Function GetWifiSignalStrength() As Integer
        ' create the WiFi client
        Dim wifiClient As New wclWiFi.wclWiFiClient()
        ' open the WiFi client
        Dim Res = wifiClient.Open()
        Try
        Dim ifList As wclWiFi.wclWiFiInterfaceData() = Nothing
        ' enumerate WiFi interfaces
        Res = wifiClient.EnumInterfaces(ifList)
        If ifList Is Nothing Then
            Return -1
        End If

        ' read the first (and the only in this case) WiFi interface 
        Dim wifiIf As wclWiFi.wclWiFiInterface = ifList.Select(Function(ifData) New wclWiFi.wclWiFiInterface(ifData.Id)).FirstOrDefault()
        ' check if the interface is found
        If Not wifiIf Is Nothing Then
            ' read interface information
            Dim AtributeList As wclWiFi.wclWiFiConnectionAttributes
            AtributeList = New wclWiFi.wclWiFiConnectionAttributes()
            Res = wifiIf.GetConnectionAttributes(AtributeList)
            ' enumerate available networks
            Dim Networks As wclWiFi.wclWiFiAvailableNetwork() = Nothing
            ' enumerate available networks
            Res = wifiClient.EnumAvailableNetworks(wifiIf.Id, wclWiFi.wclWiFiAvailableNetworkFilter.afNone, Networks)
            If Networks IsNot Nothing Then
            For Each n As wclWiFi.wclWiFiAvailableNetwork In Networks
                If CInt(n.Flags) <> 0 Then
                    Return n.SignalQuality
                End If
            Next
            End If
        End If

        Return -1
        Finally
            wifiClient.Close()
        End Try
    End Function

End Class
End Namespace
