Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports Support

Namespace NORMENIA
Partial Public Class FrmConfigGPS
    Inherits System.Windows.Forms.Form

#Region "Cases à cocher"

    ''' <summary>
    ''' The number of lines to keep matters only when old lines are deleted.
    ''' </summary>
    Private Sub OnDeleteLineChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkDeleteLine.CheckedChanged
        Label3.Enabled = ChkDeleteLine.Checked
        TxtNbLine.Enabled = ChkDeleteLine.Checked
    End Sub

    ''' <summary>
    ''' The FTP group (server, access, sending mode and frequency) can be edited only while the FTP
    ''' transfer is checked.
    ''' </summary>
    Private Sub OnUseFtpChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkUseFTP.CheckedChanged
        GrpFTP.Enabled = ChkUseFTP.Checked
    End Sub

    Private Sub OnUsePanierChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkUsePanier.CheckedChanged
        ButSettingVolume.Enabled = ChkUsePanier.Checked
    End Sub

    ''' <summary>
    ''' The sensor port and the two ways to find it can be used only while the sensor is checked.
    ''' </summary>
    Private Sub OnUseBluetoothSensorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseBluetoothSensor.CheckedChanged
        Label16.Enabled = chkUseBluetoothSensor.Checked
        cboPortsBluetoothSensor.Enabled = chkUseBluetoothSensor.Checked
        ButPortSca.Enabled = chkUseBluetoothSensor.Checked
        But_Find_BT.Enabled = chkUseBluetoothSensor.Checked
    End Sub

    Private Sub OnUseMachineListChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseMachineList.CheckedChanged
        btnMachineList.Enabled = chkUseMachineList.Checked
    End Sub

#End Region

