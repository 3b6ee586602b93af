' Lists the machine's serial ports from WMI in a grid and lets the user relabel one by writing a
' new FriendlyName into its Plug and Play registry entry. On load a highlight style is registered,
' then the grid is filled. The rename button takes the DeviceID from the selected row, looks up
' that port's PNPDeviceID through WMI, walks the matching path under the Enum key and writes the
' value there. Another button opens Device Manager with elevation, and prompts follow the
' UseFrench setting.
Imports Microsoft.Win32
Imports C1.Win.C1FlexGrid
Imports Microsoft.Win32.Registry
Imports System.Management
Imports System.ServiceProcess
Imports ZylGpsReceiver
Imports ZylGpsReceiver.NMEA
Imports System.Data.SQLite
Imports System.IO
Imports System.Drawing.Drawing2D
Imports C1.C1Zip
Namespace NORMENIA
Public Class FrmListePort

    ''' <summary>
    ''' Each WMI port whose DeviceID contains "COM" in any case gets a new row with the ID in column
    ''' 1. Rows are appended below row 0, and the selection is reset to row 0 afterward. A WMI
    ''' failure is shown to the user and yields False.
    ''' </summary>
    Private Function ListePort() As Boolean
        Try
            Dim search As New System.Management.ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_SerialPort")
            Dim info As System.Management.ManagementObject
            Dim Port As String
            For Each info In search.Get()
                If Not info("DeviceID") Is Nothing Then
                    If info("DeviceID").ToString.ToUpper.Contains("COM") Then
                        GRD_Port.Rows.Add()
                        Port = info("DeviceID")
                        GRD_Port(GRD_Port.Rows.Count - 1, 1) = Port
                        ' The ID is lowercased first, so this test ignores case; the style must
                        ' already exist, which the Load handler ensures.
                        If Port.ToLower.Contains("logos") Then
                            GRD_Port.SetCellStyle(GRD_Port.Rows.Count - 1, 1, "Styleredbold")
                        End If
                    End If
                End If
            Next
            GRD_Port.Row = 0
            GRD_Port.Col = 0
            Return True
        Catch err As ManagementException
            MsgBox(err.Message, MsgBoxStyle.Information, "Windows")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The port name is first resolved to its PNPDeviceID. The Enum key is then opened one path
    ''' segment at a time, read-only except for the segment equal to the final one, which is opened
    ''' writable so FriendlyName can be set.
    ''' </summary>
    Private Sub SetMwCOM(ByVal KeyPath As String, ByVal Readkey As String)
        ' Let's define a variable first 

        Dim ThePath As String = GetDeviceParameterRegistryRoot(KeyPath)

        Dim RegKey2 = My.Computer.Registry.LocalMachine.OpenSubKey(
                                                             "System\CurrentControlSet\Enum")

        Dim pathpart() As String = ThePath.Split("\"c)
        For Each abc As String In pathpart
            Dim ParentKey = RegKey2
            ' Each parent key is closed right after its child is opened, so only the current key
            ' stays open. If a segment is absent, OpenSubKey returns Nothing and the next step
            ' raises an exception, which reaches the caller's handler.
            RegKey2 = RegKey2.OpenSubKey(abc, _
                              ThePath.Split(New Char() {"\"c}).Last.Equals(abc))
            ParentKey.Close()
        Next
        Try
            ' Writing under HKEY_LOCAL_MACHINE needs administrator rights; without them the
            ' writable open or this call throws.
            RegKey2.SetValue("FriendlyName", Readkey)
        Finally
            RegKey2.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Scans the WMI serial ports for one whose DeviceID equals the given name and returns its
    ''' PNPDeviceID, a path relative to the Enum key. With no match it throws a bare Exception.
    ''' </summary>
    Private Function GetDeviceParameterRegistryRoot(ByVal deviceNumber As String) As String
        ' NOTE: this requires the reference to System.Management.dll


        ' We use WMI to query for devices  
        Dim currentSearcher As New System.Management.ManagementObjectSearcher( _
                "root\CIMV2", _
                "SELECT * FROM Win32_SerialPort")

        ' loop through all of the devices  
        For Each currentObj As System.Management.ManagementObject In currentSearcher.Get

            Dim deviceIDObj As Object = currentObj("DeviceID")

            ' if there's a match   
            If Not (deviceIDObj Is Nothing) AndAlso deviceIDObj = deviceNumber Then

                ' return the data      

                Return currentObj("PNPDeviceID")

            End If

        Next

        ' device was not found    
        Throw New Exception
    End Function

    Private Sub ListeMW_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The style is created before ListePort runs because that method applies it by name.
        Dim MyStyle As C1.Win.C1FlexGrid.CellStyle = GRD_Port.Styles.Add("Styleredbold")
        MyStyle.BackColor = Color.Orange

        ListePort()
    End Sub

    Private Sub ButClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButClose.Click
        Me.Close()
        GC.Collect()
    End Sub

    Private Sub ButFM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButFM.Click
        Dim directoryPath As String = "C:\Windows\System32\devmgmt.msc"
        If File.Exists(directoryPath) Then
            Dim msg As String = "Voulez vous lancez le gestionnaire de périphérique ?"
            If My.Settings.UseFrench = False Then
                msg = "Do you like to start Device Manager ?"
            End If
            Dim rep As MsgBoxResult = MsgBox(msg, MsgBoxStyle.YesNo, "Device Manager ?")
            If rep = MsgBoxResult.No Then Exit Sub

            Dim proc As New System.Diagnostics.Process()
            proc.StartInfo.UseShellExecute = True
            proc.StartInfo.CreateNoWindow = True
            ' The runas verb with shell execute asks Windows for elevation; declining the prompt
            ' raises a Win32Exception, caught below.
            proc.StartInfo.Verb = "runas"
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            proc.StartInfo.FileName = directoryPath
            Try
                proc.Start()
            Catch ex As System.ComponentModel.Win32Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "Windows")
            End Try
        Else
            If My.Settings.UseFrench Then
                Dim rep As MsgBoxResult = MsgBox("Vous devriez avoir le " + directoryPath + " sur votre système", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
            Else
                Dim rep As MsgBoxResult = MsgBox("You should have the " + directoryPath + " file on your system", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
            End If
        End If
    End Sub

    Private Sub ButRemane_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButRemane.Click
        ' Row 0 never receives a port from ListePort, so only rows below it can be renamed.
        If GRD_Port.Row > 0 Then
            Dim tmp As String = "Change the Port name "
            Dim Name As String = GRD_Port(GRD_Port.Row, 1)
            Dim Str As String
            ' Only names containing "COM" are renamed. For example, "COM4" gives idx 0 and the new
            ' name "Change the Port name (COM4)".
            Dim idx As Integer = Name.ToUpper.IndexOf("COM")
            If idx >= 0 Then
                Str = "(" + Name.Substring(idx, Name.Length - idx) + ")"
                tmp += Str

                ' Errors from the WMI lookup and from the registry writes land in this handler and
                ' are shown to the user.
                Try
                    If tmp <> "" Then
                        Dim msg As String = "Voulez vous remplacer le " + Name + " par le " + tmp + " ?"
                        If My.Settings.UseFrench = False Then
                            msg = "Do you like to change the " + Name + " by " + tmp + " ?"
                        End If
                        Dim rep As MsgBoxResult = MsgBox(msg, MsgBoxStyle.YesNo, My.Settings.NORMENIA_Version)
                        If rep = MsgBoxResult.No Then Exit Sub

                        SetMwCOM(Name, tmp)
                        If My.Settings.UseFrench Then
                            Dim rep1 As MsgBoxResult = MsgBox("Redémarrzer votre PC pour  pris en compte le changement", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                        Else
                            Dim rep1 As MsgBoxResult = MsgBox("Do Reset your Computeur", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                        End If
                    End If
                Catch ex As Exception
                    Dim rep As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, "Windows")
                End Try
            End If
        End If
    End Sub
End Class
End Namespace
