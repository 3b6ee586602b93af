Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOpera_Trav
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmOpera_Trav))
        Me.cboOperateur = New System.Windows.Forms.ComboBox
        Me.ButDelOpe = New System.Windows.Forms.Button
        Me.ButAddOpe = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnAnnuler = New System.Windows.Forms.Button
        Me.Cbocolor = New System.Windows.Forms.ComboBox
        Me.ChkNormal = New System.Windows.Forms.RadioButton
        Me.ChkEpandage = New System.Windows.Forms.RadioButton
        Me.ChkTranp = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Cbodomt = New System.Windows.Forms.ComboBox
        Me.ChkSeeOpeName = New System.Windows.Forms.CheckBox
        Me.RadUseIdConfig = New System.Windows.Forms.RadioButton
        Me.RadDefUser = New System.Windows.Forms.RadioButton
        Me.RadOnMap = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RadOnBar = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboOperateur
        '
        resources.ApplyResources(Me.cboOperateur, "cboOperateur")
        Me.cboOperateur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOperateur.FormattingEnabled = True
        Me.cboOperateur.Items.AddRange(New Object() {resources.GetString("cboOperateur.Items"), resources.GetString("cboOperateur.Items1"), resources.GetString("cboOperateur.Items2"), resources.GetString("cboOperateur.Items3"), resources.GetString("cboOperateur.Items4")})
        Me.cboOperateur.Name = "cboOperateur"
        '
        'ButDelOpe
        '
        resources.ApplyResources(Me.ButDelOpe, "ButDelOpe")
        Me.ButDelOpe.Image = Global.Support.Resources2.Delete_icon_32x
        Me.ButDelOpe.Name = "ButDelOpe"
        Me.ButDelOpe.UseVisualStyleBackColor = True
        '
        'ButAddOpe
        '
        resources.ApplyResources(Me.ButAddOpe, "ButAddOpe")
        Me.ButAddOpe.Image = Global.Support.Resources2.add_more_green_icone_7113_32
        Me.ButAddOpe.Name = "ButAddOpe"
        Me.ButAddOpe.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Image = Global.Support.Resources2.SaveConf
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnAnnuler
        '
        resources.ApplyResources(Me.btnAnnuler, "btnAnnuler")
        Me.btnAnnuler.Image = Global.Support.Resources2._exit
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'Cbocolor
        '
        resources.ApplyResources(Me.Cbocolor, "Cbocolor")
        Me.Cbocolor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbocolor.FormattingEnabled = True
        Me.Cbocolor.Items.AddRange(New Object() {resources.GetString("Cbocolor.Items"), resources.GetString("Cbocolor.Items1"), resources.GetString("Cbocolor.Items2"), resources.GetString("Cbocolor.Items3"), resources.GetString("Cbocolor.Items4"), resources.GetString("Cbocolor.Items5"), resources.GetString("Cbocolor.Items6"), resources.GetString("Cbocolor.Items7"), resources.GetString("Cbocolor.Items8"), resources.GetString("Cbocolor.Items9")})
        Me.Cbocolor.Name = "Cbocolor"
        '
        'ChkNormal
        '
        resources.ApplyResources(Me.ChkNormal, "ChkNormal")
        Me.ChkNormal.Name = "ChkNormal"
        Me.ChkNormal.TabStop = True
        Me.ChkNormal.UseVisualStyleBackColor = True
        '
        'ChkEpandage
        '
        resources.ApplyResources(Me.ChkEpandage, "ChkEpandage")
        Me.ChkEpandage.Name = "ChkEpandage"
        Me.ChkEpandage.TabStop = True
        Me.ChkEpandage.UseVisualStyleBackColor = True
        '
        'ChkTranp
        '
        resources.ApplyResources(Me.ChkTranp, "ChkTranp")
        Me.ChkTranp.Name = "ChkTranp"
        Me.ChkTranp.TabStop = True
        Me.ChkTranp.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.ChkTranp)
        Me.GroupBox1.Controls.Add(Me.ChkEpandage)
        Me.GroupBox1.Controls.Add(Me.ChkNormal)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Cbodomt
        '
        resources.ApplyResources(Me.Cbodomt, "Cbodomt")
        Me.Cbodomt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbodomt.FormattingEnabled = True
        Me.Cbodomt.Items.AddRange(New Object() {resources.GetString("Cbodomt.Items"), resources.GetString("Cbodomt.Items1"), resources.GetString("Cbodomt.Items2"), resources.GetString("Cbodomt.Items3"), resources.GetString("Cbodomt.Items4"), resources.GetString("Cbodomt.Items5"), resources.GetString("Cbodomt.Items6"), resources.GetString("Cbodomt.Items7")})
        Me.Cbodomt.Name = "Cbodomt"
        '
        'ChkSeeOpeName
        '
        resources.ApplyResources(Me.ChkSeeOpeName, "ChkSeeOpeName")
        Me.ChkSeeOpeName.Name = "ChkSeeOpeName"
        Me.ChkSeeOpeName.UseVisualStyleBackColor = True
        '
        'RadUseIdConfig
        '
        resources.ApplyResources(Me.RadUseIdConfig, "RadUseIdConfig")
        Me.RadUseIdConfig.Name = "RadUseIdConfig"
        Me.RadUseIdConfig.UseVisualStyleBackColor = True
        '
        'RadDefUser
        '
        resources.ApplyResources(Me.RadDefUser, "RadDefUser")
        Me.RadDefUser.Name = "RadDefUser"
        Me.RadDefUser.UseVisualStyleBackColor = True
        '
        'RadOnMap
        '
        resources.ApplyResources(Me.RadOnMap, "RadOnMap")
        Me.RadOnMap.Checked = True
        Me.RadOnMap.Name = "RadOnMap"
        Me.RadOnMap.TabStop = True
        Me.RadOnMap.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.RadOnBar)
        Me.GroupBox2.Controls.Add(Me.RadOnMap)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'RadOnBar
        '
        resources.ApplyResources(Me.RadOnBar, "RadOnBar")
        Me.RadOnBar.Name = "RadOnBar"
        Me.RadOnBar.UseVisualStyleBackColor = True
        '
        'FrmOpera_Trav
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.RadDefUser)
        Me.Controls.Add(Me.RadUseIdConfig)
        Me.Controls.Add(Me.ChkSeeOpeName)
        Me.Controls.Add(Me.Cbodomt)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Cbocolor)
        Me.Controls.Add(Me.ButDelOpe)
        Me.Controls.Add(Me.ButAddOpe)
        Me.Controls.Add(Me.cboOperateur)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnAnnuler)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmOpera_Trav"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButDelOpe As System.Windows.Forms.Button
    Friend WithEvents ButAddOpe As System.Windows.Forms.Button
    Friend WithEvents cboOperateur As System.Windows.Forms.ComboBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents Cbocolor As System.Windows.Forms.ComboBox
    Friend WithEvents ChkNormal As System.Windows.Forms.RadioButton
    Friend WithEvents ChkEpandage As System.Windows.Forms.RadioButton
    Friend WithEvents ChkTranp As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Cbodomt As System.Windows.Forms.ComboBox
    Friend WithEvents ChkSeeOpeName As System.Windows.Forms.CheckBox
    Friend WithEvents RadUseIdConfig As System.Windows.Forms.RadioButton
    Friend WithEvents RadDefUser As System.Windows.Forms.RadioButton
    Friend WithEvents RadOnMap As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadOnBar As System.Windows.Forms.RadioButton
End Class
End Namespace
