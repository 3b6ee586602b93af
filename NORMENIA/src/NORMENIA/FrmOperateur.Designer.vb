Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOperateur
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmOperateur))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadOnBar = New System.Windows.Forms.RadioButton()
        Me.RadOnMap = New System.Windows.Forms.RadioButton()
        Me.ChkSeeOpeName = New System.Windows.Forms.CheckBox()
        Me.Cbocolor = New System.Windows.Forms.ComboBox()
        Me.ButDelOpe = New System.Windows.Forms.Button()
        Me.ButAddOpe = New System.Windows.Forms.Button()
        Me.cboOperateur = New System.Windows.Forms.ComboBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ButOpe4 = New System.Windows.Forms.Button()
        Me.ButOpe3 = New System.Windows.Forms.Button()
        Me.ButOpe2 = New System.Windows.Forms.Button()
        Me.ButOpe1 = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.cboType = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ButSave_Send_color = New System.Windows.Forms.Button()
        Me.GroupBox2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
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
        'RadOnMap
        '
        resources.ApplyResources(Me.RadOnMap, "RadOnMap")
        Me.RadOnMap.Checked = True
        Me.RadOnMap.Name = "RadOnMap"
        Me.RadOnMap.TabStop = True
        Me.RadOnMap.UseVisualStyleBackColor = True
        '
        'ChkSeeOpeName
        '
        resources.ApplyResources(Me.ChkSeeOpeName, "ChkSeeOpeName")
        Me.ChkSeeOpeName.Name = "ChkSeeOpeName"
        Me.ChkSeeOpeName.UseVisualStyleBackColor = True
        '
        'Cbocolor
        '
        resources.ApplyResources(Me.Cbocolor, "Cbocolor")
        Me.Cbocolor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbocolor.FormattingEnabled = True
        Me.Cbocolor.Items.AddRange(New Object() {resources.GetString("Cbocolor.Items"), resources.GetString("Cbocolor.Items1"), resources.GetString("Cbocolor.Items2"), resources.GetString("Cbocolor.Items3"), resources.GetString("Cbocolor.Items4"), resources.GetString("Cbocolor.Items5"), resources.GetString("Cbocolor.Items6"), resources.GetString("Cbocolor.Items7"), resources.GetString("Cbocolor.Items8"), resources.GetString("Cbocolor.Items9")})
        Me.Cbocolor.Name = "Cbocolor"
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
        'cboOperateur
        '
        resources.ApplyResources(Me.cboOperateur, "cboOperateur")
        Me.cboOperateur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOperateur.FormattingEnabled = True
        Me.cboOperateur.Items.AddRange(New Object() {resources.GetString("cboOperateur.Items")})
        Me.cboOperateur.Name = "cboOperateur"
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
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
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
        Me.TabPage1.Controls.Add(Me.ButOpe4)
        Me.TabPage1.Controls.Add(Me.ButOpe3)
        Me.TabPage1.Controls.Add(Me.ButOpe2)
        Me.TabPage1.Controls.Add(Me.ButOpe1)
        Me.TabPage1.Name = "TabPage1"
        '
        'ButOpe4
        '
        resources.ApplyResources(Me.ButOpe4, "ButOpe4")
        Me.ButOpe4.Name = "ButOpe4"
        Me.ButOpe4.UseVisualStyleBackColor = True
        '
        'ButOpe3
        '
        resources.ApplyResources(Me.ButOpe3, "ButOpe3")
        Me.ButOpe3.Name = "ButOpe3"
        Me.ButOpe3.UseVisualStyleBackColor = True
        '
        'ButOpe2
        '
        resources.ApplyResources(Me.ButOpe2, "ButOpe2")
        Me.ButOpe2.Name = "ButOpe2"
        Me.ButOpe2.UseVisualStyleBackColor = True
        '
        'ButOpe1
        '
        resources.ApplyResources(Me.ButOpe1, "ButOpe1")
        Me.ButOpe1.Name = "ButOpe1"
        Me.ButOpe1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.btnAnnuler)
        Me.TabPage2.Controls.Add(Me.btnSave)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.cboOperateur)
        Me.TabPage2.Controls.Add(Me.ButAddOpe)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.ButDelOpe)
        Me.TabPage2.Controls.Add(Me.ChkSeeOpeName)
        Me.TabPage2.Controls.Add(Me.Cbocolor)
        Me.TabPage2.Name = "TabPage2"
        '
        'TabPage3
        '
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.cboType)
        Me.TabPage3.Controls.Add(Me.Label9)
        Me.TabPage3.Controls.Add(Me.ButSave_Send_color)
        Me.TabPage3.Name = "TabPage3"
        '
        'cboType
        '
        resources.ApplyResources(Me.cboType, "cboType")
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.FormattingEnabled = True
        Me.cboType.Items.AddRange(New Object() {resources.GetString("cboType.Items"), resources.GetString("cboType.Items1"), resources.GetString("cboType.Items2"), resources.GetString("cboType.Items3"), resources.GetString("cboType.Items4"), resources.GetString("cboType.Items5"), resources.GetString("cboType.Items6"), resources.GetString("cboType.Items7"), resources.GetString("cboType.Items8"), resources.GetString("cboType.Items9"), resources.GetString("cboType.Items10"), resources.GetString("cboType.Items11"), resources.GetString("cboType.Items12"), resources.GetString("cboType.Items13"), resources.GetString("cboType.Items14"), resources.GetString("cboType.Items15"), resources.GetString("cboType.Items16"), resources.GetString("cboType.Items17"), resources.GetString("cboType.Items18"), resources.GetString("cboType.Items19"), resources.GetString("cboType.Items20"), resources.GetString("cboType.Items21"), resources.GetString("cboType.Items22"), resources.GetString("cboType.Items23"), resources.GetString("cboType.Items24"), resources.GetString("cboType.Items25"), resources.GetString("cboType.Items26"), resources.GetString("cboType.Items27"), resources.GetString("cboType.Items28"), resources.GetString("cboType.Items29"), resources.GetString("cboType.Items30"), resources.GetString("cboType.Items31"), resources.GetString("cboType.Items32"), resources.GetString("cboType.Items33"), resources.GetString("cboType.Items34"), resources.GetString("cboType.Items35"), resources.GetString("cboType.Items36"), resources.GetString("cboType.Items37")})
        Me.cboType.Name = "cboType"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'ButSave_Send_color
        '
        resources.ApplyResources(Me.ButSave_Send_color, "ButSave_Send_color")
        Me.ButSave_Send_color.Image = Global.Support.Resources2.SaveConf
        Me.ButSave_Send_color.Name = "ButSave_Send_color"
        Me.ButSave_Send_color.UseVisualStyleBackColor = True
        '
        'FrmOperateur
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmOperateur"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadOnBar As System.Windows.Forms.RadioButton
    Friend WithEvents RadOnMap As System.Windows.Forms.RadioButton
    Friend WithEvents ChkSeeOpeName As System.Windows.Forms.CheckBox
    Friend WithEvents Cbocolor As System.Windows.Forms.ComboBox
    Friend WithEvents ButDelOpe As System.Windows.Forms.Button
    Friend WithEvents ButAddOpe As System.Windows.Forms.Button
    Friend WithEvents cboOperateur As System.Windows.Forms.ComboBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ButOpe4 As System.Windows.Forms.Button
    Friend WithEvents ButOpe3 As System.Windows.Forms.Button
    Friend WithEvents ButOpe2 As System.Windows.Forms.Button
    Friend WithEvents ButOpe1 As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents ButSave_Send_color As System.Windows.Forms.Button
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label

End Class
End Namespace
