Namespace NormeNia
Partial Class FrmConfigGPS
    Inherits System.Windows.Forms.Form

    Friend WithEvents ChkReceiveData As System.Windows.Forms.CheckBox
    Friend WithEvents ChkSendData As System.Windows.Forms.CheckBox
    Friend WithEvents ChkButGoto As System.Windows.Forms.CheckBox
    Friend WithEvents ChkAzimuth As System.Windows.Forms.CheckBox
    Friend WithEvents ChkGPSBut As System.Windows.Forms.CheckBox
    Friend WithEvents GrpModeTr As System.Windows.Forms.GroupBox
    Friend WithEvents RadSendAuto As System.Windows.Forms.RadioButton
    Friend WithEvents RadSendManuel As System.Windows.Forms.RadioButton
    Friend WithEvents ButOpenDevice As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents CboWithtrail As System.Windows.Forms.ComboBox
    Friend WithEvents cboCursorSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents CboScaleSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ChkAddTrace As System.Windows.Forms.CheckBox
    Friend WithEvents ChkviewGPSStop As System.Windows.Forms.CheckBox
    Friend WithEvents ChkHideTrackPoint As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents chkUseBluetoothSensor As System.Windows.Forms.CheckBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cboPortsBluetoothSensor As System.Windows.Forms.ComboBox
    Friend WithEvents ChkSeeConf As System.Windows.Forms.CheckBox
    Friend WithEvents ChkSendWpts As System.Windows.Forms.CheckBox
    Friend WithEvents ChkSweep As System.Windows.Forms.CheckBox
    Friend WithEvents ButadresWifi As System.Windows.Forms.Button
    Friend WithEvents ChkSeeOpe As System.Windows.Forms.CheckBox
    Friend WithEvents ChkaddLog As System.Windows.Forms.CheckBox
    Friend WithEvents ButOpenContPan As System.Windows.Forms.Button
    Friend WithEvents TxtNbLine As System.Windows.Forms.TextBox
    Friend WithEvents ChkDeleteLine As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents ButExpConfig As System.Windows.Forms.Button
    Friend WithEvents ButimpConf As System.Windows.Forms.Button
    Friend WithEvents PbConf As System.Windows.Forms.ProgressBar
    Friend WithEvents ButSeePort As System.Windows.Forms.Button
    Friend WithEvents ChkDoubPass As System.Windows.Forms.CheckBox
    Friend WithEvents GrpFTP As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtFtpLocation As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtFtpHost As System.Windows.Forms.TextBox
    Friend WithEvents txtFtpPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtFtpUser As System.Windows.Forms.TextBox
    Friend WithEvents txtFtpPort As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents ChkUseFTP As System.Windows.Forms.CheckBox
    Friend WithEvents ChkSFTP As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUseId As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents ChkWinUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllPoint As System.Windows.Forms.CheckBox
    Friend WithEvents ChkArchiveWpts As System.Windows.Forms.CheckBox
    Friend WithEvents ButSeeStatScarif As System.Windows.Forms.CheckBox

End Class
End Namespace
