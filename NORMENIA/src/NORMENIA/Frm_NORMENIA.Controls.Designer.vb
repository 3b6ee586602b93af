Namespace NORMENIA
Partial Class Frm_NORMENIA
    Inherits System.Windows.Forms.Form

    Friend WithEvents VideoPlay As AForge.Controls.VideoSourcePlayer
    Friend WithEvents ButAddVoyage As System.Windows.Forms.Button
    Friend WithEvents ButCaptGeom As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ButTakePhoto As System.Windows.Forms.Button
    Friend WithEvents ButCam As System.Windows.Forms.Button
    Friend WithEvents ButHandTrace As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents CreateWaypointsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ButAddLineAbat As System.Windows.Forms.ToolStripButton
    Friend WithEvents ChkGoto As System.Windows.Forms.CheckBox
    Friend WithEvents Remark As System.Windows.Forms.Label
    Friend WithEvents CopieDeDonnéesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabOpeName As System.Windows.Forms.Label
    Friend WithEvents ButAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerautoSave As System.Windows.Forms.Timer
    Friend WithEvents UscSatView1 As NORMENIA.uscSatView
    Friend WithEvents lblValueProximite As System.Windows.Forms.Label
    Friend WithEvents lblInclusion As System.Windows.Forms.Label
    Friend WithEvents LoadProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents GestionDesAlertesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTypMachine As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents butAbatteuse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButTransporteur As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButOptionBuffer As System.Windows.Forms.ToolStripButton
    Friend WithEvents butUserCfg As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButTReceiveWifi As System.Windows.Forms.ToolStripButton
    Friend WithEvents TimerRotation As System.Windows.Forms.Timer
    Friend WithEvents ButSendRadio As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButGPSPosi As System.Windows.Forms.Button
    Friend WithEvents ButRotaR As System.Windows.Forms.Button
    Friend WithEvents ButRotaL As System.Windows.Forms.Button
    Friend WithEvents LabRotation As System.Windows.Forms.Label
    Friend WithEvents TimerBlink As System.Windows.Forms.Timer
    Friend WithEvents Buttest As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblAucunSignal As System.Windows.Forms.Label
    Friend WithEvents LabIInfoRecord As System.Windows.Forms.Label
    Friend WithEvents MnuSweep As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LblWifiError As System.Windows.Forms.Label
    Friend WithEvents ButOper As System.Windows.Forms.Button
    Friend WithEvents TimerSweep As System.Windows.Forms.Timer
    Friend WithEvents LabTravEncours As System.Windows.Forms.Label
    Friend WithEvents TimerTravaux As System.Windows.Forms.Timer
    Friend WithEvents Grdtravaux As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ButSuivieVol As System.Windows.Forms.Button
End Class
End Namespace
