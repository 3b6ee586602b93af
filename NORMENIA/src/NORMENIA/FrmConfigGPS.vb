' Defines the fields of a Windows Forms dialog split across partial class declarations:
' designer-generated controls declared WithEvents, a private component container, a Boolean change
' flag, a held process reference, and two Win32 imports. The controls cover serial and IP
' transfer, FTP scheduling, database selection and device options. The two imports let the class
' open files through the shell and change how a 32-bit process sees the system directories on
' 64-bit Windows.
Imports System.IO.Ports
Imports NormeNia.ClassIniFile
Imports System.ServiceProcess
Imports System.ComponentModel
Imports System.Data.SQLite

Namespace NormeNia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmConfigGPS
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls WithEvents lets methods attach to their events through Handles clauses,
    ''' and Friend exposes them to other code in the same assembly.
    ''' </summary>
    Friend WithEvents But_DisableFW As System.Windows.Forms.Button
    Friend WithEvents ChkSeePDF As System.Windows.Forms.CheckBox
    Friend WithEvents Lab_Err_Sca As System.Windows.Forms.Label
    Friend WithEvents ButSetTablet As System.Windows.Forms.Button
    Friend WithEvents VlButtonCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txtRadioIpTransferAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtRadioIpTransferPort As System.Windows.Forms.TextBox
    Friend WithEvents chkRadioTransferIP As System.Windows.Forms.CheckBox
    Friend WithEvents SeePortRadButton As System.Windows.Forms.Button
    Friend WithEvents ButPortSca As System.Windows.Forms.Button
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents ChkstatFromHead As System.Windows.Forms.CheckBox
    Friend WithEvents ButSeachDataBase As System.Windows.Forms.Button
    Friend WithEvents LabDbLogMate As System.Windows.Forms.Label
    Friend WithEvents RadWaratha As System.Windows.Forms.RadioButton
    Friend WithEvents RadLogmate As System.Windows.Forms.RadioButton
    Friend WithEvents MainProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents RadUseTransfertIP As System.Windows.Forms.RadioButton
    Friend WithEvents btnGetIpAdresses As System.Windows.Forms.Button
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtIpTransferSleep As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents radUDP As System.Windows.Forms.RadioButton
    Friend WithEvents radTCP As System.Windows.Forms.RadioButton
    Friend WithEvents RadRenvalia As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents ButPonseeManuel As System.Windows.Forms.Button
    Friend WithEvents ButImpFilePWD As System.Windows.Forms.Button
    Friend WithEvents ChkUseVKB As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUseMSD As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LabCarteSD As System.Windows.Forms.Label
    Friend WithEvents ButCarteSD As System.Windows.Forms.Button
    Friend WithEvents chkAjustTime As System.Windows.Forms.CheckBox
    Friend WithEvents But_Find_BT As System.Windows.Forms.Button
    Friend WithEvents RadFTPAuto As System.Windows.Forms.RadioButton
    Friend WithEvents RadFtpManuel As System.Windows.Forms.RadioButton
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents CboFTP_Hrs As System.Windows.Forms.ComboBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents ChkFtpReussi As System.Windows.Forms.CheckBox
    Friend WithEvents ButTeam As System.Windows.Forms.Button
    Friend WithEvents ChkUsePanier As System.Windows.Forms.CheckBox
    Friend WithEvents ButSettingVolume As System.Windows.Forms.Button
    Friend WithEvents btnMachineList As System.Windows.Forms.Button
    Friend WithEvents chkUseMachineList As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' A Dim at class level is private, and this Boolean starts as False until code sets it.
    ''' </summary>
    Dim _isDirty As Boolean
    ''' <summary>
    ''' Private compile-time constant, so its value is fixed into the code that uses it.
    ''' </summary>
    Private Const _defaultFlag As Long = 1

    ''' <summary>
    ''' Holds a Process reference, which stays Nothing until a process is assigned.
    ''' </summary>
    Private _launchedProcess As Process

    ''' <summary>
    ''' The Alias binds to the ANSI entry point of ShellExecute, so the String arguments are
    ''' marshaled as ANSI text, and nShowCmd picks how any resulting window is shown.
    ''' </summary>
    Private Declare Function ShellExecuteA Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, _
     ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Long

    ''' <summary>
    ''' With no access modifier, this Declare is Public. For a 32-bit process on 64-bit Windows it
    ''' turns off file system redirection on the calling thread, so System32 paths reach the native
    ''' directory. The prior state comes back through the ByRef oldvalue, which
    ''' Wow64RevertWow64FsRedirection needs to restore redirection.
    ''' </summary>
    Declare Function Wow64DisableWow64FsRedirection Lib "kernel32" (ByRef oldvalue As Long) As Boolean

End Class
End Namespace
