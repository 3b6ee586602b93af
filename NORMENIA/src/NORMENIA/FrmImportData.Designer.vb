Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImportData
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmImportData))
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GrpChoix = New System.Windows.Forms.GroupBox
        Me.radPoint = New System.Windows.Forms.RadioButton
        Me.radPolyligne = New System.Windows.Forms.RadioButton
        Me.radPolygone = New System.Windows.Forms.RadioButton
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblFileName = New System.Windows.Forms.Label
        Me.btnSelectFile = New System.Windows.Forms.Button
        Me.lblCouleur = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.cboTypeWifi = New System.Windows.Forms.ComboBox
        Me.ListWifiFiles = New System.Windows.Forms.CheckedListBox
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.LabTransfert = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.ButSearch = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.ButaddSHP = New System.Windows.Forms.Button
        Me.GrdShpToImp = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.PBar1 = New System.Windows.Forms.ProgressBar
        Me.LabPRJ = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.LabPrjCouche = New System.Windows.Forms.Label
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnQuitter = New System.Windows.Forms.Button
        Me.ButAddCompo = New System.Windows.Forms.Button
        Me.GrpChoix.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.GrdShpToImp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboType
        '
        resources.ApplyResources(Me.cboType, "cboType")
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.FormattingEnabled = True
        Me.cboType.Items.AddRange(New Object() {resources.GetString("cboType.Items"), resources.GetString("cboType.Items1"), resources.GetString("cboType.Items2"), resources.GetString("cboType.Items3"), resources.GetString("cboType.Items4"), resources.GetString("cboType.Items5"), resources.GetString("cboType.Items6"), resources.GetString("cboType.Items7"), resources.GetString("cboType.Items8"), resources.GetString("cboType.Items9"), resources.GetString("cboType.Items10"), resources.GetString("cboType.Items11"), resources.GetString("cboType.Items12"), resources.GetString("cboType.Items13"), resources.GetString("cboType.Items14"), resources.GetString("cboType.Items15"), resources.GetString("cboType.Items16"), resources.GetString("cboType.Items17")})
        Me.cboType.Name = "cboType"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.Label1.UseCompatibleTextRendering = True
        '
        'GrpChoix
        '
        resources.ApplyResources(Me.GrpChoix, "GrpChoix")
        Me.GrpChoix.Controls.Add(Me.radPoint)
        Me.GrpChoix.Controls.Add(Me.radPolyligne)
        Me.GrpChoix.Controls.Add(Me.radPolygone)
        Me.GrpChoix.Name = "GrpChoix"
        Me.GrpChoix.TabStop = False
        '
        'radPoint
        '
        resources.ApplyResources(Me.radPoint, "radPoint")
        Me.radPoint.Name = "radPoint"
        '
        'radPolyligne
        '
        resources.ApplyResources(Me.radPolyligne, "radPolyligne")
        Me.radPolyligne.Checked = True
        Me.radPolyligne.Name = "radPolyligne"
        Me.radPolyligne.TabStop = True
        '
        'radPolygone
        '
        resources.ApplyResources(Me.radPolygone, "radPolygone")
        Me.radPolygone.Name = "radPolygone"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.lblCouleur)
        Me.TabPage1.Controls.Add(Me.GrpChoix)
        Me.TabPage1.Controls.Add(Me.cboType)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Name = "TabPage1"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.lblFileName)
        Me.GroupBox1.Controls.Add(Me.btnSelectFile)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lblFileName
        '
        resources.ApplyResources(Me.lblFileName, "lblFileName")
        Me.lblFileName.BackColor = System.Drawing.Color.White
        Me.lblFileName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFileName.Name = "lblFileName"
        '
        'btnSelectFile
        '
        resources.ApplyResources(Me.btnSelectFile, "btnSelectFile")
        Me.btnSelectFile.Name = "btnSelectFile"
        '
        'lblCouleur
        '
        resources.ApplyResources(Me.lblCouleur, "lblCouleur")
        Me.lblCouleur.Name = "lblCouleur"
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.cboTypeWifi)
        Me.TabPage2.Controls.Add(Me.ListWifiFiles)
        Me.TabPage2.Controls.Add(Me.ProgressBar1)
        Me.TabPage2.Controls.Add(Me.LabTransfert)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Name = "TabPage2"
        '
        'cboTypeWifi
        '
        resources.ApplyResources(Me.cboTypeWifi, "cboTypeWifi")
        Me.cboTypeWifi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTypeWifi.FormattingEnabled = True
        Me.cboTypeWifi.Items.AddRange(New Object() {resources.GetString("cboTypeWifi.Items"), resources.GetString("cboTypeWifi.Items1"), resources.GetString("cboTypeWifi.Items2"), resources.GetString("cboTypeWifi.Items3"), resources.GetString("cboTypeWifi.Items4"), resources.GetString("cboTypeWifi.Items5"), resources.GetString("cboTypeWifi.Items6"), resources.GetString("cboTypeWifi.Items7"), resources.GetString("cboTypeWifi.Items8"), resources.GetString("cboTypeWifi.Items9"), resources.GetString("cboTypeWifi.Items10"), resources.GetString("cboTypeWifi.Items11"), resources.GetString("cboTypeWifi.Items12"), resources.GetString("cboTypeWifi.Items13"), resources.GetString("cboTypeWifi.Items14"), resources.GetString("cboTypeWifi.Items15"), resources.GetString("cboTypeWifi.Items16"), resources.GetString("cboTypeWifi.Items17")})
        Me.cboTypeWifi.Name = "cboTypeWifi"
        '
        'ListWifiFiles
        '
        resources.ApplyResources(Me.ListWifiFiles, "ListWifiFiles")
        Me.ListWifiFiles.FormattingEnabled = True
        Me.ListWifiFiles.Name = "ListWifiFiles"
        '
        'ProgressBar1
        '
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.Name = "ProgressBar1"
        '
        'LabTransfert
        '
        resources.ApplyResources(Me.LabTransfert, "LabTransfert")
        Me.LabTransfert.Name = "LabTransfert"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Controls.Add(Me.RadioButton3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'RadioButton1
        '
        resources.ApplyResources(Me.RadioButton1, "RadioButton1")
        Me.RadioButton1.Name = "RadioButton1"
        '
        'RadioButton2
        '
        resources.ApplyResources(Me.RadioButton2, "RadioButton2")
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabStop = True
        '
        'RadioButton3
        '
        resources.ApplyResources(Me.RadioButton3, "RadioButton3")
        Me.RadioButton3.Name = "RadioButton3"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        Me.Label6.UseCompatibleTextRendering = True
        '
        'TabPage3
        '
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.ButSearch)
        Me.TabPage3.Controls.Add(Me.Button1)
        Me.TabPage3.Controls.Add(Me.ButaddSHP)
        Me.TabPage3.Controls.Add(Me.GrdShpToImp)
        Me.TabPage3.Name = "TabPage3"
        '
        'ButSearch
        '
        resources.ApplyResources(Me.ButSearch, "ButSearch")
        Me.ButSearch.Image = Global.Support.Resources2.Cle_USB_2
        Me.ButSearch.Name = "ButSearch"
        Me.ButSearch.UseVisualStyleBackColor = True
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Image = Global.Support.Resources2.Close16
        Me.Button1.Name = "Button1"
        '
        'ButaddSHP
        '
        resources.ApplyResources(Me.ButaddSHP, "ButaddSHP")
        Me.ButaddSHP.Name = "ButaddSHP"
        '
        'GrdShpToImp
        '
        resources.ApplyResources(Me.GrdShpToImp, "GrdShpToImp")
        Me.GrdShpToImp.Name = "GrdShpToImp"
        Me.GrdShpToImp.Rows.Count = 1
        Me.GrdShpToImp.Rows.DefaultSize = 28
        Me.GrdShpToImp.StyleInfo = resources.GetString("GrdShpToImp.StyleInfo")
        '
        'PBar1
        '
        resources.ApplyResources(Me.PBar1, "PBar1")
        Me.PBar1.Name = "PBar1"
        '
        'LabPRJ
        '
        resources.ApplyResources(Me.LabPRJ, "LabPRJ")
        Me.LabPRJ.Name = "LabPRJ"
        Me.LabPRJ.UseCompatibleTextRendering = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.Label2.UseCompatibleTextRendering = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        Me.Label3.UseCompatibleTextRendering = True
        '
        'LabPrjCouche
        '
        resources.ApplyResources(Me.LabPrjCouche, "LabPrjCouche")
        Me.LabPrjCouche.Name = "LabPrjCouche"
        Me.LabPrjCouche.UseCompatibleTextRendering = True
        '
        'btnImport
        '
        resources.ApplyResources(Me.btnImport, "btnImport")
        Me.btnImport.Image = Global.Support.Resources2.Garmin
        Me.btnImport.Name = "btnImport"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnQuitter
        '
        resources.ApplyResources(Me.btnQuitter, "btnQuitter")
        Me.btnQuitter.Image = Global.Support.Resources2.Delete_icon_32x
        Me.btnQuitter.Name = "btnQuitter"
        Me.btnQuitter.UseVisualStyleBackColor = True
        '
        'ButAddCompo
        '
        resources.ApplyResources(Me.ButAddCompo, "ButAddCompo")
        Me.ButAddCompo.Image = Global.Support.Resources2.Deviceman
        Me.ButAddCompo.Name = "ButAddCompo"
        Me.ButAddCompo.UseVisualStyleBackColor = True
        '
        'FrmImportData
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButAddCompo)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.PBar1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnQuitter)
        Me.Controls.Add(Me.LabPrjCouche)
        Me.Controls.Add(Me.LabPRJ)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmImportData"
        Me.GrpChoix.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        CType(Me.GrdShpToImp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnQuitter As System.Windows.Forms.Button
    Friend WithEvents GrpChoix As System.Windows.Forms.GroupBox
    Friend WithEvents radPoint As System.Windows.Forms.RadioButton
    Friend WithEvents radPolyligne As System.Windows.Forms.RadioButton
    Friend WithEvents radPolygone As System.Windows.Forms.RadioButton
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents LabPRJ As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabPrjCouche As System.Windows.Forms.Label
    Friend WithEvents lblCouleur As System.Windows.Forms.Label
    Friend WithEvents PBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents ButaddSHP As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents cboTypeWifi As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents LabTransfert As System.Windows.Forms.Label
    Friend WithEvents ListWifiFiles As System.Windows.Forms.CheckedListBox
    Friend WithEvents ButSearch As System.Windows.Forms.Button
    Friend WithEvents GrdShpToImp As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ButAddCompo As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
End Namespace