#Region "Zones de texte"

    ''' <summary>
    ''' NbLineToDel is a loop bound and a progress bar maximum, and the save reads the box with Val,
    ''' so empty, pasted or zero text would keep no line at all. Such text is put back to the saved
    ''' number instead.
    ''' </summary>
    Private Sub OnNbLineValidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TxtNbLine.Validating
        Dim nbLine As Integer
        If Not (Integer.TryParse(TxtNbLine.Text, nbLine) AndAlso nbLine > 0) Then
            TxtNbLine.Text = Settings.NbLineToDel.ToString
        End If
    End Sub

    ''' <summary>
    ''' The host goes to the FTP and SFTP Connect calls as a bare name, which has no spaces. A space
    ''' typed or pasted is removed at once, and the caret goes back to the end of the text.
    ''' </summary>
    Private Sub OnFtpHostChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFtpHost.TextChanged
        If txtFtpHost.Text.Contains(" ") Then
            txtFtpHost.Text = Replace(txtFtpHost.Text, " ", "")
            txtFtpHost.SelectionStart = txtFtpHost.Text.Length
        End If
    End Sub

#End Region

#Region "Boutons"

    ''' <summary>
    ''' Same sequence as ChooseRadioPort, applied to the GPS port list. The port chosen on screen
    ''' is put back after the lists are filled again, if it is still there.
    ''' </summary>
    Private Sub ChooseGpsPort(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSeePort.Click
        Dim portgps As String = ""
        If cboPorts.SelectedItem IsNot Nothing Then portgps = cboPorts.SelectedItem.ToString()
        Dim f1 As New FrmListePort
        f1.ShowDialog()
        f1.Dispose()
        GC.Collect()

        Dim resut As Boolean = RefreshSerialPorts()
        If portgps <> "" Then cboPorts.Text = portgps
    End Sub

    ''' <summary>
    ''' Frm_find_BlueT pairs the sensor and saves its port itself. Its last port is then shown in the
    ''' refreshed sensor list.
    ''' </summary>
    Private Sub FindBluetoothSensor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles But_Find_BT.Click
        Dim f1 As New Frm_find_BlueT
        f1.ShowDialog()
        Dim lastPort As String = f1._lastPort
        f1.Dispose()
        GC.Collect()

        Dim resut As Boolean = RefreshSerialPorts()
        If lastPort <> "" Then cboPortsBluetoothSensor.Text = lastPort
    End Sub

    ''' <summary>
    ''' FrmListMachine saves the machine list itself.
    ''' </summary>
    Private Sub OpenMachineList(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMachineList.Click
        Using frm As New FrmListMachine
            Dim result As DialogResult = frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' FrmPanierConfig saves the basket volume, block, sector, contractor and operator itself.
    ''' </summary>
    Private Sub OpenPanierSettings(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSettingVolume.Click
        Using frm As New FrmPanierConfig
            Dim result As DialogResult = frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' The configuration window copies the local configuration database out to a chosen folder.
    ''' </summary>
    Private Sub ExportConfiguration(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButExpConfig.Click
        Using frm As New FrmConfig_Panier
            frm.RadExp.Checked = True
            Dim result As DialogResult = frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' The configuration window replaces the local configuration database by a chosen one.
    ''' </summary>
    Private Sub ImportConfiguration(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButimpConf.Click
        Using frm As New FrmConfig_Panier
            frm.ImportRadio.Checked = True
            Dim result As DialogResult = frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Reads an FTP access file: one line with the server, port, user, password, folder and client,
    ''' separated by "|", in the order the program sends them. The boxes are saved with the other
    ''' settings. The client has no box, so it is saved at once, like the archive folder.
    ''' </summary>
    Private Sub ImportFtpAccessFile(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButImpFilePWD.Click
        Using dlg As New OpenFileDialog
            dlg.Filter = "Accès FTP (*.txt)|*.txt|Tout(*.*)|*.*"
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim firstLine As String = ""
                Try
                    firstLine = File.ReadAllLines(dlg.FileName).FirstOrDefault()
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                    Exit Sub
                End Try
                If ApplyFtpAccessLine(firstLine) = False Then
                    If Settings.UseFrench Then
                        MsgBox("Ce fichier n'est pas un fichier d'accès FTP", MsgBoxStyle.Information, Settings.NORMENIA_Version)
                    Else
                        MsgBox("This file is not an FTP access file", MsgBoxStyle.Information, Settings.NORMENIA_Version)
                    End If
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Puts the fields of one access line into the FTP boxes. A line with fewer than five fields
    ''' changes nothing and returns False.
    ''' </summary>
    Private Function ApplyFtpAccessLine(ByVal line As String) As Boolean
        If line Is Nothing Then Return False
        Dim fields As String() = line.Trim.Split("|"c)
        If fields.Length < 5 Then Return False

        txtFtpHost.Text = fields(0).Trim
        txtFtpPort.Text = fields(1).Trim
        txtFtpUser.Text = fields(2).Trim
        txtFtpPassword.Text = fields(3)
        txtFtpLocation.Text = fields(4).Trim
        If fields.Length > 5 Then
            Settings.FTPInfo_Client = fields(5).Trim
            Settings.Save()
            GrpFTP.Text = ResourceStrings.GetString(29837) & Settings.FTPInfo_Client
        End If
        Return True
    End Function

    ''' <summary>
    ''' The chosen folder is saved as DirMicroSD with the other settings. A folder that exists is no
    ''' longer shown in red.
    ''' </summary>
    Private Sub SelectMicroSDFolder(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCarteSD.Click
        Using dlg As New FolderBrowserDialog
            If Directory.Exists(LabCarteSD.Text) Then
                dlg.SelectedPath = LabCarteSD.Text
            End If
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                LabCarteSD.Text = dlg.SelectedPath
                If Directory.Exists(LabCarteSD.Text) Then LabCarteSD.ResetBackColor()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Imports the Ponsse files of the Renvalia folder now, and shows how many rows were read. The
    ''' import itself tells when the folder or the files are missing.
    ''' </summary>
    Private Sub ImportPonsseFiles(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButPonseeManuel.Click
        Try
            Dim imported As Boolean = ApplicationUpdater.ImportWorkFiles(MainProgressBar, True)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Settings.NORMENIA_Version)
        Finally
            MainProgressBar.Visible = False
        End Try
    End Sub

    Private Sub OpenControlPanel(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOpenContPan.Click
        Try
            Dim prs As Process = Process.Start("control.exe")
        Catch ex As Exception
            If Settings.UseFrench Then
                MsgBox("Erreur lors de l'ouverture de l'application.")
            Else
                MsgBox("Error while opening the application.")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Starts the remote-support tool from its install folder.
    ''' </summary>
    Private Sub OpenRemoteSupport(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButTeam.Click
        Dim fichTeam As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), "TeamViewer", "TeamViewer.exe")
        Try
            Dim prs As Process = Process.Start(fichTeam)
        Catch ex As Exception
            If Settings.UseFrench Then
                MsgBox("Erreur lors de l'ouverture de l'application." & vbCrLf & fichTeam)
            Else
                MsgBox("Error while opening the application." & vbCrLf & fichTeam)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Turns the Windows firewall off for every profile with netsh, started like the other netsh
    ''' commands of the program (hidden, as administrator).
    ''' </summary>
    Private Sub DisableFirewall(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles But_DisableFW.Click
        Try
            Using p As New Process
                p.StartInfo.UseShellExecute = False
                p.StartInfo.Verb = "runas"
                p.StartInfo.CreateNoWindow = True
                p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                p.StartInfo.FileName = "netsh.exe"
                p.StartInfo.Arguments = "advfirewall set allprofiles state off"
                Dim started As Boolean = p.Start()
                p.WaitForExit()
                If p.ExitCode = 0 Then
                    If Settings.UseFrench Then
                        MsgBox("Le pare-feu est désactivé.", MsgBoxStyle.Information, Settings.NORMENIA_Version)
                    Else
                        MsgBox("The firewall is disabled.", MsgBoxStyle.Information, Settings.NORMENIA_Version)
                    End If
                Else
                    If Settings.UseFrench Then
                        MsgBox("Le pare-feu n'a pas pu être désactivé.", MsgBoxStyle.Information, Settings.NORMENIA_Version)
                    Else
                        MsgBox("The firewall could not be disabled.", MsgBoxStyle.Information, Settings.NORMENIA_Version)
                    End If
                End If
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Settings.NORMENIA_Version)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the physical and IPv4 addresses of this machine's Wi-Fi cards.
    ''' </summary>
    Private Sub ShowWifiAddress(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButadresWifi.Click
        Dim addresses As List(Of String) = GetWifiAddresses()
        If addresses.Count = 0 Then
            If Settings.UseFrench Then
                MsgBox("Aucune carte Wi-Fi sur cette tablette.", MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Else
                MsgBox("No Wi-Fi card on this tablet.", MsgBoxStyle.Information, Settings.NORMENIA_Version)
            End If
        Else
            MsgBox(String.Join(vbCrLf, addresses), MsgBoxStyle.Information, Settings.NORMENIA_Version)
        End If
    End Sub

    ''' <summary>
    ''' One line per Wi-Fi card: its name, its physical address as "00-11-22-33-44-55", then its
    ''' IPv4 addresses.
    ''' </summary>
    Private Function GetWifiAddresses() As List(Of String)
        Dim addresses As New List(Of String)
        For Each card As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If card.NetworkInterfaceType = NetworkInterfaceType.Wireless80211 Then
                Dim mac As String = String.Join("-", card.GetPhysicalAddress().GetAddressBytes().Select(Function(b) b.ToString("X2")))
                Dim line As String = card.Name & " : " & mac
                For Each address As UnicastIPAddressInformation In card.GetIPProperties().UnicastAddresses
                    If address.Address.AddressFamily = AddressFamily.InterNetwork Then line &= " - " & address.Address.ToString()
                Next
                addresses.Add(line)
            End If
        Next
        Return addresses
    End Function

    ''' <summary>
    ''' Puts this machine's first IPv4 address in the radio IP address box. With no network
    ''' connected the box is left as it is.
    ''' </summary>
    Private Sub FillIpAddress(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIpAdresses.Click
        Dim addresses As List(Of String) = GetLocalIpAddresses()
        If addresses.Count > 0 Then
            txtRadioIpTransferAddress.Text = addresses(0)
        Else
            If Settings.UseFrench Then
                MsgBox("Aucune adresse IP sur cette tablette.", MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Else
                MsgBox("No IP address on this tablet.", MsgBoxStyle.Information, Settings.NORMENIA_Version)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The IPv4 addresses of the network cards that are up, the loopback card left out.
    ''' </summary>
    Private Function GetLocalIpAddresses() As List(Of String)
        Dim addresses As New List(Of String)
        For Each card As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If card.OperationalStatus = OperationalStatus.Up AndAlso card.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then
                For Each address As UnicastIPAddressInformation In card.GetIPProperties().UnicastAddresses
                    If address.Address.AddressFamily = AddressFamily.InterNetwork Then addresses.Add(address.Address.ToString())
                Next
            End If
        Next
        Return addresses
    End Function

#End Region

End Class
End Namespace
