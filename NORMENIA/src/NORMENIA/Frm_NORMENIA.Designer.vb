Option Strict Off
Option Explicit On

Namespace NORMENIA
Partial Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_NORMENIA))
        Me.SpCont = New System.Windows.Forms.SplitContainer
        Me.lblTransferCompleted = New System.Windows.Forms.Label
        Me.ButTerminerMesure = New System.Windows.Forms.Button
        Me.lblMesureGPS = New System.Windows.Forms.Label
        Me.ButCreatePolylineEndCapture = New System.Windows.Forms.Button
        Me.ButCreatePolylineConfirmPoint = New System.Windows.Forms.Button
        Me.ButSendImgBack = New System.Windows.Forms.Button
        Me.TrB = New System.Windows.Forms.TrackBar
        Me.chkImg = New System.Windows.Forms.CheckBox
        Me.ButAdhoc = New System.Windows.Forms.Button
        Me.ButPower = New System.Windows.Forms.Button
        Me.ButVl = New System.Windows.Forms.Button
        Me.ButSuivieVol = New System.Windows.Forms.Button
        Me.lblScarificateurDataReceived = New System.Windows.Forms.Label
        Me.ButStatScarif = New System.Windows.Forms.Button
        Me.chkIdentify = New System.Windows.Forms.CheckBox
        Me.ButDoublepass = New System.Windows.Forms.Button
        Me.Grdtravaux = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.LabTravEncours = New System.Windows.Forms.Label
        Me.ButOper = New System.Windows.Forms.Button
        Me.LblWifiError = New System.Windows.Forms.Label
        Me.LabIInfoRecord = New System.Windows.Forms.Label
        Me.lblAucunSignal = New System.Windows.Forms.Label
        Me.LabRotation = New System.Windows.Forms.Label
        Me.ButRotaR = New System.Windows.Forms.Button
        Me.ButRotaL = New System.Windows.Forms.Button
        Me.ButGPSPosi = New System.Windows.Forms.Button
        Me.LoadProgress = New System.Windows.Forms.ProgressBar
        Me.lblInclusion = New System.Windows.Forms.Label
        Me.lblValueProximite = New System.Windows.Forms.Label
        Me.UscSatView1 = New NORMENIA.uscSatView
        Me.LabOpeName = New System.Windows.Forms.Label
        Me.Remark = New System.Windows.Forms.Label
        Me.ChkGoto = New System.Windows.Forms.CheckBox
        Me.CreateWaypointsCheckBox = New System.Windows.Forms.CheckBox
        Me.ButCam = New System.Windows.Forms.Button
        Me.ButAddVoyage = New System.Windows.Forms.Button
        Me.LabTravaux = New System.Windows.Forms.Label
        Me.btnCenterOnGPS = New System.Windows.Forms.Button
        Me.btnSingleZoomOut = New System.Windows.Forms.Button
        Me.btnSingleZoomIn = New System.Windows.Forms.Button
        Me.Map1 = New ESRI.ArcGIS.Mobile.WinForms.Map
        Me.ButTakePhoto = New System.Windows.Forms.Button
        Me.ButcloseCam = New System.Windows.Forms.Button
        Me.ButPanCamOut = New System.Windows.Forms.Button
        Me.PanCamInButton = New System.Windows.Forms.Button
        Me.CameraSelector = New System.Windows.Forms.ComboBox
        Me.VideoPlay = New AForge.Controls.VideoSourcePlayer
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.But_Open = New System.Windows.Forms.ToolStripDropDownButton
        Me.MenuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuAddImages = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuNew = New System.Windows.Forms.ToolStripMenuItem
        Me.MiseÀJourDeLaCarteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.btnImportDataMnu = New System.Windows.Forms.ToolStripMenuItem
        Me.btnExportDataMnu = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuRecupTrack = New System.Windows.Forms.ToolStripMenuItem
        Me.CopieDeDonnéesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuSendFTP = New System.Windows.Forms.ToolStripMenuItem
        Me.MneResetSetting = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuQuit = New System.Windows.Forms.ToolStripMenuItem
        Me.ButPlay = New System.Windows.Forms.ToolStripButton
        Me.MnuTypMachine = New System.Windows.Forms.ToolStripDropDownButton
        Me.butAbatteuse = New System.Windows.Forms.ToolStripMenuItem
        Me.ButTransporteur = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuSweep = New System.Windows.Forms.ToolStripMenuItem
        Me.btnFrequence = New System.Windows.Forms.ToolStripButton
        Me.ButStop = New System.Windows.Forms.ToolStripButton
        Me.ButCaptGeom = New System.Windows.Forms.ToolStripDropDownButton
        Me.ButHandTrace = New System.Windows.Forms.ToolStripDropDownButton
        Me.ButPan = New System.Windows.Forms.ToolStripButton
        Me.But_Mesure = New System.Windows.Forms.ToolStripButton
        Me.But_Area = New System.Windows.Forms.ToolStripButton
        Me.btnCaptureWaypoint = New System.Windows.Forms.ToolStripButton
        Me.ButAddLineAbat = New System.Windows.Forms.ToolStripButton
        Me.btnDeleteWaypoint = New System.Windows.Forms.ToolStripButton
        Me.ButOptionBuffer = New System.Windows.Forms.ToolStripButton
        Me.MnuAction = New System.Windows.Forms.ToolStripDropDownButton
        Me.GestionDesAlertesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.But_Transfert = New System.Windows.Forms.ToolStripMenuItem
        Me.MnureceiveWifi = New System.Windows.Forms.ToolStripMenuItem
        Me.Mnu_Transfert_USB = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuRotation = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuZoomAll = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuDeleteTrack = New System.Windows.Forms.ToolStripMenuItem
        Me.ButInfOpe_TR = New System.Windows.Forms.ToolStripMenuItem
        Me.btnConfigGPS2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ButAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.ButPDF = New System.Windows.Forms.ToolStripButton
        Me.ButTReceiveWifi = New System.Windows.Forms.ToolStripButton
        Me.ButSendRadio = New System.Windows.Forms.ToolStripButton
        Me.btnTransferCloud = New System.Windows.Forms.ToolStripButton
        Me.Buttest = New System.Windows.Forms.ToolStripButton
        Me.ButBrigthness = New System.Windows.Forms.ToolStripButton
        Me.CboZoom = New System.Windows.Forms.ToolStripComboBox
        Me.butUserCfg = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.MobileCache1 = New ESRI.ArcGIS.Mobile.FeatureCaching.MobileCache(Me._components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me._components)
        Me.Button1 = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me._components)
        Me.timerGPS = New System.Windows.Forms.Timer(Me._components)
        Me.timerDebugCourse = New System.Windows.Forms.Timer(Me._components)
        Me.TimerautoSave = New System.Windows.Forms.Timer(Me._components)
        Me.TimerRotation = New System.Windows.Forms.Timer(Me._components)
        Me.TimerBlink = New System.Windows.Forms.Timer(Me._components)
        Me.TimerSweep = New System.Windows.Forms.Timer(Me._components)
        Me.TimerTravaux = New System.Windows.Forms.Timer(Me._components)
        Me.TimerDoubPas = New System.Windows.Forms.Timer(Me._components)
        Me.SpCont.Panel1.SuspendLayout()
        Me.SpCont.Panel2.SuspendLayout()
        Me.SpCont.SuspendLayout()
        CType(Me.TrB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Grdtravaux, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SpCont
        '
        Me.SpCont.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SpCont, "SpCont")
        Me.SpCont.Name = "SpCont"
        '
        'SpCont.Panel1
        '
        Me.SpCont.Panel1.Controls.Add(Me.lblTransferCompleted)
        Me.SpCont.Panel1.Controls.Add(Me.ButTerminerMesure)
        Me.SpCont.Panel1.Controls.Add(Me.lblMesureGPS)
        Me.SpCont.Panel1.Controls.Add(Me.ButCreatePolylineEndCapture)
        Me.SpCont.Panel1.Controls.Add(Me.ButCreatePolylineConfirmPoint)
        Me.SpCont.Panel1.Controls.Add(Me.ButSendImgBack)
        Me.SpCont.Panel1.Controls.Add(Me.TrB)
        Me.SpCont.Panel1.Controls.Add(Me.chkImg)
        Me.SpCont.Panel1.Controls.Add(Me.ButAdhoc)
        Me.SpCont.Panel1.Controls.Add(Me.ButPower)
        Me.SpCont.Panel1.Controls.Add(Me.ButVl)
        Me.SpCont.Panel1.Controls.Add(Me.ButSuivieVol)
        Me.SpCont.Panel1.Controls.Add(Me.lblScarificateurDataReceived)
        Me.SpCont.Panel1.Controls.Add(Me.ButStatScarif)
        Me.SpCont.Panel1.Controls.Add(Me.chkIdentify)
        Me.SpCont.Panel1.Controls.Add(Me.ButDoublepass)
        Me.SpCont.Panel1.Controls.Add(Me.Grdtravaux)
        Me.SpCont.Panel1.Controls.Add(Me.LabTravEncours)
        Me.SpCont.Panel1.Controls.Add(Me.ButOper)
        Me.SpCont.Panel1.Controls.Add(Me.LblWifiError)
        Me.SpCont.Panel1.Controls.Add(Me.LabIInfoRecord)
        Me.SpCont.Panel1.Controls.Add(Me.lblAucunSignal)
        Me.SpCont.Panel1.Controls.Add(Me.LabRotation)
        Me.SpCont.Panel1.Controls.Add(Me.ButRotaR)
        Me.SpCont.Panel1.Controls.Add(Me.ButRotaL)
        Me.SpCont.Panel1.Controls.Add(Me.ButGPSPosi)
        Me.SpCont.Panel1.Controls.Add(Me.LoadProgress)
        Me.SpCont.Panel1.Controls.Add(Me.lblInclusion)
        Me.SpCont.Panel1.Controls.Add(Me.lblValueProximite)
        Me.SpCont.Panel1.Controls.Add(Me.UscSatView1)
        Me.SpCont.Panel1.Controls.Add(Me.LabOpeName)
        Me.SpCont.Panel1.Controls.Add(Me.Remark)
        Me.SpCont.Panel1.Controls.Add(Me.ChkGoto)
        Me.SpCont.Panel1.Controls.Add(Me.CreateWaypointsCheckBox)
        Me.SpCont.Panel1.Controls.Add(Me.ButCam)
        Me.SpCont.Panel1.Controls.Add(Me.ButAddVoyage)
        Me.SpCont.Panel1.Controls.Add(Me.LabTravaux)
        Me.SpCont.Panel1.Controls.Add(Me.btnCenterOnGPS)
        Me.SpCont.Panel1.Controls.Add(Me.btnSingleZoomOut)
        Me.SpCont.Panel1.Controls.Add(Me.btnSingleZoomIn)
        Me.SpCont.Panel1.Controls.Add(Me.Map1)
        '
        'SpCont.Panel2
        '
        Me.SpCont.Panel2.Controls.Add(Me.ButTakePhoto)
        Me.SpCont.Panel2.Controls.Add(Me.ButcloseCam)
        Me.SpCont.Panel2.Controls.Add(Me.ButPanCamOut)
        Me.SpCont.Panel2.Controls.Add(Me.PanCamInButton)
        Me.SpCont.Panel2.Controls.Add(Me.CameraSelector)
        Me.SpCont.Panel2.Controls.Add(Me.VideoPlay)
        '
        'lblTransferCompleted
        '
        resources.ApplyResources(Me.lblTransferCompleted, "lblTransferCompleted")
        Me.lblTransferCompleted.BackColor = System.Drawing.Color.Transparent
        Me.lblTransferCompleted.ForeColor = System.Drawing.Color.Red
        Me.lblTransferCompleted.Name = "lblTransferCompleted"
        '
        'ButTerminerMesure
        '
        resources.ApplyResources(Me.ButTerminerMesure, "ButTerminerMesure")
        Me.ButTerminerMesure.Name = "ButTerminerMesure"
        Me.ButTerminerMesure.UseVisualStyleBackColor = True
        '
        'lblMesureGPS
        '
        resources.ApplyResources(Me.lblMesureGPS, "lblMesureGPS")
        Me.lblMesureGPS.ForeColor = System.Drawing.Color.Red
        Me.lblMesureGPS.Name = "lblMesureGPS"
        '
        'ButCreatePolylineEndCapture
        '
        resources.ApplyResources(Me.ButCreatePolylineEndCapture, "ButCreatePolylineEndCapture")
        Me.ButCreatePolylineEndCapture.Name = "ButCreatePolylineEndCapture"
        Me.ButCreatePolylineEndCapture.UseVisualStyleBackColor = True
        '
        'ButCreatePolylineConfirmPoint
        '
        resources.ApplyResources(Me.ButCreatePolylineConfirmPoint, "ButCreatePolylineConfirmPoint")
        Me.ButCreatePolylineConfirmPoint.Name = "ButCreatePolylineConfirmPoint"
        Me.ButCreatePolylineConfirmPoint.UseVisualStyleBackColor = True
        '
        'ButSendImgBack
        '
        resources.ApplyResources(Me.ButSendImgBack, "ButSendImgBack")
        Me.ButSendImgBack.Image = Global.Support.Resources2.Uniform1
        Me.ButSendImgBack.Name = "ButSendImgBack"
        Me.ToolTip1.SetToolTip(Me.ButSendImgBack, resources.GetString("ButSendImgBack.ToolTip"))
        Me.ButSendImgBack.UseVisualStyleBackColor = True
        '
        'TrB
        '
        resources.ApplyResources(Me.TrB, "TrB")
        Me.TrB.BackColor = System.Drawing.Color.White
        Me.TrB.LargeChange = 1
        Me.TrB.Name = "TrB"
        Me.TrB.Value = 5
        '
        'chkImg
        '
        resources.ApplyResources(Me.chkImg, "chkImg")
        Me.chkImg.BackColor = System.Drawing.Color.Transparent
        Me.chkImg.ForeColor = System.Drawing.Color.Red
        Me.chkImg.Name = "chkImg"
        Me.chkImg.UseVisualStyleBackColor = False
        '
        'ButAdhoc
        '
        resources.ApplyResources(Me.ButAdhoc, "ButAdhoc")
        Me.ButAdhoc.ForeColor = System.Drawing.Color.Red
        Me.ButAdhoc.Image = Global.Support.Resources2.ReceiveWifi
        Me.ButAdhoc.Name = "ButAdhoc"
        Me.ButAdhoc.UseVisualStyleBackColor = True
        '
        'ButPower
        '
        resources.ApplyResources(Me.ButPower, "ButPower")
        Me.ButPower.ForeColor = System.Drawing.Color.Red
        Me.ButPower.Image = Global.Support.Resources2.battery3
        Me.ButPower.Name = "ButPower"
        Me.ButPower.UseVisualStyleBackColor = True
        '
        'ButVl
        '
        resources.ApplyResources(Me.ButVl, "ButVl")
        Me.ButVl.Name = "ButVl"
        Me.ToolTip1.SetToolTip(Me.ButVl, resources.GetString("ButVl.ToolTip"))
        Me.ButVl.UseVisualStyleBackColor = True
        '
        'ButSuivieVol
        '
        resources.ApplyResources(Me.ButSuivieVol, "ButSuivieVol")
        Me.ButSuivieVol.Image = Global.Support.Resources2.if_tree_345345
        Me.ButSuivieVol.Name = "ButSuivieVol"
        Me.ToolTip1.SetToolTip(Me.ButSuivieVol, resources.GetString("ButSuivieVol.ToolTip"))
        Me.ButSuivieVol.UseVisualStyleBackColor = True
        '
        'lblScarificateurDataReceived
        '
        resources.ApplyResources(Me.lblScarificateurDataReceived, "lblScarificateurDataReceived")
        Me.lblScarificateurDataReceived.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblScarificateurDataReceived.ForeColor = System.Drawing.Color.Red
        Me.lblScarificateurDataReceived.Name = "lblScarificateurDataReceived"
        '
        'ButStatScarif
        '
        resources.ApplyResources(Me.ButStatScarif, "ButStatScarif")
        Me.ButStatScarif.Image = Global.Support.Resources2.Dashboard
        Me.ButStatScarif.Name = "ButStatScarif"
        Me.ToolTip1.SetToolTip(Me.ButStatScarif, resources.GetString("ButStatScarif.ToolTip"))
        Me.ButStatScarif.UseVisualStyleBackColor = True
        '
        'chkIdentify
        '
        resources.ApplyResources(Me.chkIdentify, "chkIdentify")
        Me.chkIdentify.Image = Global.Support.Resources2.identify_large
        Me.chkIdentify.Name = "chkIdentify"
        Me.ToolTip1.SetToolTip(Me.chkIdentify, resources.GetString("chkIdentify.ToolTip"))
        Me.chkIdentify.UseVisualStyleBackColor = True
        '
        'ButDoublepass
        '
        resources.ApplyResources(Me.ButDoublepass, "ButDoublepass")
        Me.ButDoublepass.Name = "ButDoublepass"
        Me.ToolTip1.SetToolTip(Me.ButDoublepass, resources.GetString("ButDoublepass.ToolTip"))
        Me.ButDoublepass.UseVisualStyleBackColor = True
        '
        'Grdtravaux
        '
        resources.ApplyResources(Me.Grdtravaux, "Grdtravaux")
        Me.Grdtravaux.Name = "Grdtravaux"
        Me.Grdtravaux.Rows.Count = 1
        Me.Grdtravaux.Rows.DefaultSize = 19
        '
        'LabTravEncours
        '
        resources.ApplyResources(Me.LabTravEncours, "LabTravEncours")
        Me.LabTravEncours.BackColor = System.Drawing.Color.Transparent
        Me.LabTravEncours.ForeColor = System.Drawing.Color.Red
        Me.LabTravEncours.Name = "LabTravEncours"
        '
        'ButOper
        '
        resources.ApplyResources(Me.ButOper, "ButOper")
        Me.ButOper.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButOper.Image = Global.Support.Resources2.Propri2
        Me.ButOper.Name = "ButOper"
        Me.ToolTip1.SetToolTip(Me.ButOper, resources.GetString("ButOper.ToolTip"))
        Me.ButOper.UseVisualStyleBackColor = False
        '
        'LblWifiError
        '
        resources.ApplyResources(Me.LblWifiError, "LblWifiError")
        Me.LblWifiError.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.LblWifiError.ForeColor = System.Drawing.Color.Red
        Me.LblWifiError.Name = "LblWifiError"
        '
        'LabIInfoRecord
        '
        resources.ApplyResources(Me.LabIInfoRecord, "LabIInfoRecord")
        Me.LabIInfoRecord.ForeColor = System.Drawing.Color.Red
        Me.LabIInfoRecord.Name = "LabIInfoRecord"
        '
        'lblAucunSignal
        '
        resources.ApplyResources(Me.lblAucunSignal, "lblAucunSignal")
        Me.lblAucunSignal.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblAucunSignal.ForeColor = System.Drawing.Color.Red
        Me.lblAucunSignal.Name = "lblAucunSignal"
        '
        'LabRotation
        '
        resources.ApplyResources(Me.LabRotation, "LabRotation")
        Me.LabRotation.Name = "LabRotation"
        '
        'ButRotaR
        '
        resources.ApplyResources(Me.ButRotaR, "ButRotaR")
        Me.ButRotaR.Image = Global.Support.Resources2.rotation_right
        Me.ButRotaR.Name = "ButRotaR"
        Me.ButRotaR.UseVisualStyleBackColor = True
        '
        'ButRotaL
        '
        resources.ApplyResources(Me.ButRotaL, "ButRotaL")
        Me.ButRotaL.Image = Global.Support.Resources2.rotation_left
        Me.ButRotaL.Name = "ButRotaL"
        Me.ButRotaL.UseVisualStyleBackColor = True
        '
        'ButGPSPosi
        '
        resources.ApplyResources(Me.ButGPSPosi, "ButGPSPosi")
        Me.ButGPSPosi.Image = Global.Support.Resources2.Gps
        Me.ButGPSPosi.Name = "ButGPSPosi"
        Me.ToolTip1.SetToolTip(Me.ButGPSPosi, resources.GetString("ButGPSPosi.ToolTip"))
        Me.ButGPSPosi.UseVisualStyleBackColor = True
        '
        'PB1
        '
        resources.ApplyResources(Me.LoadProgress, "PB1")
        Me.LoadProgress.Name = "PB1"
        '
        'lblInclusion
        '
        resources.ApplyResources(Me.lblInclusion, "lblInclusion")
        Me.lblInclusion.BackColor = System.Drawing.Color.Transparent
        Me.lblInclusion.ForeColor = System.Drawing.Color.Red
        Me.lblInclusion.Name = "lblInclusion"
        '
        'lblValueProximite
        '
        resources.ApplyResources(Me.lblValueProximite, "lblValueProximite")
        Me.lblValueProximite.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblValueProximite.ForeColor = System.Drawing.Color.Red
        Me.lblValueProximite.Name = "lblValueProximite"
        '
        'UscSatView1
        '
        resources.ApplyResources(Me.UscSatView1, "UscSatView1")
        Me.UscSatView1.BackColor = System.Drawing.Color.White
        Me.UscSatView1.Connection = Nothing
        Me.UscSatView1.Name = "UscSatView1"
        '
        'LabOpeName
        '
        resources.ApplyResources(Me.LabOpeName, "LabOpeName")
        Me.LabOpeName.ForeColor = System.Drawing.Color.Red
        Me.LabOpeName.Name = "LabOpeName"
        '
        'Remark
        '
        resources.ApplyResources(Me.Remark, "Remark")
        Me.Remark.Name = "Remark"
        '
        'ChkGoto
        '
        resources.ApplyResources(Me.ChkGoto, "ChkGoto")
        Me.ChkGoto.Image = Global.Support.Resources2._Goto
        Me.ChkGoto.Name = "ChkGoto"
        Me.ToolTip1.SetToolTip(Me.ChkGoto, resources.GetString("ChkGoto.ToolTip"))
        Me.ChkGoto.UseVisualStyleBackColor = True
        '
        'ChkCreWpts
        '
        resources.ApplyResources(Me.CreateWaypointsCheckBox, "ChkCreWpts")
        Me.CreateWaypointsCheckBox.BackgroundImage = Global.Support.Resources2.Circle_Orange
        Me.CreateWaypointsCheckBox.Image = Global.Support.Resources2.Wp_GPS
        Me.CreateWaypointsCheckBox.Name = "ChkCreWpts"
        Me.ToolTip1.SetToolTip(Me.CreateWaypointsCheckBox, resources.GetString("ChkCreWpts.ToolTip"))
        Me.CreateWaypointsCheckBox.UseVisualStyleBackColor = True
        '
        'ButCam
        '
        resources.ApplyResources(Me.ButCam, "ButCam")
        Me.ButCam.Image = Global.Support.Resources2.OpenCam
        Me.ButCam.Name = "ButCam"
        Me.ToolTip1.SetToolTip(Me.ButCam, resources.GetString("ButCam.ToolTip"))
        Me.ButCam.UseVisualStyleBackColor = True
        '
        'ButAddVoyage
        '
        resources.ApplyResources(Me.ButAddVoyage, "ButAddVoyage")
        Me.ButAddVoyage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButAddVoyage.Name = "ButAddVoyage"
        Me.ToolTip1.SetToolTip(Me.ButAddVoyage, resources.GetString("ButAddVoyage.ToolTip"))
        Me.ButAddVoyage.UseVisualStyleBackColor = False
        '
        'LabTravaux
        '
        resources.ApplyResources(Me.LabTravaux, "LabTravaux")
        Me.LabTravaux.ForeColor = System.Drawing.Color.Red
        Me.LabTravaux.Name = "LabTravaux"
        '
        'btnCenterOnGPS
        '
        resources.ApplyResources(Me.btnCenterOnGPS, "btnCenterOnGPS")
        Me.btnCenterOnGPS.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCenterOnGPS.Image = Global.Support.Resources2._1416025174_Location_Large
        Me.btnCenterOnGPS.Name = "btnCenterOnGPS"
        Me.ToolTip1.SetToolTip(Me.btnCenterOnGPS, resources.GetString("btnCenterOnGPS.ToolTip"))
        Me.btnCenterOnGPS.UseVisualStyleBackColor = False
        '
        'btnSingleZoomOut
        '
        resources.ApplyResources(Me.btnSingleZoomOut, "btnSingleZoomOut")
        Me.btnSingleZoomOut.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSingleZoomOut.Image = Global.Support.Resources2._1416024550_Gnome_Zoom_Out_48
        Me.btnSingleZoomOut.Name = "btnSingleZoomOut"
        Me.ToolTip1.SetToolTip(Me.btnSingleZoomOut, resources.GetString("btnSingleZoomOut.ToolTip"))
        Me.btnSingleZoomOut.UseVisualStyleBackColor = False
        '
        'btnSingleZoomIn
        '
        resources.ApplyResources(Me.btnSingleZoomIn, "btnSingleZoomIn")
        Me.btnSingleZoomIn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSingleZoomIn.Image = Global.Support.Resources2._1416024548_Gnome_Zoom_In_48
        Me.btnSingleZoomIn.Name = "btnSingleZoomIn"
        Me.ToolTip1.SetToolTip(Me.btnSingleZoomIn, resources.GetString("btnSingleZoomIn.ToolTip"))
        Me.btnSingleZoomIn.UseVisualStyleBackColor = False
        '
        'Map1
        '
        resources.ApplyResources(Me.Map1, "Map1")
        Me.Map1.Name = "Map1"
        Me.Map1.ScaleBar.Font = New System.Drawing.Font("Map1.ScaleBar.Font", 14.0!)
        Me.Map1.UseBuiltInNavigation = False
        '
        'ButTakePhoto
        '
        resources.ApplyResources(Me.ButTakePhoto, "ButTakePhoto")
        Me.ButTakePhoto.Image = Global.Support.Resources2.camera_ajouter_icone_4959_32
        Me.ButTakePhoto.Name = "ButTakePhoto"
        Me.ButTakePhoto.UseVisualStyleBackColor = True
        '
        'ButcloseCam
        '
        resources.ApplyResources(Me.ButcloseCam, "ButcloseCam")
        Me.ButcloseCam.Image = Global.Support.Resources2.Delete_icon_32x
        Me.ButcloseCam.Name = "ButcloseCam"
        Me.ButcloseCam.UseVisualStyleBackColor = True
        '
        'ButPanCamOut
        '
        resources.ApplyResources(Me.ButPanCamOut, "ButPanCamOut")
        Me.ButPanCamOut.Image = Global.Support.Resources2.arrowCamleft
        Me.ButPanCamOut.Name = "ButPanCamOut"
        Me.ButPanCamOut.UseVisualStyleBackColor = True
        '
        'ButPanCamIn
        '
        resources.ApplyResources(Me.PanCamInButton, "ButPanCamIn")
        Me.PanCamInButton.Image = Global.Support.Resources2.ArrowCamR
        Me.PanCamInButton.Name = "ButPanCamIn"
        Me.PanCamInButton.UseVisualStyleBackColor = True
        '
        'CboCam
        '
        resources.ApplyResources(Me.CameraSelector, "CboCam")
        Me.CameraSelector.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CameraSelector.DropDownWidth = 350
        Me.CameraSelector.FormattingEnabled = True
        Me.CameraSelector.Name = "CboCam"
        '
        'VideoPlay
        '
        resources.ApplyResources(Me.VideoPlay, "VideoPlay")
        Me.VideoPlay.Name = "VideoPlay"
        Me.VideoPlay.VideoSource = Nothing
        '
        'ToolStrip1
        '
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.But_Open, Me.ButPlay, Me.MnuTypMachine, Me.btnFrequence, Me.ButStop, Me.ButCaptGeom, Me.ButHandTrace, Me.ButPan, Me.But_Mesure, Me.But_Area, Me.btnCaptureWaypoint, Me.ButAddLineAbat, Me.btnDeleteWaypoint, Me.ButOptionBuffer, Me.MnuAction, Me.ButPDF, Me.ButTReceiveWifi, Me.ButSendRadio, Me.btnTransferCloud, Me.Buttest, Me.ButBrigthness, Me.CboZoom, Me.butUserCfg, Me.ToolStripButton1})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Stretch = True
        '
        'But_Open
        '
        Me.But_Open.AutoToolTip = False
        Me.But_Open.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuOpen, Me.MenuAddImages, Me.MnuNew, Me.MiseÀJourDeLaCarteToolStripMenuItem, Me.btnImportDataMnu, Me.btnExportDataMnu, Me.MnuRecupTrack, Me.CopieDeDonnéesToolStripMenuItem, Me.MnuSendFTP, Me.MneResetSetting, Me.MnuQuit})
        Me.But_Open.Image = Global.Support.Resources2.FolderWithGISDataOpenState32
        resources.ApplyResources(Me.But_Open, "But_Open")
        Me.But_Open.Name = "But_Open"
        '
        'MenuOpen
        '
        Me.MenuOpen.Image = Global.Support.Resources2.FolderWithGISDataOpenState32
        Me.MenuOpen.Name = "MenuOpen"
        resources.ApplyResources(Me.MenuOpen, "MenuOpen")
        '
        'MenuAddImages
        '
        resources.ApplyResources(Me.MenuAddImages, "MenuAddImages")
        Me.MenuAddImages.Image = Global.Support.Resources2.AddJPG2
        Me.MenuAddImages.Name = "MenuAddImages"
        '
        'MnuNew
        '
        Me.MnuNew.Image = Global.Support.Resources2.Garmin
        Me.MnuNew.Name = "MnuNew"
        resources.ApplyResources(Me.MnuNew, "MnuNew")
        '
        'MiseÀJourDeLaCarteToolStripMenuItem
        '
        Me.MiseÀJourDeLaCarteToolStripMenuItem.Image = Global.Support.Resources2.CollectGPS
        Me.MiseÀJourDeLaCarteToolStripMenuItem.Name = "MiseÀJourDeLaCarteToolStripMenuItem"
        resources.ApplyResources(Me.MiseÀJourDeLaCarteToolStripMenuItem, "MiseÀJourDeLaCarteToolStripMenuItem")
        '
        'btnImportDataMnu
        '
        resources.ApplyResources(Me.btnImportDataMnu, "btnImportDataMnu")
        Me.btnImportDataMnu.Image = Global.Support.Resources2.Import_Feature_Class32
        Me.btnImportDataMnu.Name = "btnImportDataMnu"
        '
        'btnExportDataMnu
        '
        resources.ApplyResources(Me.btnExportDataMnu, "btnExportDataMnu")
        Me.btnExportDataMnu.Image = Global.Support.Resources2.LayerExportToFile32
        Me.btnExportDataMnu.Name = "btnExportDataMnu"
        '
        'MnuRecupTrack
        '
        Me.MnuRecupTrack.Image = Global.Support.Resources2.EffectsLayerDepthPriority32
        Me.MnuRecupTrack.Name = "MnuRecupTrack"
        resources.ApplyResources(Me.MnuRecupTrack, "MnuRecupTrack")
        '
        'CopieDeDonnéesToolStripMenuItem
        '
        Me.CopieDeDonnéesToolStripMenuItem.Image = Global.Support.Resources2.CopyValvoBex
        Me.CopieDeDonnéesToolStripMenuItem.Name = "CopieDeDonnéesToolStripMenuItem"
        resources.ApplyResources(Me.CopieDeDonnéesToolStripMenuItem, "CopieDeDonnéesToolStripMenuItem")
        '
        'MnuSendFTP
        '
        Me.MnuSendFTP.Image = Global.Support.Resources2.WifiOut
        Me.MnuSendFTP.Name = "MnuSendFTP"
        resources.ApplyResources(Me.MnuSendFTP, "MnuSendFTP")
        '
        'MneResetSetting
        '
        Me.MneResetSetting.Image = Global.Support.Resources2.Deviceman
        Me.MneResetSetting.Name = "MneResetSetting"
        resources.ApplyResources(Me.MneResetSetting, "MneResetSetting")
        '
        'MnuQuit
        '
        Me.MnuQuit.Image = Global.Support.Resources2.quit
        Me.MnuQuit.Name = "MnuQuit"
        resources.ApplyResources(Me.MnuQuit, "MnuQuit")
        '
        'ButPlay
        '
        resources.ApplyResources(Me.ButPlay, "ButPlay")
        Me.ButPlay.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButPlay.Image = Global.Support.Resources2.Actions_arrow_right
        Me.ButPlay.Name = "ButPlay"
        '
        'MnuTypMachine
        '
        Me.MnuTypMachine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MnuTypMachine.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.butAbatteuse, Me.ButTransporteur, Me.MnuSweep})
        Me.MnuTypMachine.Image = Global.Support.Resources2.Abatteuse
        resources.ApplyResources(Me.MnuTypMachine, "MnuTypMachine")
        Me.MnuTypMachine.Name = "MnuTypMachine"
        '
        'butAbatteuse
        '
        Me.butAbatteuse.Image = Global.Support.Resources2.Abatteuse
        Me.butAbatteuse.Name = "butAbatteuse"
        resources.ApplyResources(Me.butAbatteuse, "butAbatteuse")
        '
        'ButTransporteur
        '
        Me.ButTransporteur.Image = Global.Support.Resources2.Transporteur1
        Me.ButTransporteur.Name = "ButTransporteur"
        resources.ApplyResources(Me.ButTransporteur, "ButTransporteur")
        '
        'MnuSweep
        '
        Me.MnuSweep.Image = Global.Support.Resources2.Sweep
        Me.MnuSweep.Name = "MnuSweep"
        resources.ApplyResources(Me.MnuSweep, "MnuSweep")
        '
        'btnFrequence
        '
        Me.btnFrequence.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.btnFrequence, "btnFrequence")
        Me.btnFrequence.Name = "btnFrequence"
        '
        'ButStop
        '
        resources.ApplyResources(Me.ButStop, "ButStop")
        Me.ButStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButStop.Image = Global.Support.Resources2._Stop
        Me.ButStop.Name = "ButStop"
        '
        'ButCaptGeom
        '
        Me.ButCaptGeom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButCaptGeom, "ButCaptGeom")
        Me.ButCaptGeom.Image = Global.Support.Resources2.EditingStopEditing32
        Me.ButCaptGeom.Name = "ButCaptGeom"
        '
        'ButHandTrace
        '
        Me.ButHandTrace.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ButHandTrace, "ButHandTrace")
        Me.ButHandTrace.Image = Global.Support.Resources2.HandDram
        Me.ButHandTrace.Name = "ButHandTrace"
        '
        'ButPan
        '
        resources.ApplyResources(Me.ButPan, "ButPan")
        Me.ButPan.CheckOnClick = True
        Me.ButPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButPan.Image = Global.Support.Resources2.Move
        Me.ButPan.Name = "ButPan"
        '
        'But_Mesure
        '
        resources.ApplyResources(Me.But_Mesure, "But_Mesure")
        Me.But_Mesure.CheckOnClick = True
        Me.But_Mesure.Image = Global.Support.Resources2.CalArea
        Me.But_Mesure.Name = "But_Mesure"
        '
        'But_Area
        '
        resources.ApplyResources(Me.But_Area, "But_Area")
        Me.But_Area.CheckOnClick = True
        Me.But_Area.Image = Global.Support.Resources2.Mesure
        Me.But_Area.Name = "But_Area"
        '
        'btnCaptureWaypoint
        '
        resources.ApplyResources(Me.btnCaptureWaypoint, "btnCaptureWaypoint")
        Me.btnCaptureWaypoint.CheckOnClick = True
        Me.btnCaptureWaypoint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCaptureWaypoint.Name = "btnCaptureWaypoint"
        '
        'ButAddLineAbat
        '
        resources.ApplyResources(Me.ButAddLineAbat, "ButAddLineAbat")
        Me.ButAddLineAbat.CheckOnClick = True
        Me.ButAddLineAbat.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButAddLineAbat.Image = Global.Support.Resources2.Ang
        Me.ButAddLineAbat.Name = "ButAddLineAbat"
        '
        'btnDeleteWaypoint
        '
        Me.btnDeleteWaypoint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.btnDeleteWaypoint, "btnDeleteWaypoint")
        Me.btnDeleteWaypoint.Image = Global.Support.Resources2.Remove
        Me.btnDeleteWaypoint.Name = "btnDeleteWaypoint"
        '
        'ButOptionBuffer
        '
        resources.ApplyResources(Me.ButOptionBuffer, "ButOptionBuffer")
        Me.ButOptionBuffer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButOptionBuffer.Image = Global.Support.Resources2.Buffer2
        Me.ButOptionBuffer.Name = "ButOptionBuffer"
        '
        'MnuAction
        '
        Me.MnuAction.AutoToolTip = False
        Me.MnuAction.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GestionDesAlertesToolStripMenuItem, Me.But_Transfert, Me.MnuRotation, Me.MnuZoomAll, Me.MnuDeleteTrack, Me.ButInfOpe_TR, Me.btnConfigGPS2, Me.ButAbout})
        Me.MnuAction.Image = Global.Support.Resources2.Rotation2
        resources.ApplyResources(Me.MnuAction, "MnuAction")
        Me.MnuAction.Name = "MnuAction"
        '
        'GestionDesAlertesToolStripMenuItem
        '
        Me.GestionDesAlertesToolStripMenuItem.Image = Global.Support.Resources2.alert
        Me.GestionDesAlertesToolStripMenuItem.Name = "GestionDesAlertesToolStripMenuItem"
        resources.ApplyResources(Me.GestionDesAlertesToolStripMenuItem, "GestionDesAlertesToolStripMenuItem")
        '
        'But_Transfert
        '
        Me.But_Transfert.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnureceiveWifi, Me.Mnu_Transfert_USB})
        resources.ApplyResources(Me.But_Transfert, "But_Transfert")
        Me.But_Transfert.Image = Global.Support.Resources2.Excavator24
        Me.But_Transfert.Name = "But_Transfert"
        '
        'MnureceiveWifi
        '
        Me.MnureceiveWifi.Image = Global.Support.Resources2.Wifi_In
        Me.MnureceiveWifi.Name = "MnureceiveWifi"
        resources.ApplyResources(Me.MnureceiveWifi, "MnureceiveWifi")
        '
        'Mnu_Transfert_USB
        '
        Me.Mnu_Transfert_USB.Image = Global.Support.Resources2.Cle_USB_2
        Me.Mnu_Transfert_USB.Name = "Mnu_Transfert_USB"
        resources.ApplyResources(Me.Mnu_Transfert_USB, "Mnu_Transfert_USB")
        '
        'MnuRotation
        '
        resources.ApplyResources(Me.MnuRotation, "MnuRotation")
        Me.MnuRotation.Image = Global.Support.Resources2.Navigator
        Me.MnuRotation.Name = "MnuRotation"
        '
        'MnuZoomAll
        '
        resources.ApplyResources(Me.MnuZoomAll, "MnuZoomAll")
        Me.MnuZoomAll.Image = Global.Support.Resources2.ArcMap_MXD_File32
        Me.MnuZoomAll.Name = "MnuZoomAll"
        '
        'MnuDeleteTrack
        '
        resources.ApplyResources(Me.MnuDeleteTrack, "MnuDeleteTrack")
        Me.MnuDeleteTrack.Image = Global.Support.Resources2.Delete_icon_32x
        Me.MnuDeleteTrack.Name = "MnuDeleteTrack"
        '
        'ButInfOpe_TR
        '
        Me.ButInfOpe_TR.Image = Global.Support.Resources2.Propri2
        Me.ButInfOpe_TR.Name = "ButInfOpe_TR"
        resources.ApplyResources(Me.ButInfOpe_TR, "ButInfOpe_TR")
        '
        'btnConfigGPS2
        '
        Me.btnConfigGPS2.Image = Global.Support.Resources2.configure_icone_3756_48
        Me.btnConfigGPS2.Name = "btnConfigGPS2"
        resources.ApplyResources(Me.btnConfigGPS2, "btnConfigGPS2")
        '
        'ButAbout
        '
        Me.ButAbout.Image = Global.Support.Resources2.info_icone_8050_32
        Me.ButAbout.Name = "ButAbout"
        resources.ApplyResources(Me.ButAbout, "ButAbout")
        '
        'ButPDF
        '
        Me.ButPDF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButPDF.Image = Global.Support.Resources2.PDF
        resources.ApplyResources(Me.ButPDF, "ButPDF")
        Me.ButPDF.Name = "ButPDF"
        '
        'ButTReceiveWifi
        '
        resources.ApplyResources(Me.ButTReceiveWifi, "ButTReceiveWifi")
        Me.ButTReceiveWifi.CheckOnClick = True
        Me.ButTReceiveWifi.Image = Global.Support.Resources2.Wifi_In
        Me.ButTReceiveWifi.Name = "ButTReceiveWifi"
        '
        'ButSendRadio
        '
        Me.ButSendRadio.Image = Global.Support.Resources2.VersHaut
        resources.ApplyResources(Me.ButSendRadio, "ButSendRadio")
        Me.ButSendRadio.Name = "ButSendRadio"
        '
        'btnTransferCloud
        '
        Me.btnTransferCloud.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTransferCloud.Image = Global.Support.Resources2.cloud
        Me.btnTransferCloud.Name = "btnTransferCloud"
        resources.ApplyResources(Me.btnTransferCloud, "btnTransferCloud")
        '
        'Buttest
        '
        Me.Buttest.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.Buttest, "Buttest")
        Me.Buttest.Name = "Buttest"
        '
        'ButBrigthness
        '
        Me.ButBrigthness.CheckOnClick = True
        resources.ApplyResources(Me.ButBrigthness, "ButBrigthness")
        Me.ButBrigthness.Image = Global.Support.Resources2.Brigth
        Me.ButBrigthness.Name = "ButBrigthness"
        '
        'CboZoom
        '
        Me.CboZoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.CboZoom, "CboZoom")
        Me.CboZoom.Items.AddRange(New Object() {resources.GetString("CboZoom.Items"), resources.GetString("CboZoom.Items1"), resources.GetString("CboZoom.Items2"), resources.GetString("CboZoom.Items3"), resources.GetString("CboZoom.Items4"), resources.GetString("CboZoom.Items5"), resources.GetString("CboZoom.Items6"), resources.GetString("CboZoom.Items7"), resources.GetString("CboZoom.Items8"), resources.GetString("CboZoom.Items9"), resources.GetString("CboZoom.Items10")})
        Me.CboZoom.Name = "CboZoom"
        '
        'butUserCfg
        '
        Me.butUserCfg.CheckOnClick = True
        Me.butUserCfg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.butUserCfg.Image = Global.Support.Resources2.configure_icone_3756_48
        Me.butUserCfg.Name = "butUserCfg"
        resources.ApplyResources(Me.butUserCfg, "butUserCfg")
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'Button1
        '
        Me.Button1.Image = Global.Support.Resources2._1416024550_Gnome_Zoom_Out_48
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 2000
        '
        'timerGPS
        '
        Me.timerGPS.Interval = 150
        '
        'timerDebugCourse
        '
        Me.timerDebugCourse.Enabled = True
        Me.timerDebugCourse.Interval = 500
        '
        'TimerautoSave
        '
        Me.TimerautoSave.Interval = 60000
        '
        'TimerRotation
        '
        Me.TimerRotation.Interval = 1000
        '
        'TimerBlink
        '
        Me.TimerBlink.Interval = 2000
        '
        'TimerSweep
        '
        Me.TimerSweep.Interval = 2000
        '
        'TimerTravaux
        '
        Me.TimerTravaux.Interval = 5000
        '
        'TimerDoubPas
        '
        Me.TimerDoubPas.Interval = 1000
        '
        'Frm_NORMENIA
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SpCont)
        Me.Controls.Add(Me.ToolStrip1)
        Me.DoubleBuffered = True
        Me.Name = "Frm_NORMENIA"
        Me.SpCont.Panel1.ResumeLayout(False)
        Me.SpCont.Panel1.PerformLayout()
        Me.SpCont.Panel2.ResumeLayout(False)
        Me.SpCont.ResumeLayout(False)
        CType(Me.TrB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Grdtravaux, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
End Namespace
