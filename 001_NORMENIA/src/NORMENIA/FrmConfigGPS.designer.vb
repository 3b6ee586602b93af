Namespace NormeNia
Partial Public Class FrmConfigGPS
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboPorts As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboBaudRates As System.Windows.Forms.ComboBox
    Friend WithEvents btnEnregistrer As System.Windows.Forms.Button
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ChkStartIntGPS As System.Windows.Forms.CheckBox
    Friend WithEvents ChkUsePassword As System.Windows.Forms.CheckBox
    Friend WithEvents LabIdMachine As System.Windows.Forms.Label
    Friend WithEvents TxtIdAbat As System.Windows.Forms.TextBox
    Friend WithEvents btnShowKeyboard As System.Windows.Forms.Button
    Friend WithEvents TxtIdTransp As System.Windows.Forms.TextBox
    Friend WithEvents RadAbat As System.Windows.Forms.RadioButton
    Friend WithEvents RadTrans As System.Windows.Forms.RadioButton
    Friend WithEvents ChkArchive As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblArchiveDir As System.Windows.Forms.Label
    Friend WithEvents btnSelectFolder As System.Windows.Forms.Button
    Friend WithEvents LabFreqAba As System.Windows.Forms.Label
    Friend WithEvents LabFreqTrans As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RadEnglish As System.Windows.Forms.RadioButton
    Friend WithEvents RadFrench As System.Windows.Forms.RadioButton
    Friend WithEvents CboJourArchive As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ButPassWord As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents btnModifyTrailPointsDistance As System.Windows.Forms.Button
    Friend WithEvents lblTrailPointsDistance As System.Windows.Forms.Label
    Friend WithEvents btnModifyTrailLength As System.Windows.Forms.Button
    Friend WithEvents lblTrailLength As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkTrails As System.Windows.Forms.CheckBox
    Friend WithEvents ChkBrigth As System.Windows.Forms.CheckBox
    Friend WithEvents CboCaracteres As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ListCouche As System.Windows.Forms.ListBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents ChkZoom As System.Windows.Forms.CheckBox
    Friend WithEvents CboPortRadio As System.Windows.Forms.ComboBox
    Friend WithEvents ChkUseMachTransfert As System.Windows.Forms.CheckBox
    Friend WithEvents GrpTransfert As System.Windows.Forms.GroupBox
    Friend WithEvents RadUseRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GrpProto As System.Windows.Forms.GroupBox
    Friend WithEvents radRequestToSend As System.Windows.Forms.RadioButton
    Friend WithEvents radXonXoff As System.Windows.Forms.RadioButton
End Class
End Namespace
