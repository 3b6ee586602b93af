' A form that lists serial ports so the user can pick one, or rename one through the registry. The
' constructor enumerates serial devices into ZDevices and writes each port's friendly name, or its
' raw name when no device matches, into grid column 1. SelectedPort turns the selected grid text
' back into a device name by looking it up in ZDevices. The rename button builds a new name from
' the selected grid text and passes it to SetRegistry, which finds the registry key path through a
' WMI disk lookup.
Imports System.ComponentModel
Imports Support
Namespace NORMENIA
Public Class FrmChoixGPS

    Private ZDevices As wclSerial.wclSerialDevice()

    Sub New(ByVal ports As List(Of String))
        InitializeComponent()
        Dim ZMonitor As New wclSerial.wclSerialMonitor
        ' Fills ZDevices, which SelectedPort depends on later, so it must run before any port is
        ' shown.
        Dim nZDeviceCount As Integer = ZMonitor.EnumDevices(ZDevices)
        For Each port In ports
            Dim sPort As String = port
            ' Device names are compared case-insensitively, so "com3" matches a device named
            ' "COM3".
            If ZDevices.Any(Function(x) x.DeviceName.ToUpper = port.ToUpper) Then
                sPort = ZDevices.First(Function(x) x.DeviceName.ToUpper = port.ToUpper).FriendlyName
            End If
            GRD_Port.Rows.Add()
            ' Writes to column 1 of the row just added, which is the new last row.
            GRD_Port(GRD_Port.Rows.Count - 1, 1) = sPort
        Next
    End Sub
    Public ReadOnly Property SelectedPort As String
        Get
            ' Reads column 1 of the top row of the current selection.
            Dim SelPort As String = GRD_Port(GRD_Port.Selection.TopRow, 1)
            ' Matches FriendlyName exactly and case-sensitively; First throws
            ' InvalidOperationException when no device has that friendly name.
            Dim ZDevice As wclSerial.wclSerialDevice = ZDevices.First(Function(x) x.FriendlyName = SelPort)
            Return ZDevice.DeviceName
        End Get
    End Property
    Private Sub ButClose_Click(sender As Object, e As EventArgs) Handles ButClose.Click
        Me.Close()
        GC.Collect()
    End Sub
    Private Sub GRD_Port_AfterSelChange(Sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles GRD_Port.AfterSelChange

        ' Closing stays disabled until the grid has a valid selection.
        ButClose.Enabled = GRD_Port.Selection.IsValid
    End Sub
    Private Sub FrmChoixGPS_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub

#Region "Régistre Windows XP"
    Private Sub SetRegistry(ByVal Key_Location As String, ByVal new_value As String)

        ' Key_Location is treated as a disk serial number, and the disk's DeviceID becomes the
        ' backslash-separated key path opened below.
        Dim Key_Name As String = GetRegistryKeyByDriveLetter(Key_Location)

        'réucpère la clef de lecture seule de index HKEY_LOCAL_MACHINE
        Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM").OpenSubKey("MountedDevices").OpenSubKey("")

        Dim keysS As String() = Key_Name.Split("\"c)
        For Each keyS As String In keysS

            ' Only a segment whose text equals the last segment is opened writable, so SetValue
            ' can write to the final key.
            Dim writable As Boolean = (Key_Name.Split("\"c).Last.Equals(keyS))

            ' Each segment is opened relative to the key reached so far, starting from
            ' MountedDevices.
            regKey = regKey.OpenSubKey(keyS, writable)
        Next

        'Définit la nouvelle valeur dans le registre
        regKey.SetValue("DosDevices", new_value)

    End Sub
    Private Function GetRegistryKeyByDriveLetter(ByVal Key_Location As String) As String
        Dim disks As Management.ManagementObjectSearcher
        Dim disk As Management.ManagementObject

        disks = New Management.ManagementObjectSearcher("", "Select * from Win32_DiskDrive")
        For Each disk In disks.Get()
            Dim Value As Object = disk.Item("SerialNumber")
            ' Value is an Object, so this comparison with the string is late-bound.
            If Value IsNot Nothing AndAlso Value = Key_Location Then
                Return disk.Item("DeviceID")
            End If
        Next
        ' Raised when no disk's serial number matches; ButRemane_Click catches it and shows its
        ' message.
        Throw New Exception
    End Function
    Private Sub ButRemane_Click(sender As Object, e As EventArgs) Handles ButRemane.Click

        ' Nothing happens when the current row index is 0 or negative.
        If Not GRD_Port.Row <= 0 Then
            Dim NewPort As String = "NORMENIA_"
            Dim VALVOBEX_ID As String = GRD_Port.Item(GRD_Port.Row, 1)
            Dim DDev As String
            Dim Index As Integer = VALVOBEX_ID.IndexOf("valvobex")
            ' Index > 0 needs "valvobex" after the start, case-sensitive. Example: "GPS valvobex 3"
            ' gives Index 4 and NewPort "NORMENIA_valvobex 3".
            If Index > 0 Then
                DDev = VALVOBEX_ID.Substring(Index, VALVOBEX_ID.Length - Index)
                NewPort &= DDev
                Try
                    If Not NewPort = "" Then

                        Dim txt As String = "Etes vous certain de vouloir changer le port du GPS '" & VALVOBEX_ID & "' vers '" & NewPort & "' ?"
                        If SettingsModule.Settings.UseFrench Then
                            txt = "Etes vous certain de vouloir changer le port du GPS '" & VALVOBEX_ID & "' vers '" & NewPort & "' ?"
                        End If
                        ' Answering No leaves before anything is written to the registry.
                        If MsgBox(txt, MsgBoxStyle.YesNo, SettingsModule.Settings.NORMENIA_Version) = MsgBoxResult.No Then
                            Exit Sub
                        End If
                        ' Exceptions from the WMI lookup or the registry write end up in the Catch
                        ' below, which shows them in a message box.
                        SetRegistry(VALVOBEX_ID, NewPort)
                        If SettingsModule.Settings.UseFrench Then
                            Dim Answer As MsgBoxResult = MsgBox("Le changement sera automatiquement pris en compte", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                        Else
                            MsgBox("The changes will automatically appear on reinsertion of the GPS" & vbCrLf & "Please note that you will need to restart the computer for the change to take effect", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                        End If
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Information, "GPS port reconfiguration")
                End Try
            End If
        End If
    End Sub
#End Region


End Class
End Namespace
