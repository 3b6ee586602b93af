' Declares the controls and state fields of a Windows Forms window built around an ArcGIS Mobile
' map and its mobile cache, with toolstrip buttons, drop-down menu items, zoom and camera buttons,
' timers, labels, a camera selector and a track bar. Each control field is WithEvents, so any
' method with a Handles clause on that field is attached when the field is assigned and detached
' when it is replaced. The private fields below hold per-form state such as counters, a rotation
' value and raster layers. As instance fields, they start at 0, False or Nothing and last as long
' as the form.
Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Friend rather than Private, so other code in the same assembly can reach the map directly.
    ''' Assigning a different Map to this field moves every Handles-bound handler onto the new
    ''' instance.
    ''' </summary>
    Friend WithEvents Map1 As ESRI.ArcGIS.Mobile.WinForms.Map
    Friend WithEvents ButPlay As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ButPan As System.Windows.Forms.ToolStripButton
    Friend WithEvents But_Mesure As System.Windows.Forms.ToolStripButton
    Friend WithEvents But_Area As System.Windows.Forms.ToolStripButton
    Friend WithEvents SpCont As System.Windows.Forms.SplitContainer
    Friend WithEvents CameraSelector As System.Windows.Forms.ComboBox
    Friend WithEvents MobileCache1 As ESRI.ArcGIS.Mobile.FeatureCaching.MobileCache
    Friend WithEvents btnSingleZoomOut As System.Windows.Forms.Button
    Friend WithEvents btnSingleZoomIn As System.Windows.Forms.Button
    Friend WithEvents btnCenterOnGPS As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnCaptureWaypoint As System.Windows.Forms.ToolStripButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents But_Open As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents btnExportDataMnu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnImportDataMnu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuQuit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuAction As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents MnuRotation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuZoomAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnConfigGPS2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CboZoom As System.Windows.Forms.ToolStripComboBox
    ''' <summary>
    ''' Four Windows Forms timers are declared: Timer1, timerGPS, timerDebugCourse and TimerDoubPas.
    ''' Their Tick events run on the UI thread, so handlers can update controls directly, but a slow
    ''' handler freezes the window.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents timerGPS As System.Windows.Forms.Timer
    Friend WithEvents btnDeleteWaypoint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButBrigthness As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnFrequence As System.Windows.Forms.ToolStripButton
    Friend WithEvents timerDebugCourse As System.Windows.Forms.Timer
    Friend WithEvents ButInfOpe_TR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButPanCamOut As System.Windows.Forms.Button
    Friend WithEvents PanCamInButton As System.Windows.Forms.Button
    Friend WithEvents ButcloseCam As System.Windows.Forms.Button
    Friend WithEvents MnuDeleteTrack As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabTravaux As System.Windows.Forms.Label
    Friend WithEvents ButDoublepass As System.Windows.Forms.Button
    Friend WithEvents TimerDoubPas As System.Windows.Forms.Timer
    Friend WithEvents MnuSendFTP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkIdentify As System.Windows.Forms.CheckBox
    Friend WithEvents MenuAddImages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButStatScarif As System.Windows.Forms.Button
    Friend WithEvents ButPDF As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblScarificateurDataReceived As System.Windows.Forms.Label
    Friend WithEvents ButVl As System.Windows.Forms.Button
    Friend WithEvents MnuRecupTrack As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButPower As System.Windows.Forms.Button
    Friend WithEvents MneResetSetting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButAdhoc As System.Windows.Forms.Button
    Friend WithEvents chkImg As System.Windows.Forms.CheckBox
    Friend WithEvents TrB As System.Windows.Forms.TrackBar
    Friend WithEvents ButSendImgBack As System.Windows.Forms.Button
    Friend WithEvents ButCreatePolylineConfirmPoint As System.Windows.Forms.Button
    Friend WithEvents ButCreatePolylineEndCapture As System.Windows.Forms.Button
    Friend WithEvents ButTerminerMesure As System.Windows.Forms.Button
    Friend WithEvents lblMesureGPS As System.Windows.Forms.Label
    Friend WithEvents btnTransferCloud As System.Windows.Forms.ToolStripButton
    Friend WithEvents MiseÀJourDeLaCarteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents But_Transfert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnureceiveWifi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Mnu_Transfert_USB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblTransferCompleted As System.Windows.Forms.Label

#Region "Declaration Variables"

    ''' <summary>
    ''' These constants name the two integer mode values, so comparisons can use a name instead of
    ''' the bare literals 0 and 1.
    ''' </summary>
    Private Const ModeZero As Integer = 0
    Private Const ModeOne As Integer = 1
    ''' <summary>
    ''' Both counters start at 0 with the form and are plain Integers. With Visual Basic's default
    ''' overflow checking, incrementing past Integer.MaxValue throws an OverflowException instead of
    ''' wrapping.
    ''' </summary>
    Private _archCycleCounter As Integer
    Private _cleanupCounter As Integer

    Private _gpsCapture As MobileGpsPointCapture

    ''' <summary>
    ''' These are compile-time string constants, so changing one changes the value at every place
    ''' that uses it.
    ''' </summary>
    Private Const TracklogName As String = "Tracklog"
    Private Const WaypointName As String = "Waypoint"
    Private Const LineName As String = "Line"
    Private Const TransfertTrackName As String = "Transfert_Track"

    ''' <summary>
    ''' This is the AForge list of DirectShow video input devices. Each entry carries a Name and a
    ''' MonikerString, and a DirectShow video source uses the moniker to open that device. The field
    ''' stays Nothing until a collection is assigned.
    ''' </summary>
    Private _videoDevices As AForge.Video.DirectShow.FilterInfoCollection
    Private _basePath As String
    Private _rotationState As Integer
    Private _operationName As String
    Private _doublePassActive As Boolean

    ''' <summary>
    ''' The map keeps two separate raster references, a general RasterLayer and an ArcGIS tile cache
    ''' layer. The _imageOnTop flag that follows starts as False.
    ''' </summary>
    Private _rasterLayer As RasterLayer
    Private _tileCacheLayer As ESRI.ArcGIS.Mobile.DataProducts.RasterData.TileCacheMapLayer
    Private _imageOnTop As Boolean

    Private _badgeValue As Integer

#End Region
    ''' <summary>
    ''' The declaration gives no Ansi, Unicode or Auto modifier, so strings are marshalled as ANSI
    ''' and the runtime binds to the FindWindowA entry point. The function returns 0 when no
    ''' top-level window matches both the class name and the title.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32.dll" Alias "FindWindow" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    ''' <summary>
    ''' nCmdShow takes the standard Win32 show values, for example 0 to hide and 5 to show. The
    ''' return value tells whether the window was visible before the call, not whether the call
    ''' succeeded.
    ''' </summary>
    Private Declare Function ShowWindow Lib "user32.dll" Alias "ShowWindow" (ByVal hWnd As Integer, ByVal nCmdShow As Integer) As Integer
End Class
End Namespace
