Namespace NormeNia
Partial Public Class FrmConfigGPS
    Inherits System.Windows.Forms.Form

    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboPorts = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboBaudRates = New System.Windows.Forms.ComboBox()
        Me.btnEnregistrer = New System.Windows.Forms.Button()
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ChkStartIntGPS = New System.Windows.Forms.CheckBox()
        Me.ChkUsePassword = New System.Windows.Forms.CheckBox()
        Me.LabIdMachine = New System.Windows.Forms.Label()
        Me.TxtIdAbat = New System.Windows.Forms.TextBox()
        Me.btnShowKeyboard = New System.Windows.Forms.Button()
        Me.TxtIdTransp = New System.Windows.Forms.TextBox()
        Me.RadAbat = New System.Windows.Forms.RadioButton()
        Me.RadTrans = New System.Windows.Forms.RadioButton()
        Me.ChkArchive = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblArchiveDir = New System.Windows.Forms.Label()
        Me.btnSelectFolder = New System.Windows.Forms.Button()
        Me.LabFreqAba = New System.Windows.Forms.Label()
        Me.LabFreqTrans = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RadEnglish = New System.Windows.Forms.RadioButton()
        Me.RadFrench = New System.Windows.Forms.RadioButton()
        Me.CboJourArchive = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ButPassWord = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.btnModifyTrailPointsDistance = New System.Windows.Forms.Button()
        Me.lblTrailPointsDistance = New System.Windows.Forms.Label()
        Me.btnModifyTrailLength = New System.Windows.Forms.Button()
        Me.lblTrailLength = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkTrails = New System.Windows.Forms.CheckBox()
        Me.ChkBrigth = New System.Windows.Forms.CheckBox()
        Me.CboCaracteres = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cboType = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ListCouche = New System.Windows.Forms.ListBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ChkZoom = New System.Windows.Forms.CheckBox()
        Me.CboPortRadio = New System.Windows.Forms.ComboBox()
        Me.ChkUseMachTransfert = New System.Windows.Forms.CheckBox()
        Me.GrpTransfert = New System.Windows.Forms.GroupBox()
        Me.RadUseRadio = New System.Windows.Forms.RadioButton()
        Me.GrpProto = New System.Windows.Forms.GroupBox()
        Me.radRequestToSend = New System.Windows.Forms.RadioButton()
        Me.radXonXoff = New System.Windows.Forms.RadioButton()
        Me.ChkReceiveData = New System.Windows.Forms.CheckBox()
        Me.ChkSendData = New System.Windows.Forms.CheckBox()
        Me.ChkButGoto = New System.Windows.Forms.CheckBox()
        Me.ChkAzimuth = New System.Windows.Forms.CheckBox()
        Me.ChkGPSBut = New System.Windows.Forms.CheckBox()
        Me.GrpModeTr = New System.Windows.Forms.GroupBox()
        Me.RadSendAuto = New System.Windows.Forms.RadioButton()
        Me.RadSendManuel = New System.Windows.Forms.RadioButton()
        Me.ButOpenDevice = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me._components)
        Me.Label15 = New System.Windows.Forms.Label()
        Me.CboWithtrail = New System.Windows.Forms.ComboBox()
        Me.cboCursorSize = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.CboScaleSize = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ChkAddTrace = New System.Windows.Forms.CheckBox()
        Me.ChkviewGPSStop = New System.Windows.Forms.CheckBox()
        Me.ChkHideTrackPoint = New System.Windows.Forms.CheckBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.chkUseBluetoothSensor = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cboPortsBluetoothSensor = New System.Windows.Forms.ComboBox()
        Me.ChkSeeConf = New System.Windows.Forms.CheckBox()
        Me.ChkSendWpts = New System.Windows.Forms.CheckBox()
        Me.ChkSweep = New System.Windows.Forms.CheckBox()
        Me.ButadresWifi = New System.Windows.Forms.Button()
        Me.ChkSeeOpe = New System.Windows.Forms.CheckBox()
        Me.ChkaddLog = New System.Windows.Forms.CheckBox()
        Me.ButOpenContPan = New System.Windows.Forms.Button()
        Me.TxtNbLine = New System.Windows.Forms.TextBox()
        Me.ChkDeleteLine = New System.Windows.Forms.CheckBox()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.ButExpConfig = New System.Windows.Forms.Button()
        Me.ButimpConf = New System.Windows.Forms.Button()
        Me.PbConf = New System.Windows.Forms.ProgressBar()
        Me.ButSeePort = New System.Windows.Forms.Button()
        Me.ChkDoubPass = New System.Windows.Forms.CheckBox()
        Me.GrpFTP = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtFtpLocation = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtFtpHost = New System.Windows.Forms.TextBox()
        Me.txtFtpPassword = New System.Windows.Forms.TextBox()
        Me.txtFtpUser = New System.Windows.Forms.TextBox()
        Me.txtFtpPort = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ChkUseFTP = New System.Windows.Forms.CheckBox()
        Me.ChkSFTP = New System.Windows.Forms.CheckBox()
        Me.ChkUseId = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.ChkWinUpdate = New System.Windows.Forms.CheckBox()
        Me.chkAllPoint = New System.Windows.Forms.CheckBox()
        Me.ChkArchiveWpts = New System.Windows.Forms.CheckBox()
        Me.ButSeeStatScarif = New System.Windows.Forms.CheckBox()
        Me.But_DisableFW = New System.Windows.Forms.Button()
        Me.ChkSeePDF = New System.Windows.Forms.CheckBox()
        Me.Lab_Err_Sca = New System.Windows.Forms.Label()
        Me.ButSetTablet = New System.Windows.Forms.Button()
        Me.VlButtonCheckBox = New System.Windows.Forms.CheckBox()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtRadioIpTransferAddress = New System.Windows.Forms.TextBox()
        Me.txtRadioIpTransferPort = New System.Windows.Forms.TextBox()
        Me.chkRadioTransferIP = New System.Windows.Forms.CheckBox()
        Me.SeePortRadButton = New System.Windows.Forms.Button()
        Me.ButPortSca = New System.Windows.Forms.Button()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.ChkstatFromHead = New System.Windows.Forms.CheckBox()
        Me.ButSeachDataBase = New System.Windows.Forms.Button()
        Me.LabDbLogMate = New System.Windows.Forms.Label()
        Me.RadWaratha = New System.Windows.Forms.RadioButton()
        Me.RadLogmate = New System.Windows.Forms.RadioButton()
        Me.MainProgressBar = New System.Windows.Forms.ProgressBar()
        Me.RadUseTransfertIP = New System.Windows.Forms.RadioButton()
        Me.btnGetIpAdresses = New System.Windows.Forms.Button()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtIpTransferSleep = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.radUDP = New System.Windows.Forms.RadioButton()
        Me.radTCP = New System.Windows.Forms.RadioButton()
        Me.RadRenvalia = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.ButPonseeManuel = New System.Windows.Forms.Button()
        Me.ButImpFilePWD = New System.Windows.Forms.Button()
        Me.ChkUseVKB = New System.Windows.Forms.CheckBox()
        Me.ChkUseMSD = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LabCarteSD = New System.Windows.Forms.Label()
        Me.ButCarteSD = New System.Windows.Forms.Button()
        Me.chkAjustTime = New System.Windows.Forms.CheckBox()
        Me.But_Find_BT = New System.Windows.Forms.Button()
        Me.RadFTPAuto = New System.Windows.Forms.RadioButton()
        Me.RadFtpManuel = New System.Windows.Forms.RadioButton()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.CboFTP_Hrs = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.ChkFtpReussi = New System.Windows.Forms.CheckBox()
        Me.ButTeam = New System.Windows.Forms.Button()
        Me.ChkUsePanier = New System.Windows.Forms.CheckBox()
        Me.ButSettingVolume = New System.Windows.Forms.Button()
        Me.btnMachineList = New System.Windows.Forms.Button()
        Me.chkUseMachineList = New System.Windows.Forms.CheckBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GrpTransfert.SuspendLayout()
        Me.GrpProto.SuspendLayout()
        Me.GrpModeTr.SuspendLayout()
        Me.GrpFTP.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(776, 530)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.cboPorts)
        Me.TabPage1.Controls.Add(Me.ButSeePort)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cboBaudRates)
        Me.TabPage1.Controls.Add(Me.ChkStartIntGPS)
        Me.TabPage1.Controls.Add(Me.chkAjustTime)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.ChkUsePassword)
        Me.TabPage1.Controls.Add(Me.ButPassWord)
        Me.TabPage1.Controls.Add(Me.chkUseMachineList)
        Me.TabPage1.Controls.Add(Me.btnMachineList)
        Me.TabPage1.Controls.Add(Me.ChkUsePanier)
        Me.TabPage1.Controls.Add(Me.ButSettingVolume)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(768, 504)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "GPS / Machine"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Port GPS :"
        '
        'cboPorts
        '
        Me.cboPorts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPorts.FormattingEnabled = True
        Me.cboPorts.Location = New System.Drawing.Point(135, 12)
        Me.cboPorts.Name = "cboPorts"
        Me.cboPorts.Size = New System.Drawing.Size(150, 21)
        Me.cboPorts.TabIndex = 1
        '
        'ButSeePort
        '
        Me.ButSeePort.Location = New System.Drawing.Point(295, 9)
        Me.ButSeePort.Name = "ButSeePort"
        Me.ButSeePort.Size = New System.Drawing.Size(150, 27)
        Me.ButSeePort.TabIndex = 2
        Me.ButSeePort.Text = "Voir les ports..."
        Me.ButSeePort.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Vitesse (bauds) :"
        '
        'cboBaudRates
        '
        Me.cboBaudRates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBaudRates.FormattingEnabled = True
        Me.cboBaudRates.Items.AddRange(New Object() {"4800", "9600", "14400", "19200", "38400", "57600", "115200"})
        Me.cboBaudRates.Location = New System.Drawing.Point(135, 45)
        Me.cboBaudRates.Name = "cboBaudRates"
        Me.cboBaudRates.Size = New System.Drawing.Size(150, 21)
        Me.cboBaudRates.TabIndex = 4
        '
        'ChkStartIntGPS
        '
        Me.ChkStartIntGPS.Location = New System.Drawing.Point(12, 78)
        Me.ChkStartIntGPS.Name = "ChkStartIntGPS"
        Me.ChkStartIntGPS.Size = New System.Drawing.Size(430, 24)
        Me.ChkStartIntGPS.TabIndex = 5
        Me.ChkStartIntGPS.Text = "Démarrer le GPS interne au lancement"
        Me.ChkStartIntGPS.UseVisualStyleBackColor = True
        '
        'chkAjustTime
        '
        Me.chkAjustTime.Location = New System.Drawing.Point(12, 104)
        Me.chkAjustTime.Name = "chkAjustTime"
        Me.chkAjustTime.Size = New System.Drawing.Size(430, 24)
        Me.chkAjustTime.TabIndex = 6
        Me.chkAjustTime.Text = "Mettre l'heure de la tablette à l'heure du GPS"
        Me.chkAjustTime.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LabIdMachine)
        Me.GroupBox1.Controls.Add(Me.RadAbat)
        Me.GroupBox1.Controls.Add(Me.TxtIdAbat)
        Me.GroupBox1.Controls.Add(Me.LabFreqAba)
        Me.GroupBox1.Controls.Add(Me.RadTrans)
        Me.GroupBox1.Controls.Add(Me.TxtIdTransp)
        Me.GroupBox1.Controls.Add(Me.LabFreqTrans)
        Me.GroupBox1.Controls.Add(Me.btnShowKeyboard)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 138)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(430, 190)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.Text = "Machine"
        '
        'LabIdMachine
        '
        Me.LabIdMachine.Location = New System.Drawing.Point(10, 22)
        Me.LabIdMachine.Name = "LabIdMachine"
        Me.LabIdMachine.Size = New System.Drawing.Size(410, 20)
        Me.LabIdMachine.TabIndex = 0
        Me.LabIdMachine.Text = "Identifiant de la machine et fréquence (cliquer pour la modifier)"
        '
        'RadAbat
        '
        Me.RadAbat.Location = New System.Drawing.Point(10, 48)
        Me.RadAbat.Name = "RadAbat"
        Me.RadAbat.Size = New System.Drawing.Size(125, 24)
        Me.RadAbat.TabIndex = 1
        Me.RadAbat.Text = "Abatteuse"
        Me.RadAbat.UseVisualStyleBackColor = True
        '
        'TxtIdAbat
        '
        Me.TxtIdAbat.Location = New System.Drawing.Point(140, 50)
        Me.TxtIdAbat.Name = "TxtIdAbat"
        Me.TxtIdAbat.Size = New System.Drawing.Size(120, 20)
        Me.TxtIdAbat.TabIndex = 2
        '
        'LabFreqAba
        '
        Me.LabFreqAba.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabFreqAba.Location = New System.Drawing.Point(270, 52)
        Me.LabFreqAba.Name = "LabFreqAba"
        Me.LabFreqAba.Size = New System.Drawing.Size(150, 20)
        Me.LabFreqAba.TabIndex = 3
        '
        'RadTrans
        '
        Me.RadTrans.Location = New System.Drawing.Point(10, 82)
        Me.RadTrans.Name = "RadTrans"
        Me.RadTrans.Size = New System.Drawing.Size(125, 24)
        Me.RadTrans.TabIndex = 4
        Me.RadTrans.Text = "Transporteur"
        Me.RadTrans.UseVisualStyleBackColor = True
        '
        'TxtIdTransp
        '
        Me.TxtIdTransp.Location = New System.Drawing.Point(140, 84)
        Me.TxtIdTransp.Name = "TxtIdTransp"
        Me.TxtIdTransp.Size = New System.Drawing.Size(120, 20)
        Me.TxtIdTransp.TabIndex = 5
        '
        'LabFreqTrans
        '
        Me.LabFreqTrans.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabFreqTrans.Location = New System.Drawing.Point(270, 86)
        Me.LabFreqTrans.Name = "LabFreqTrans"
        Me.LabFreqTrans.Size = New System.Drawing.Size(150, 20)
        Me.LabFreqTrans.TabIndex = 6
        '
        'btnShowKeyboard
        '
        Me.btnShowKeyboard.Location = New System.Drawing.Point(10, 140)
        Me.btnShowKeyboard.Name = "btnShowKeyboard"
        Me.btnShowKeyboard.Size = New System.Drawing.Size(160, 32)
        Me.btnShowKeyboard.TabIndex = 7
        Me.btnShowKeyboard.Text = "Clavier"
        Me.btnShowKeyboard.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.RadFrench)
        Me.GroupBox4.Controls.Add(Me.RadEnglish)
        Me.GroupBox4.Location = New System.Drawing.Point(462, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(290, 80)
        Me.GroupBox4.TabIndex = 8
        Me.GroupBox4.Text = "Langue"
        '
        'RadFrench
        '
        Me.RadFrench.Location = New System.Drawing.Point(12, 20)
        Me.RadFrench.Name = "RadFrench"
        Me.RadFrench.Size = New System.Drawing.Size(200, 24)
        Me.RadFrench.TabIndex = 0
        Me.RadFrench.Text = "Français"
        Me.RadFrench.UseVisualStyleBackColor = True
        '
        'RadEnglish
        '
        Me.RadEnglish.Location = New System.Drawing.Point(12, 46)
        Me.RadEnglish.Name = "RadEnglish"
        Me.RadEnglish.Size = New System.Drawing.Size(200, 24)
        Me.RadEnglish.TabIndex = 1
        Me.RadEnglish.Text = "English"
        Me.RadEnglish.UseVisualStyleBackColor = True
        '
        'ChkUsePassword
        '
        Me.ChkUsePassword.Location = New System.Drawing.Point(462, 104)
        Me.ChkUsePassword.Name = "ChkUsePassword"
        Me.ChkUsePassword.Size = New System.Drawing.Size(290, 24)
        Me.ChkUsePassword.TabIndex = 9
        Me.ChkUsePassword.Text = "Protéger les paramètres par un mot de passe"
        Me.ChkUsePassword.UseVisualStyleBackColor = True
        '
        'ButPassWord
        '
        Me.ButPassWord.Location = New System.Drawing.Point(462, 131)
        Me.ButPassWord.Name = "ButPassWord"
        Me.ButPassWord.Size = New System.Drawing.Size(220, 30)
        Me.ButPassWord.TabIndex = 10
        Me.ButPassWord.Text = "Changer le mot de passe..."
        Me.ButPassWord.UseVisualStyleBackColor = True
        '
        'chkUseMachineList
        '
        Me.chkUseMachineList.Location = New System.Drawing.Point(462, 178)
        Me.chkUseMachineList.Name = "chkUseMachineList"
        Me.chkUseMachineList.Size = New System.Drawing.Size(290, 24)
        Me.chkUseMachineList.TabIndex = 11
        Me.chkUseMachineList.Text = "Utiliser la liste des machines"
        Me.chkUseMachineList.UseVisualStyleBackColor = True
        '
        'btnMachineList
        '
        Me.btnMachineList.Enabled = False
        Me.btnMachineList.Location = New System.Drawing.Point(462, 205)
        Me.btnMachineList.Name = "btnMachineList"
        Me.btnMachineList.Size = New System.Drawing.Size(220, 30)
        Me.btnMachineList.TabIndex = 12
        Me.btnMachineList.Text = "Liste des machines..."
        Me.btnMachineList.UseVisualStyleBackColor = True
        '
        'ChkUsePanier
        '
        Me.ChkUsePanier.Location = New System.Drawing.Point(462, 252)
        Me.ChkUsePanier.Name = "ChkUsePanier"
        Me.ChkUsePanier.Size = New System.Drawing.Size(290, 24)
        Me.ChkUsePanier.TabIndex = 13
        Me.ChkUsePanier.Text = "Utiliser le panier"
        Me.ChkUsePanier.UseVisualStyleBackColor = True
        '
        'ButSettingVolume
        '
        Me.ButSettingVolume.Enabled = False
        Me.ButSettingVolume.Location = New System.Drawing.Point(462, 279)
        Me.ButSettingVolume.Name = "ButSettingVolume"
        Me.ButSettingVolume.Size = New System.Drawing.Size(220, 30)
        Me.ButSettingVolume.TabIndex = 14
        Me.ButSettingVolume.Text = "Réglages du panier..."
        Me.ButSettingVolume.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.CboCaracteres)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.cboCursorSize)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.CboScaleSize)
        Me.TabPage2.Controls.Add(Me.ChkBrigth)
        Me.TabPage2.Controls.Add(Me.ChkZoom)
        Me.TabPage2.Controls.Add(Me.ChkButGoto)
        Me.TabPage2.Controls.Add(Me.ChkAzimuth)
        Me.TabPage2.Controls.Add(Me.ChkGPSBut)
        Me.TabPage2.Controls.Add(Me.ChkSeeConf)
        Me.TabPage2.Controls.Add(Me.ChkSeeOpe)
        Me.TabPage2.Controls.Add(Me.ChkDoubPass)
        Me.TabPage2.Controls.Add(Me.ChkUseId)
        Me.TabPage2.Controls.Add(Me.ButSeeStatScarif)
        Me.TabPage2.Controls.Add(Me.ChkSeePDF)
        Me.TabPage2.Controls.Add(Me.VlButtonCheckBox)
        Me.TabPage2.Controls.Add(Me.ChkUseVKB)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(768, 504)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Affichage"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkTrails)
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Controls.Add(Me.lblTrailLength)
        Me.GroupBox5.Controls.Add(Me.btnModifyTrailLength)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.lblTrailPointsDistance)
        Me.GroupBox5.Controls.Add(Me.btnModifyTrailPointsDistance)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Controls.Add(Me.CboWithtrail)
        Me.GroupBox5.Controls.Add(Me.ChkAddTrace)
        Me.GroupBox5.Controls.Add(Me.ChkHideTrackPoint)
        Me.GroupBox5.Controls.Add(Me.ChkviewGPSStop)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(410, 240)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.Text = "Trace GPS"
        '
        'chkTrails
        '
        Me.chkTrails.Location = New System.Drawing.Point(10, 20)
        Me.chkTrails.Name = "chkTrails"
        Me.chkTrails.Size = New System.Drawing.Size(390, 24)
        Me.chkTrails.TabIndex = 0
        Me.chkTrails.Text = "Afficher la trace GPS"
        Me.chkTrails.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(10, 54)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(200, 20)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Longueur de la trace :"
        '
        'lblTrailLength
        '
        Me.lblTrailLength.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTrailLength.Location = New System.Drawing.Point(215, 54)
        Me.lblTrailLength.Name = "lblTrailLength"
        Me.lblTrailLength.Size = New System.Drawing.Size(80, 20)
        Me.lblTrailLength.TabIndex = 2
        Me.lblTrailLength.Text = "0"
        '
        'btnModifyTrailLength
        '
        Me.btnModifyTrailLength.Location = New System.Drawing.Point(305, 48)
        Me.btnModifyTrailLength.Name = "btnModifyTrailLength"
        Me.btnModifyTrailLength.Size = New System.Drawing.Size(95, 30)
        Me.btnModifyTrailLength.TabIndex = 3
        Me.btnModifyTrailLength.Text = "Modifier..."
        Me.btnModifyTrailLength.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(200, 20)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Distance entre les points :"
        '
        'lblTrailPointsDistance
        '
        Me.lblTrailPointsDistance.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTrailPointsDistance.Location = New System.Drawing.Point(215, 90)
        Me.lblTrailPointsDistance.Name = "lblTrailPointsDistance"
        Me.lblTrailPointsDistance.Size = New System.Drawing.Size(80, 20)
        Me.lblTrailPointsDistance.TabIndex = 5
        Me.lblTrailPointsDistance.Text = "0"
        '
        'btnModifyTrailPointsDistance
        '
        Me.btnModifyTrailPointsDistance.Location = New System.Drawing.Point(305, 84)
        Me.btnModifyTrailPointsDistance.Name = "btnModifyTrailPointsDistance"
        Me.btnModifyTrailPointsDistance.Size = New System.Drawing.Size(95, 30)
        Me.btnModifyTrailPointsDistance.TabIndex = 6
        Me.btnModifyTrailPointsDistance.Text = "Modifier..."
        Me.btnModifyTrailPointsDistance.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(10, 126)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(200, 20)
        Me.Label15.TabIndex = 7
        Me.Label15.Text = "Largeur de la trace :"
        '
        'CboWithtrail
        '
        Me.CboWithtrail.FormattingEnabled = True
        Me.CboWithtrail.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.CboWithtrail.Location = New System.Drawing.Point(215, 123)
        Me.CboWithtrail.Name = "CboWithtrail"
        Me.CboWithtrail.Size = New System.Drawing.Size(80, 21)
        Me.CboWithtrail.TabIndex = 8
        '
        'ChkAddTrace
        '
        Me.ChkAddTrace.Location = New System.Drawing.Point(10, 154)
        Me.ChkAddTrace.Name = "ChkAddTrace"
        Me.ChkAddTrace.Size = New System.Drawing.Size(390, 24)
        Me.ChkAddTrace.TabIndex = 9
        Me.ChkAddTrace.Text = "Ajouter la trace à la carte"
        Me.ChkAddTrace.UseVisualStyleBackColor = True
        '
        'ChkHideTrackPoint
        '
        Me.ChkHideTrackPoint.Enabled = False
        Me.ChkHideTrackPoint.Location = New System.Drawing.Point(10, 180)
        Me.ChkHideTrackPoint.Name = "ChkHideTrackPoint"
        Me.ChkHideTrackPoint.Size = New System.Drawing.Size(390, 24)
        Me.ChkHideTrackPoint.TabIndex = 10
        Me.ChkHideTrackPoint.Text = "Masquer les points de la trace"
        Me.ChkHideTrackPoint.UseVisualStyleBackColor = True
        '
        'ChkviewGPSStop
        '
        Me.ChkviewGPSStop.Location = New System.Drawing.Point(10, 206)
        Me.ChkviewGPSStop.Name = "ChkviewGPSStop"
        Me.ChkviewGPSStop.Size = New System.Drawing.Size(390, 24)
        Me.ChkviewGPSStop.TabIndex = 11
        Me.ChkviewGPSStop.Text = "Voir le bouton d'arrêt du GPS"
        Me.ChkviewGPSStop.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 270)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(200, 20)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Taille des caractères :"
        '
        'CboCaracteres
        '
        Me.CboCaracteres.FormattingEnabled = True
        Me.CboCaracteres.Items.AddRange(New Object() {"8", "10", "12", "14", "16", "18", "20", "24", "28"})
        Me.CboCaracteres.Location = New System.Drawing.Point(220, 267)
        Me.CboCaracteres.Name = "CboCaracteres"
        Me.CboCaracteres.Size = New System.Drawing.Size(80, 21)
        Me.CboCaracteres.TabIndex = 2
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(12, 302)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(200, 20)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "Taille du curseur GPS :"
        '
        'cboCursorSize
        '
        Me.cboCursorSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCursorSize.FormattingEnabled = True
        Me.cboCursorSize.Items.AddRange(New Object() {"Small", "Biggest", "Jumbo"})
        Me.cboCursorSize.Location = New System.Drawing.Point(220, 299)
        Me.cboCursorSize.Name = "cboCursorSize"
        Me.cboCursorSize.Size = New System.Drawing.Size(110, 21)
        Me.cboCursorSize.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 334)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(200, 20)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Taille de l'échelle :"
        '
        'CboScaleSize
        '
        Me.CboScaleSize.FormattingEnabled = True
        Me.CboScaleSize.Items.AddRange(New Object() {"8", "10", "12", "14", "16", "18", "20", "24"})
        Me.CboScaleSize.Location = New System.Drawing.Point(220, 331)
        Me.CboScaleSize.Name = "CboScaleSize"
        Me.CboScaleSize.Size = New System.Drawing.Size(80, 21)
        Me.CboScaleSize.TabIndex = 6
        '
        'ChkBrigth
        '
        Me.ChkBrigth.Location = New System.Drawing.Point(440, 12)
        Me.ChkBrigth.Name = "ChkBrigth"
        Me.ChkBrigth.Size = New System.Drawing.Size(310, 24)
        Me.ChkBrigth.TabIndex = 7
        Me.ChkBrigth.Text = "Voir le bouton de luminosité"
        Me.ChkBrigth.UseVisualStyleBackColor = True
        '
        'ChkZoom
        '
        Me.ChkZoom.Location = New System.Drawing.Point(440, 39)
        Me.ChkZoom.Name = "ChkZoom"
        Me.ChkZoom.Size = New System.Drawing.Size(310, 24)
        Me.ChkZoom.TabIndex = 8
        Me.ChkZoom.Text = "Voir la liste des zooms"
        Me.ChkZoom.UseVisualStyleBackColor = True
        '
        'ChkButGoto
        '
        Me.ChkButGoto.Location = New System.Drawing.Point(440, 66)
        Me.ChkButGoto.Name = "ChkButGoto"
        Me.ChkButGoto.Size = New System.Drawing.Size(310, 24)
        Me.ChkButGoto.TabIndex = 9
        Me.ChkButGoto.Text = "Voir le bouton « Aller à »"
        Me.ChkButGoto.UseVisualStyleBackColor = True
        '
        'ChkAzimuth
        '
        Me.ChkAzimuth.Location = New System.Drawing.Point(440, 93)
        Me.ChkAzimuth.Name = "ChkAzimuth"
        Me.ChkAzimuth.Size = New System.Drawing.Size(310, 24)
        Me.ChkAzimuth.TabIndex = 10
        Me.ChkAzimuth.Text = "Voir l'azimut"
        Me.ChkAzimuth.UseVisualStyleBackColor = True
        '
        'ChkGPSBut
        '
        Me.ChkGPSBut.Location = New System.Drawing.Point(440, 120)
        Me.ChkGPSBut.Name = "ChkGPSBut"
        Me.ChkGPSBut.Size = New System.Drawing.Size(310, 24)
        Me.ChkGPSBut.TabIndex = 11
        Me.ChkGPSBut.Text = "Voir le bouton GPS"
        Me.ChkGPSBut.UseVisualStyleBackColor = True
        '
        'ChkSeeConf
        '
        Me.ChkSeeConf.Location = New System.Drawing.Point(440, 147)
        Me.ChkSeeConf.Name = "ChkSeeConf"
        Me.ChkSeeConf.Size = New System.Drawing.Size(310, 24)
        Me.ChkSeeConf.TabIndex = 12
        Me.ChkSeeConf.Text = "Voir le bouton de configuration"
        Me.ChkSeeConf.UseVisualStyleBackColor = True
        '
        'ChkSeeOpe
        '
        Me.ChkSeeOpe.Location = New System.Drawing.Point(440, 174)
        Me.ChkSeeOpe.Name = "ChkSeeOpe"
        Me.ChkSeeOpe.Size = New System.Drawing.Size(310, 24)
        Me.ChkSeeOpe.TabIndex = 13
        Me.ChkSeeOpe.Text = "Voir le bouton des opérations"
        Me.ChkSeeOpe.UseVisualStyleBackColor = True
        '
        'ChkDoubPass
        '
        Me.ChkDoubPass.Location = New System.Drawing.Point(440, 201)
        Me.ChkDoubPass.Name = "ChkDoubPass"
        Me.ChkDoubPass.Size = New System.Drawing.Size(310, 24)
        Me.ChkDoubPass.TabIndex = 14
        Me.ChkDoubPass.Text = "Ajouter le bouton double passage"
        Me.ChkDoubPass.UseVisualStyleBackColor = True
        '
        'ChkUseId
        '
        Me.ChkUseId.Location = New System.Drawing.Point(440, 228)
        Me.ChkUseId.Name = "ChkUseId"
        Me.ChkUseId.Size = New System.Drawing.Size(310, 24)
        Me.ChkUseId.TabIndex = 15
        Me.ChkUseId.Text = "Voir le bouton d'identification"
        Me.ChkUseId.UseVisualStyleBackColor = True
        '
        'ButSeeStatScarif
        '
        Me.ButSeeStatScarif.Location = New System.Drawing.Point(440, 255)
        Me.ButSeeStatScarif.Name = "ButSeeStatScarif"
        Me.ButSeeStatScarif.Size = New System.Drawing.Size(310, 24)
        Me.ButSeeStatScarif.TabIndex = 16
        Me.ButSeeStatScarif.Text = "Voir le rapport de scarifiage"
        Me.ButSeeStatScarif.UseVisualStyleBackColor = True
        '
        'ChkSeePDF
        '
        Me.ChkSeePDF.Location = New System.Drawing.Point(440, 282)
        Me.ChkSeePDF.Name = "ChkSeePDF"
        Me.ChkSeePDF.Size = New System.Drawing.Size(310, 24)
        Me.ChkSeePDF.TabIndex = 17
        Me.ChkSeePDF.Text = "Voir le bouton PDF"
        Me.ChkSeePDF.UseVisualStyleBackColor = True
        '
        'VlButtonCheckBox
        '
        Me.VlButtonCheckBox.Location = New System.Drawing.Point(440, 309)
        Me.VlButtonCheckBox.Name = "VlButtonCheckBox"
        Me.VlButtonCheckBox.Size = New System.Drawing.Size(310, 24)
        Me.VlButtonCheckBox.TabIndex = 18
        Me.VlButtonCheckBox.Text = "Voir le bouton VL"
        Me.VlButtonCheckBox.UseVisualStyleBackColor = True
        '
        'ChkUseVKB
        '
        Me.ChkUseVKB.Location = New System.Drawing.Point(440, 336)
        Me.ChkUseVKB.Name = "ChkUseVKB"
        Me.ChkUseVKB.Size = New System.Drawing.Size(310, 24)
        Me.ChkUseVKB.TabIndex = 19
        Me.ChkUseVKB.Text = "Utiliser le clavier virtuel"
        Me.ChkUseVKB.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.ListCouche)
        Me.TabPage3.Controls.Add(Me.GroupBox7)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(768, 504)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Couches / Windows"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(12, 12)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(300, 20)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Couches de la carte :"
        '
        'ListCouche
        '
        Me.ListCouche.FormattingEnabled = True
        Me.ListCouche.Location = New System.Drawing.Point(12, 36)
        Me.ListCouche.Name = "ListCouche"
        Me.ListCouche.Size = New System.Drawing.Size(300, 290)
        Me.ListCouche.TabIndex = 1
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.ChkWinUpdate)
        Me.GroupBox7.Controls.Add(Me.ButOpenContPan)
        Me.GroupBox7.Controls.Add(Me.But_DisableFW)
        Me.GroupBox7.Controls.Add(Me.ButSetTablet)
        Me.GroupBox7.Controls.Add(Me.ButTeam)
        Me.GroupBox7.Controls.Add(Me.ButadresWifi)
        Me.GroupBox7.Location = New System.Drawing.Point(335, 12)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(420, 230)
        Me.GroupBox7.TabIndex = 2
        Me.GroupBox7.Text = "Windows"
        '
        'ChkWinUpdate
        '
        Me.ChkWinUpdate.Location = New System.Drawing.Point(10, 22)
        Me.ChkWinUpdate.Name = "ChkWinUpdate"
        Me.ChkWinUpdate.Size = New System.Drawing.Size(400, 24)
        Me.ChkWinUpdate.TabIndex = 0
        Me.ChkWinUpdate.Text = "Mises à jour de Windows"
        Me.ChkWinUpdate.UseVisualStyleBackColor = True
        '
        'ButOpenContPan
        '
        Me.ButOpenContPan.Location = New System.Drawing.Point(10, 58)
        Me.ButOpenContPan.Name = "ButOpenContPan"
        Me.ButOpenContPan.Size = New System.Drawing.Size(195, 34)
        Me.ButOpenContPan.TabIndex = 1
        Me.ButOpenContPan.Text = "Panneau de configuration"
        Me.ButOpenContPan.UseVisualStyleBackColor = True
        '
        'But_DisableFW
        '
        Me.But_DisableFW.Location = New System.Drawing.Point(215, 58)
        Me.But_DisableFW.Name = "But_DisableFW"
        Me.But_DisableFW.Size = New System.Drawing.Size(195, 34)
        Me.But_DisableFW.TabIndex = 2
        Me.But_DisableFW.Text = "Désactiver le pare-feu"
        Me.But_DisableFW.UseVisualStyleBackColor = True
        '
        'ButSetTablet
        '
        Me.ButSetTablet.Location = New System.Drawing.Point(10, 102)
        Me.ButSetTablet.Name = "ButSetTablet"
        Me.ButSetTablet.Size = New System.Drawing.Size(195, 34)
        Me.ButSetTablet.TabIndex = 3
        Me.ButSetTablet.Text = "Réglages de la tablette"
        Me.ButSetTablet.UseVisualStyleBackColor = True
        '
        'ButTeam
        '
        Me.ButTeam.Location = New System.Drawing.Point(215, 102)
        Me.ButTeam.Name = "ButTeam"
        Me.ButTeam.Size = New System.Drawing.Size(195, 34)
        Me.ButTeam.TabIndex = 4
        Me.ButTeam.Text = "Assistance à distance"
        Me.ButTeam.UseVisualStyleBackColor = True
        '
        'ButadresWifi
        '
        Me.ButadresWifi.Location = New System.Drawing.Point(10, 146)
        Me.ButadresWifi.Name = "ButadresWifi"
        Me.ButadresWifi.Size = New System.Drawing.Size(195, 34)
        Me.ButadresWifi.TabIndex = 5
        Me.ButadresWifi.Text = "Adresse Wi-Fi"
        Me.ButadresWifi.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.ChkUseMachTransfert)
        Me.TabPage4.Controls.Add(Me.GrpTransfert)
        Me.TabPage4.Controls.Add(Me.GrpProto)
        Me.TabPage4.Controls.Add(Me.GrpModeTr)
        Me.TabPage4.Controls.Add(Me.ChkSendData)
        Me.TabPage4.Controls.Add(Me.ChkReceiveData)
        Me.TabPage4.Controls.Add(Me.ChkSendWpts)
        Me.TabPage4.Controls.Add(Me.chkAllPoint)
        Me.TabPage4.Controls.Add(Me.Label9)
        Me.TabPage4.Controls.Add(Me.cboType)
        Me.TabPage4.Controls.Add(Me.ChkDeleteLine)
        Me.TabPage4.Controls.Add(Me.Label3)
        Me.TabPage4.Controls.Add(Me.TxtNbLine)
        Me.TabPage4.Controls.Add(Me.ButOpenDevice)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(768, 504)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Transfert"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'ChkUseMachTransfert
        '
        Me.ChkUseMachTransfert.Location = New System.Drawing.Point(12, 12)
        Me.ChkUseMachTransfert.Name = "ChkUseMachTransfert"
        Me.ChkUseMachTransfert.Size = New System.Drawing.Size(360, 24)
        Me.ChkUseMachTransfert.TabIndex = 0
        Me.ChkUseMachTransfert.Text = "Transfert entre machines"
        Me.ChkUseMachTransfert.UseVisualStyleBackColor = True
        '
        'GrpTransfert
        '
        Me.GrpTransfert.Controls.Add(Me.RadUseRadio)
        Me.GrpTransfert.Controls.Add(Me.CboPortRadio)
        Me.GrpTransfert.Controls.Add(Me.SeePortRadButton)
        Me.GrpTransfert.Controls.Add(Me.RadUseTransfertIP)
        Me.GrpTransfert.Enabled = False
        Me.GrpTransfert.Location = New System.Drawing.Point(12, 42)
        Me.GrpTransfert.Name = "GrpTransfert"
        Me.GrpTransfert.Size = New System.Drawing.Size(365, 95)
        Me.GrpTransfert.TabIndex = 1
        Me.GrpTransfert.Text = "Mode de transfert"
        '
        'RadUseRadio
        '
        Me.RadUseRadio.Location = New System.Drawing.Point(10, 22)
        Me.RadUseRadio.Name = "RadUseRadio"
        Me.RadUseRadio.Size = New System.Drawing.Size(100, 24)
        Me.RadUseRadio.TabIndex = 0
        Me.RadUseRadio.Text = "Radio"
        Me.RadUseRadio.UseVisualStyleBackColor = True
        '
        'CboPortRadio
        '
        Me.CboPortRadio.Enabled = False
        Me.CboPortRadio.FormattingEnabled = True
        Me.CboPortRadio.Location = New System.Drawing.Point(115, 24)
        Me.CboPortRadio.Name = "CboPortRadio"
        Me.CboPortRadio.Size = New System.Drawing.Size(120, 21)
        Me.CboPortRadio.TabIndex = 1
        '
        'SeePortRadButton
        '
        Me.SeePortRadButton.Location = New System.Drawing.Point(245, 20)
        Me.SeePortRadButton.Name = "SeePortRadButton"
        Me.SeePortRadButton.Size = New System.Drawing.Size(110, 28)
        Me.SeePortRadButton.TabIndex = 2
        Me.SeePortRadButton.Text = "Voir les ports"
        Me.SeePortRadButton.UseVisualStyleBackColor = True
        '
        'RadUseTransfertIP
        '
        Me.RadUseTransfertIP.Location = New System.Drawing.Point(10, 56)
        Me.RadUseTransfertIP.Name = "RadUseTransfertIP"
        Me.RadUseTransfertIP.Size = New System.Drawing.Size(200, 24)
        Me.RadUseTransfertIP.TabIndex = 3
        Me.RadUseTransfertIP.Text = "Transfert IP"
        Me.RadUseTransfertIP.UseVisualStyleBackColor = True
        '
        'GrpProto
        '
        Me.GrpProto.Controls.Add(Me.radRequestToSend)
        Me.GrpProto.Controls.Add(Me.radXonXoff)
        Me.GrpProto.Enabled = False
        Me.GrpProto.Location = New System.Drawing.Point(12, 147)
        Me.GrpProto.Name = "GrpProto"
        Me.GrpProto.Size = New System.Drawing.Size(365, 80)
        Me.GrpProto.TabIndex = 2
        Me.GrpProto.Text = "Protocole radio"
        '
        'radRequestToSend
        '
        Me.radRequestToSend.Checked = True
        Me.radRequestToSend.Location = New System.Drawing.Point(10, 22)
        Me.radRequestToSend.Name = "radRequestToSend"
        Me.radRequestToSend.Size = New System.Drawing.Size(340, 24)
        Me.radRequestToSend.TabIndex = 0
        Me.radRequestToSend.TabStop = True
        Me.radRequestToSend.Text = "RTS / CTS (Request To Send)"
        Me.radRequestToSend.UseVisualStyleBackColor = True
        '
        'radXonXoff
        '
        Me.radXonXoff.Location = New System.Drawing.Point(10, 48)
        Me.radXonXoff.Name = "radXonXoff"
        Me.radXonXoff.Size = New System.Drawing.Size(340, 24)
        Me.radXonXoff.TabIndex = 1
        Me.radXonXoff.Text = "Xon / Xoff"
        Me.radXonXoff.UseVisualStyleBackColor = True
        '
        'GrpModeTr
        '
        Me.GrpModeTr.Controls.Add(Me.RadSendAuto)
        Me.GrpModeTr.Controls.Add(Me.RadSendManuel)
        Me.GrpModeTr.Enabled = False
        Me.GrpModeTr.Location = New System.Drawing.Point(12, 237)
        Me.GrpModeTr.Name = "GrpModeTr"
        Me.GrpModeTr.Size = New System.Drawing.Size(365, 80)
        Me.GrpModeTr.TabIndex = 3
        Me.GrpModeTr.Text = "Mode d'envoi"
        '
        'RadSendAuto
        '
        Me.RadSendAuto.Checked = True
        Me.RadSendAuto.Location = New System.Drawing.Point(10, 22)
        Me.RadSendAuto.Name = "RadSendAuto"
        Me.RadSendAuto.Size = New System.Drawing.Size(340, 24)
        Me.RadSendAuto.TabIndex = 0
        Me.RadSendAuto.TabStop = True
        Me.RadSendAuto.Text = "Envoi automatique"
        Me.RadSendAuto.UseVisualStyleBackColor = True
        '
        'RadSendManuel
        '
        Me.RadSendManuel.Location = New System.Drawing.Point(10, 48)
        Me.RadSendManuel.Name = "RadSendManuel"
        Me.RadSendManuel.Size = New System.Drawing.Size(340, 24)
        Me.RadSendManuel.TabIndex = 1
        Me.RadSendManuel.Text = "Envoi manuel"
        Me.RadSendManuel.UseVisualStyleBackColor = True
        '
        'ChkSendData
        '
        Me.ChkSendData.Enabled = False
        Me.ChkSendData.Location = New System.Drawing.Point(395, 12)
        Me.ChkSendData.Name = "ChkSendData"
        Me.ChkSendData.Size = New System.Drawing.Size(360, 24)
        Me.ChkSendData.TabIndex = 4
        Me.ChkSendData.Text = "Envoyer les données"
        Me.ChkSendData.UseVisualStyleBackColor = True
        '
        'ChkReceiveData
        '
        Me.ChkReceiveData.Enabled = False
        Me.ChkReceiveData.Location = New System.Drawing.Point(395, 38)
        Me.ChkReceiveData.Name = "ChkReceiveData"
        Me.ChkReceiveData.Size = New System.Drawing.Size(360, 24)
        Me.ChkReceiveData.TabIndex = 5
        Me.ChkReceiveData.Text = "Recevoir les données"
        Me.ChkReceiveData.UseVisualStyleBackColor = True
        '
        'ChkSendWpts
        '
        Me.ChkSendWpts.Location = New System.Drawing.Point(395, 64)
        Me.ChkSendWpts.Name = "ChkSendWpts"
        Me.ChkSendWpts.Size = New System.Drawing.Size(360, 24)
        Me.ChkSendWpts.TabIndex = 6
        Me.ChkSendWpts.Text = "Envoyer les waypoints"
        Me.ChkSendWpts.UseVisualStyleBackColor = True
        '
        'chkAllPoint
        '
        Me.chkAllPoint.Location = New System.Drawing.Point(395, 90)
        Me.chkAllPoint.Name = "chkAllPoint"
        Me.chkAllPoint.Size = New System.Drawing.Size(360, 24)
        Me.chkAllPoint.TabIndex = 7
        Me.chkAllPoint.Text = "Envoyer tous les points"
        Me.chkAllPoint.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(395, 127)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(170, 20)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Couleur de transfert :"
        '
        'cboType
        '
        Me.cboType.FormattingEnabled = True
        Me.cboType.Location = New System.Drawing.Point(570, 124)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(150, 21)
        Me.cboType.TabIndex = 9
        '
        'ChkDeleteLine
        '
        Me.ChkDeleteLine.Location = New System.Drawing.Point(395, 160)
        Me.ChkDeleteLine.Name = "ChkDeleteLine"
        Me.ChkDeleteLine.Size = New System.Drawing.Size(360, 24)
        Me.ChkDeleteLine.TabIndex = 10
        Me.ChkDeleteLine.Text = "Supprimer les anciennes lignes de transfert"
        Me.ChkDeleteLine.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(395, 193)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(170, 20)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Lignes à garder :"
        '
        'TxtNbLine
        '
        Me.TxtNbLine.Enabled = False
        Me.TxtNbLine.Location = New System.Drawing.Point(570, 190)
        Me.TxtNbLine.Name = "TxtNbLine"
        Me.TxtNbLine.Size = New System.Drawing.Size(100, 20)
        Me.TxtNbLine.TabIndex = 12
        '
        'ButOpenDevice
        '
        Me.ButOpenDevice.Location = New System.Drawing.Point(395, 230)
        Me.ButOpenDevice.Name = "ButOpenDevice"
        Me.ButOpenDevice.Size = New System.Drawing.Size(250, 34)
        Me.ButOpenDevice.TabIndex = 13
        Me.ButOpenDevice.Text = "Ouvrir le périphérique"
        Me.ButOpenDevice.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox9)
        Me.TabPage5.Controls.Add(Me.ChkSweep)
        Me.TabPage5.Controls.Add(Me.ChkaddLog)
        Me.TabPage5.Controls.Add(Me.GroupBox8)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(768, 504)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Capteurs"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.chkUseBluetoothSensor)
        Me.GroupBox9.Controls.Add(Me.Label16)
        Me.GroupBox9.Controls.Add(Me.cboPortsBluetoothSensor)
        Me.GroupBox9.Controls.Add(Me.ButPortSca)
        Me.GroupBox9.Controls.Add(Me.But_Find_BT)
        Me.GroupBox9.Controls.Add(Me.Lab_Err_Sca)
        Me.GroupBox9.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(740, 140)
        Me.GroupBox9.TabIndex = 0
        Me.GroupBox9.Text = "Capteur Bluetooth"
        '
        'chkUseBluetoothSensor
        '
        Me.chkUseBluetoothSensor.Location = New System.Drawing.Point(10, 20)
        Me.chkUseBluetoothSensor.Name = "chkUseBluetoothSensor"
        Me.chkUseBluetoothSensor.Size = New System.Drawing.Size(400, 24)
        Me.chkUseBluetoothSensor.TabIndex = 0
        Me.chkUseBluetoothSensor.Text = "Utiliser le capteur Bluetooth"
        Me.chkUseBluetoothSensor.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.Enabled = False
        Me.Label16.Location = New System.Drawing.Point(10, 55)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(120, 20)
        Me.Label16.TabIndex = 1
        Me.Label16.Text = "Port du capteur :"
        '
        'cboPortsBluetoothSensor
        '
        Me.cboPortsBluetoothSensor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPortsBluetoothSensor.Enabled = False
        Me.cboPortsBluetoothSensor.FormattingEnabled = True
        Me.cboPortsBluetoothSensor.Location = New System.Drawing.Point(135, 52)
        Me.cboPortsBluetoothSensor.Name = "cboPortsBluetoothSensor"
        Me.cboPortsBluetoothSensor.Size = New System.Drawing.Size(130, 21)
        Me.cboPortsBluetoothSensor.TabIndex = 2
        '
        'ButPortSca
        '
        Me.ButPortSca.Enabled = False
        Me.ButPortSca.Location = New System.Drawing.Point(275, 48)
        Me.ButPortSca.Name = "ButPortSca"
        Me.ButPortSca.Size = New System.Drawing.Size(130, 28)
        Me.ButPortSca.TabIndex = 3
        Me.ButPortSca.Text = "Voir les ports"
        Me.ButPortSca.UseVisualStyleBackColor = True
        '
        'But_Find_BT
        '
        Me.But_Find_BT.Enabled = False
        Me.But_Find_BT.Location = New System.Drawing.Point(415, 48)
        Me.But_Find_BT.Name = "But_Find_BT"
        Me.But_Find_BT.Size = New System.Drawing.Size(190, 28)
        Me.But_Find_BT.TabIndex = 4
        Me.But_Find_BT.Text = "Rechercher en Bluetooth..."
        Me.But_Find_BT.UseVisualStyleBackColor = True
        '
        'Lab_Err_Sca
        '
        Me.Lab_Err_Sca.Location = New System.Drawing.Point(10, 90)
        Me.Lab_Err_Sca.Name = "Lab_Err_Sca"
        Me.Lab_Err_Sca.Size = New System.Drawing.Size(720, 20)
        Me.Lab_Err_Sca.TabIndex = 5
        '
        'ChkSweep
        '
        Me.ChkSweep.Enabled = False
        Me.ChkSweep.Location = New System.Drawing.Point(12, 160)
        Me.ChkSweep.Name = "ChkSweep"
        Me.ChkSweep.Size = New System.Drawing.Size(360, 24)
        Me.ChkSweep.TabIndex = 1
        Me.ChkSweep.Text = "Balayage (transporteur)"
        Me.ChkSweep.UseVisualStyleBackColor = True
        '
        'ChkaddLog
        '
        Me.ChkaddLog.Location = New System.Drawing.Point(12, 186)
        Me.ChkaddLog.Name = "ChkaddLog"
        Me.ChkaddLog.Size = New System.Drawing.Size(360, 24)
        Me.ChkaddLog.TabIndex = 2
        Me.ChkaddLog.Text = "Ajouter le suivi à la carte"
        Me.ChkaddLog.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.RadLogmate)
        Me.GroupBox8.Controls.Add(Me.RadWaratha)
        Me.GroupBox8.Controls.Add(Me.RadRenvalia)
        Me.GroupBox8.Controls.Add(Me.ButSeachDataBase)
        Me.GroupBox8.Controls.Add(Me.Label28)
        Me.GroupBox8.Controls.Add(Me.LabDbLogMate)
        Me.GroupBox8.Controls.Add(Me.ChkstatFromHead)
        Me.GroupBox8.Controls.Add(Me.ButPonseeManuel)
        Me.GroupBox8.Controls.Add(Me.MainProgressBar)
        Me.GroupBox8.Location = New System.Drawing.Point(12, 218)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(740, 270)
        Me.GroupBox8.TabIndex = 3
        Me.GroupBox8.Text = "Données de la tête d'abattage"
        '
        'RadLogmate
        '
        Me.RadLogmate.Location = New System.Drawing.Point(10, 22)
        Me.RadLogmate.Name = "RadLogmate"
        Me.RadLogmate.Size = New System.Drawing.Size(150, 24)
        Me.RadLogmate.TabIndex = 0
        Me.RadLogmate.Text = "LogMate"
        Me.RadLogmate.UseVisualStyleBackColor = True
        '
        'RadWaratha
        '
        Me.RadWaratha.Location = New System.Drawing.Point(170, 22)
        Me.RadWaratha.Name = "RadWaratha"
        Me.RadWaratha.Size = New System.Drawing.Size(150, 24)
        Me.RadWaratha.TabIndex = 1
        Me.RadWaratha.Text = "Waratah"
        Me.RadWaratha.UseVisualStyleBackColor = True
        '
        'RadRenvalia
        '
        Me.RadRenvalia.Location = New System.Drawing.Point(330, 22)
        Me.RadRenvalia.Name = "RadRenvalia"
        Me.RadRenvalia.Size = New System.Drawing.Size(150, 24)
        Me.RadRenvalia.TabIndex = 2
        Me.RadRenvalia.Text = "Renvalia"
        Me.RadRenvalia.UseVisualStyleBackColor = True
        '
        'ButSeachDataBase
        '
        Me.ButSeachDataBase.Location = New System.Drawing.Point(10, 56)
        Me.ButSeachDataBase.Name = "ButSeachDataBase"
        Me.ButSeachDataBase.Size = New System.Drawing.Size(230, 32)
        Me.ButSeachDataBase.TabIndex = 3
        Me.ButSeachDataBase.Text = "Rechercher la base de données"
        Me.ButSeachDataBase.UseVisualStyleBackColor = True
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(250, 64)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(110, 20)
        Me.Label28.TabIndex = 4
        Me.Label28.Text = "Base de données :"
        '
        'LabDbLogMate
        '
        Me.LabDbLogMate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabDbLogMate.Location = New System.Drawing.Point(365, 64)
        Me.LabDbLogMate.Name = "LabDbLogMate"
        Me.LabDbLogMate.Size = New System.Drawing.Size(365, 20)
        Me.LabDbLogMate.TabIndex = 5
        '
        'ChkstatFromHead
        '
        Me.ChkstatFromHead.Location = New System.Drawing.Point(10, 100)
        Me.ChkstatFromHead.Name = "ChkstatFromHead"
        Me.ChkstatFromHead.Size = New System.Drawing.Size(400, 24)
        Me.ChkstatFromHead.TabIndex = 6
        Me.ChkstatFromHead.Text = "Statistiques de la tête d'abattage"
        Me.ChkstatFromHead.UseVisualStyleBackColor = True
        '
        'ButPonseeManuel
        '
        Me.ButPonseeManuel.Location = New System.Drawing.Point(10, 134)
        Me.ButPonseeManuel.Name = "ButPonseeManuel"
        Me.ButPonseeManuel.Size = New System.Drawing.Size(230, 32)
        Me.ButPonseeManuel.TabIndex = 7
        Me.ButPonseeManuel.Text = "Importation Ponsse manuelle"
        Me.ButPonseeManuel.UseVisualStyleBackColor = True
        '
        'MainProgressBar
        '
        Me.MainProgressBar.Location = New System.Drawing.Point(10, 180)
        Me.MainProgressBar.Name = "MainProgressBar"
        Me.MainProgressBar.Size = New System.Drawing.Size(720, 23)
        Me.MainProgressBar.TabIndex = 8
        Me.MainProgressBar.Visible = False
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.ChkUseFTP)
        Me.TabPage6.Controls.Add(Me.GrpFTP)
        Me.TabPage6.Controls.Add(Me.GroupBox3)
        Me.TabPage6.Controls.Add(Me.GroupBox2)
        Me.TabPage6.Controls.Add(Me.ButExpConfig)
        Me.TabPage6.Controls.Add(Me.ButimpConf)
        Me.TabPage6.Controls.Add(Me.PbConf)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(768, 504)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "FTP / Archives"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'ChkUseFTP
        '
        Me.ChkUseFTP.Location = New System.Drawing.Point(12, 8)
        Me.ChkUseFTP.Name = "ChkUseFTP"
        Me.ChkUseFTP.Size = New System.Drawing.Size(300, 24)
        Me.ChkUseFTP.TabIndex = 0
        Me.ChkUseFTP.Text = "Utiliser le transfert FTP"
        Me.ChkUseFTP.UseVisualStyleBackColor = True
        '
        'GrpFTP
        '
        Me.GrpFTP.Controls.Add(Me.Label18)
        Me.GrpFTP.Controls.Add(Me.txtFtpHost)
        Me.GrpFTP.Controls.Add(Me.Label19)
        Me.GrpFTP.Controls.Add(Me.txtFtpPort)
        Me.GrpFTP.Controls.Add(Me.Label20)
        Me.GrpFTP.Controls.Add(Me.txtFtpUser)
        Me.GrpFTP.Controls.Add(Me.Label21)
        Me.GrpFTP.Controls.Add(Me.txtFtpPassword)
        Me.GrpFTP.Controls.Add(Me.Label22)
        Me.GrpFTP.Controls.Add(Me.txtFtpLocation)
        Me.GrpFTP.Controls.Add(Me.ChkSFTP)
        Me.GrpFTP.Controls.Add(Me.ButImpFilePWD)
        Me.GrpFTP.Controls.Add(Me.RadFTPAuto)
        Me.GrpFTP.Controls.Add(Me.RadFtpManuel)
        Me.GrpFTP.Controls.Add(Me.Label29)
        Me.GrpFTP.Controls.Add(Me.CboFTP_Hrs)
        Me.GrpFTP.Controls.Add(Me.Label30)
        Me.GrpFTP.Controls.Add(Me.ChkFtpReussi)
        Me.GrpFTP.Enabled = False
        Me.GrpFTP.Location = New System.Drawing.Point(12, 36)
        Me.GrpFTP.Name = "GrpFTP"
        Me.GrpFTP.Size = New System.Drawing.Size(430, 330)
        Me.GrpFTP.TabIndex = 1
        Me.GrpFTP.Text = "FTP"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(10, 27)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(110, 20)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Serveur :"
        '
        'txtFtpHost
        '
        Me.txtFtpHost.Location = New System.Drawing.Point(125, 24)
        Me.txtFtpHost.Name = "txtFtpHost"
        Me.txtFtpHost.Size = New System.Drawing.Size(290, 20)
        Me.txtFtpHost.TabIndex = 1
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(10, 55)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(110, 20)
        Me.Label19.TabIndex = 2
        Me.Label19.Text = "Port :"
        '
        'txtFtpPort
        '
        Me.txtFtpPort.Location = New System.Drawing.Point(125, 52)
        Me.txtFtpPort.Name = "txtFtpPort"
        Me.txtFtpPort.Size = New System.Drawing.Size(80, 20)
        Me.txtFtpPort.TabIndex = 3
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(10, 83)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(110, 20)
        Me.Label20.TabIndex = 4
        Me.Label20.Text = "Utilisateur :"
        '
        'txtFtpUser
        '
        Me.txtFtpUser.Location = New System.Drawing.Point(125, 80)
        Me.txtFtpUser.Name = "txtFtpUser"
        Me.txtFtpUser.Size = New System.Drawing.Size(290, 20)
        Me.txtFtpUser.TabIndex = 5
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(10, 111)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(110, 20)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = "Mot de passe :"
        '
        'txtFtpPassword
        '
        Me.txtFtpPassword.Location = New System.Drawing.Point(125, 108)
        Me.txtFtpPassword.Name = "txtFtpPassword"
        Me.txtFtpPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtFtpPassword.Size = New System.Drawing.Size(290, 20)
        Me.txtFtpPassword.TabIndex = 7
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(10, 139)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(110, 20)
        Me.Label22.TabIndex = 8
        Me.Label22.Text = "Répertoire :"
        '
        'txtFtpLocation
        '
        Me.txtFtpLocation.Location = New System.Drawing.Point(125, 136)
        Me.txtFtpLocation.Name = "txtFtpLocation"
        Me.txtFtpLocation.Size = New System.Drawing.Size(290, 20)
        Me.txtFtpLocation.TabIndex = 9
        '
        'ChkSFTP
        '
        Me.ChkSFTP.Location = New System.Drawing.Point(10, 166)
        Me.ChkSFTP.Name = "ChkSFTP"
        Me.ChkSFTP.Size = New System.Drawing.Size(200, 24)
        Me.ChkSFTP.TabIndex = 10
        Me.ChkSFTP.Text = "FTP sécurisé (SFTP)"
        Me.ChkSFTP.UseVisualStyleBackColor = True
        '
        'ButImpFilePWD
        '
        Me.ButImpFilePWD.Location = New System.Drawing.Point(215, 163)
        Me.ButImpFilePWD.Name = "ButImpFilePWD"
        Me.ButImpFilePWD.Size = New System.Drawing.Size(200, 30)
        Me.ButImpFilePWD.TabIndex = 11
        Me.ButImpFilePWD.Text = "Importer les accès..."
        Me.ButImpFilePWD.UseVisualStyleBackColor = True
        '
        'RadFTPAuto
        '
        Me.RadFTPAuto.Checked = True
        Me.RadFTPAuto.Location = New System.Drawing.Point(10, 200)
        Me.RadFTPAuto.Name = "RadFTPAuto"
        Me.RadFTPAuto.Size = New System.Drawing.Size(200, 24)
        Me.RadFTPAuto.TabIndex = 12
        Me.RadFTPAuto.TabStop = True
        Me.RadFTPAuto.Text = "Envoi automatique"
        Me.RadFTPAuto.UseVisualStyleBackColor = True
        '
        'RadFtpManuel
        '
        Me.RadFtpManuel.Location = New System.Drawing.Point(215, 200)
        Me.RadFtpManuel.Name = "RadFtpManuel"
        Me.RadFtpManuel.Size = New System.Drawing.Size(200, 24)
        Me.RadFtpManuel.TabIndex = 13
        Me.RadFtpManuel.Text = "Envoi manuel"
        Me.RadFtpManuel.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(10, 237)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(110, 20)
        Me.Label29.TabIndex = 14
        Me.Label29.Text = "Envoyer toutes les"
        '
        'CboFTP_Hrs
        '
        Me.CboFTP_Hrs.FormattingEnabled = True
        Me.CboFTP_Hrs.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12"})
        Me.CboFTP_Hrs.Location = New System.Drawing.Point(125, 234)
        Me.CboFTP_Hrs.Name = "CboFTP_Hrs"
        Me.CboFTP_Hrs.Size = New System.Drawing.Size(60, 21)
        Me.CboFTP_Hrs.TabIndex = 15
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(190, 237)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(80, 20)
        Me.Label30.TabIndex = 16
        Me.Label30.Text = "heures"
        '
        'ChkFtpReussi
        '
        Me.ChkFtpReussi.Location = New System.Drawing.Point(10, 266)
        Me.ChkFtpReussi.Name = "ChkFtpReussi"
        Me.ChkFtpReussi.Size = New System.Drawing.Size(400, 24)
        Me.ChkFtpReussi.TabIndex = 17
        Me.ChkFtpReussi.Text = "Message quand le transfert a réussi"
        Me.ChkFtpReussi.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ChkArchive)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.CboJourArchive)
        Me.GroupBox3.Controls.Add(Me.lblArchiveDir)
        Me.GroupBox3.Controls.Add(Me.btnSelectFolder)
        Me.GroupBox3.Controls.Add(Me.ChkArchiveWpts)
        Me.GroupBox3.Location = New System.Drawing.Point(455, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(300, 185)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.Text = "Archivage"
        '
        'ChkArchive
        '
        Me.ChkArchive.Location = New System.Drawing.Point(10, 20)
        Me.ChkArchive.Name = "ChkArchive"
        Me.ChkArchive.Size = New System.Drawing.Size(280, 24)
        Me.ChkArchive.TabIndex = 0
        Me.ChkArchive.Text = "Archivage automatique"
        Me.ChkArchive.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(10, 53)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 20)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Jour d'archivage :"
        '
        'CboJourArchive
        '
        Me.CboJourArchive.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboJourArchive.Enabled = False
        Me.CboJourArchive.FormattingEnabled = True
        Me.CboJourArchive.Items.AddRange(New Object() {"Lundi", "Mardi", "Mercredi", "Jeudi", "Vendredi", "Samedi", "Dimanche"})
        Me.CboJourArchive.Location = New System.Drawing.Point(135, 50)
        Me.CboJourArchive.Name = "CboJourArchive"
        Me.CboJourArchive.Size = New System.Drawing.Size(150, 21)
        Me.CboJourArchive.TabIndex = 2
        '
        'lblArchiveDir
        '
        Me.lblArchiveDir.AutoEllipsis = True
        Me.lblArchiveDir.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblArchiveDir.Location = New System.Drawing.Point(10, 80)
        Me.lblArchiveDir.Name = "lblArchiveDir"
        Me.lblArchiveDir.Size = New System.Drawing.Size(280, 36)
        Me.lblArchiveDir.TabIndex = 3
        '
        'btnSelectFolder
        '
        Me.btnSelectFolder.Location = New System.Drawing.Point(10, 120)
        Me.btnSelectFolder.Name = "btnSelectFolder"
        Me.btnSelectFolder.Size = New System.Drawing.Size(180, 30)
        Me.btnSelectFolder.TabIndex = 4
        Me.btnSelectFolder.Text = "Choisir le répertoire..."
        Me.btnSelectFolder.UseVisualStyleBackColor = True
        '
        'ChkArchiveWpts
        '
        Me.ChkArchiveWpts.Location = New System.Drawing.Point(10, 154)
        Me.ChkArchiveWpts.Name = "ChkArchiveWpts"
        Me.ChkArchiveWpts.Size = New System.Drawing.Size(280, 24)
        Me.ChkArchiveWpts.TabIndex = 5
        Me.ChkArchiveWpts.Text = "Archiver les waypoints"
        Me.ChkArchiveWpts.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ChkUseMSD)
        Me.GroupBox2.Controls.Add(Me.LabCarteSD)
        Me.GroupBox2.Controls.Add(Me.ButCarteSD)
        Me.GroupBox2.Location = New System.Drawing.Point(455, 200)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(300, 125)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.Text = "Carte micro SD"
        '
        'ChkUseMSD
        '
        Me.ChkUseMSD.Location = New System.Drawing.Point(10, 20)
        Me.ChkUseMSD.Name = "ChkUseMSD"
        Me.ChkUseMSD.Size = New System.Drawing.Size(280, 24)
        Me.ChkUseMSD.TabIndex = 0
        Me.ChkUseMSD.Text = "Utiliser la carte micro SD"
        Me.ChkUseMSD.UseVisualStyleBackColor = True
        '
        'LabCarteSD
        '
        Me.LabCarteSD.AutoEllipsis = True
        Me.LabCarteSD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabCarteSD.Location = New System.Drawing.Point(10, 48)
        Me.LabCarteSD.Name = "LabCarteSD"
        Me.LabCarteSD.Size = New System.Drawing.Size(280, 36)
        Me.LabCarteSD.TabIndex = 1
        '
        'ButCarteSD
        '
        Me.ButCarteSD.Location = New System.Drawing.Point(10, 88)
        Me.ButCarteSD.Name = "ButCarteSD"
        Me.ButCarteSD.Size = New System.Drawing.Size(180, 30)
        Me.ButCarteSD.TabIndex = 2
        Me.ButCarteSD.Text = "Choisir la carte..."
        Me.ButCarteSD.UseVisualStyleBackColor = True
        '
        'ButExpConfig
        '
        Me.ButExpConfig.Location = New System.Drawing.Point(455, 335)
        Me.ButExpConfig.Name = "ButExpConfig"
        Me.ButExpConfig.Size = New System.Drawing.Size(145, 34)
        Me.ButExpConfig.TabIndex = 4
        Me.ButExpConfig.Text = "Exporter la configuration"
        Me.ButExpConfig.UseVisualStyleBackColor = True
        '
        'ButimpConf
        '
        Me.ButimpConf.Location = New System.Drawing.Point(610, 335)
        Me.ButimpConf.Name = "ButimpConf"
        Me.ButimpConf.Size = New System.Drawing.Size(145, 34)
        Me.ButimpConf.TabIndex = 5
        Me.ButimpConf.Text = "Importer la configuration"
        Me.ButimpConf.UseVisualStyleBackColor = True
        '
        'PbConf
        '
        Me.PbConf.Location = New System.Drawing.Point(455, 377)
        Me.PbConf.Name = "PbConf"
        Me.PbConf.Size = New System.Drawing.Size(300, 20)
        Me.PbConf.TabIndex = 6
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.chkRadioTransferIP)
        Me.TabPage7.Controls.Add(Me.Label11)
        Me.TabPage7.Controls.Add(Me.txtRadioIpTransferAddress)
        Me.TabPage7.Controls.Add(Me.btnGetIpAdresses)
        Me.TabPage7.Controls.Add(Me.Label25)
        Me.TabPage7.Controls.Add(Me.txtRadioIpTransferPort)
        Me.TabPage7.Controls.Add(Me.Label26)
        Me.TabPage7.Controls.Add(Me.txtIpTransferSleep)
        Me.TabPage7.Controls.Add(Me.Label27)
        Me.TabPage7.Controls.Add(Me.radTCP)
        Me.TabPage7.Controls.Add(Me.radUDP)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(768, 504)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Transfert IP"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'chkRadioTransferIP
        '
        Me.chkRadioTransferIP.Location = New System.Drawing.Point(12, 12)
        Me.chkRadioTransferIP.Name = "chkRadioTransferIP"
        Me.chkRadioTransferIP.Size = New System.Drawing.Size(360, 24)
        Me.chkRadioTransferIP.TabIndex = 0
        Me.chkRadioTransferIP.Text = "Transfert radio par IP"
        Me.chkRadioTransferIP.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(12, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(120, 20)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Adresse IP :"
        '
        'txtRadioIpTransferAddress
        '
        Me.txtRadioIpTransferAddress.Enabled = False
        Me.txtRadioIpTransferAddress.Location = New System.Drawing.Point(135, 45)
        Me.txtRadioIpTransferAddress.Name = "txtRadioIpTransferAddress"
        Me.txtRadioIpTransferAddress.Size = New System.Drawing.Size(160, 20)
        Me.txtRadioIpTransferAddress.TabIndex = 2
        '
        'btnGetIpAdresses
        '
        Me.btnGetIpAdresses.Location = New System.Drawing.Point(305, 41)
        Me.btnGetIpAdresses.Name = "btnGetIpAdresses"
        Me.btnGetIpAdresses.Size = New System.Drawing.Size(200, 28)
        Me.btnGetIpAdresses.TabIndex = 3
        Me.btnGetIpAdresses.Text = "Adresse de cette tablette"
        Me.btnGetIpAdresses.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(12, 80)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(120, 20)
        Me.Label25.TabIndex = 4
        Me.Label25.Text = "Port :"
        '
        'txtRadioIpTransferPort
        '
        Me.txtRadioIpTransferPort.Enabled = False
        Me.txtRadioIpTransferPort.Location = New System.Drawing.Point(135, 77)
        Me.txtRadioIpTransferPort.Name = "txtRadioIpTransferPort"
        Me.txtRadioIpTransferPort.Size = New System.Drawing.Size(80, 20)
        Me.txtRadioIpTransferPort.TabIndex = 5
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(12, 112)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(120, 20)
        Me.Label26.TabIndex = 6
        Me.Label26.Text = "Délai d'envoi :"
        '
        'txtIpTransferSleep
        '
        Me.txtIpTransferSleep.Location = New System.Drawing.Point(135, 109)
        Me.txtIpTransferSleep.Name = "txtIpTransferSleep"
        Me.txtIpTransferSleep.Size = New System.Drawing.Size(80, 20)
        Me.txtIpTransferSleep.TabIndex = 7
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(220, 112)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(40, 20)
        Me.Label27.TabIndex = 8
        Me.Label27.Text = "ms"
        '
        'radTCP
        '
        Me.radTCP.Location = New System.Drawing.Point(12, 142)
        Me.radTCP.Name = "radTCP"
        Me.radTCP.Size = New System.Drawing.Size(100, 24)
        Me.radTCP.TabIndex = 9
        Me.radTCP.Text = "TCP"
        Me.radTCP.UseVisualStyleBackColor = True
        '
        'radUDP
        '
        Me.radUDP.Location = New System.Drawing.Point(120, 142)
        Me.radUDP.Name = "radUDP"
        Me.radUDP.Size = New System.Drawing.Size(100, 24)
        Me.radUDP.TabIndex = 10
        Me.radUDP.Text = "UDP"
        Me.radUDP.UseVisualStyleBackColor = True
        '
        'btnEnregistrer
        '
        Me.btnEnregistrer.Location = New System.Drawing.Point(518, 552)
        Me.btnEnregistrer.Name = "btnEnregistrer"
        Me.btnEnregistrer.Size = New System.Drawing.Size(130, 36)
        Me.btnEnregistrer.TabIndex = 1
        Me.btnEnregistrer.Text = "Enregistrer"
        Me.btnEnregistrer.UseVisualStyleBackColor = True
        '
        'btnAnnuler
        '
        Me.btnAnnuler.Location = New System.Drawing.Point(658, 552)
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.Size = New System.Drawing.Size(130, 36)
        Me.btnAnnuler.TabIndex = 2
        Me.btnAnnuler.Text = "Annuler"
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.SetToolTip(Me.LabFreqAba, "Cliquer pour modifier la fréquence")
        Me.ToolTip1.SetToolTip(Me.LabFreqTrans, "Cliquer pour modifier la fréquence")
        Me.ToolTip1.SetToolTip(Me.LabDbLogMate, "Double-cliquer pour choisir la base LogMate")
        '
        'FrmConfigGPS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAnnuler
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnEnregistrer)
        Me.Controls.Add(Me.btnAnnuler)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmConfigGPS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Paramètres"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GrpTransfert.ResumeLayout(False)
        Me.GrpTransfert.PerformLayout()
        Me.GrpProto.ResumeLayout(False)
        Me.GrpProto.PerformLayout()
        Me.GrpModeTr.ResumeLayout(False)
        Me.GrpModeTr.PerformLayout()
        Me.GrpFTP.ResumeLayout(False)
        Me.GrpFTP.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub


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
