Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUser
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmUser))
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.ButSave = New System.Windows.Forms.Button
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.ButIn = New System.Windows.Forms.Button
        Me.ButOut = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.ListArch = New System.Windows.Forms.CheckedListBox
        Me.ListBup = New System.Windows.Forms.CheckedListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnAnnuler = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboType, "cboType")
        Me.cboType.FormattingEnabled = True
        Me.cboType.Items.AddRange(New Object() {resources.GetString("cboType.Items"), resources.GetString("cboType.Items1"), resources.GetString("cboType.Items2"), resources.GetString("cboType.Items3"), resources.GetString("cboType.Items4"), resources.GetString("cboType.Items5"), resources.GetString("cboType.Items6"), resources.GetString("cboType.Items7"), resources.GetString("cboType.Items8"), resources.GetString("cboType.Items9"), resources.GetString("cboType.Items10"), resources.GetString("cboType.Items11"), resources.GetString("cboType.Items12"), resources.GetString("cboType.Items13"), resources.GetString("cboType.Items14"), resources.GetString("cboType.Items15"), resources.GetString("cboType.Items16"), resources.GetString("cboType.Items17"), resources.GetString("cboType.Items18"), resources.GetString("cboType.Items19"), resources.GetString("cboType.Items20"), resources.GetString("cboType.Items21"), resources.GetString("cboType.Items22"), resources.GetString("cboType.Items23"), resources.GetString("cboType.Items24"), resources.GetString("cboType.Items25"), resources.GetString("cboType.Items26"), resources.GetString("cboType.Items27"), resources.GetString("cboType.Items28"), resources.GetString("cboType.Items29"), resources.GetString("cboType.Items30"), resources.GetString("cboType.Items31"), resources.GetString("cboType.Items32"), resources.GetString("cboType.Items33"), resources.GetString("cboType.Items34"), resources.GetString("cboType.Items35"), resources.GetString("cboType.Items36"), resources.GetString("cboType.Items37")})
        Me.cboType.Name = "cboType"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.ButSave)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.cboType)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        '
        'ButSave
        '
        Me.ButSave.Image = Global.Support.Resources2.SaveConf
        resources.ApplyResources(Me.ButSave, "ButSave")
        Me.ButSave.Name = "ButSave"
        Me.ButSave.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.ButIn)
        Me.TabPage2.Controls.Add(Me.ButOut)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.ListArch)
        Me.TabPage2.Controls.Add(Me.ListBup)
        Me.TabPage2.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        '
        'ButIn
        '
        Me.ButIn.Image = Global.Support.Resources2.arrowCamleft
        resources.ApplyResources(Me.ButIn, "ButIn")
        Me.ButIn.Name = "ButIn"
        Me.ButIn.UseVisualStyleBackColor = True
        '
        'ButOut
        '
        Me.ButOut.Image = Global.Support.Resources2.ArrowCamR
        resources.ApplyResources(Me.ButOut, "ButOut")
        Me.ButOut.Name = "ButOut"
        Me.ButOut.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'ListArch
        '
        Me.ListArch.CheckOnClick = True
        resources.ApplyResources(Me.ListArch, "ListArch")
        Me.ListArch.FormattingEnabled = True
        Me.ListArch.Name = "ListArch"
        '
        'ListBup
        '
        Me.ListBup.CheckOnClick = True
        resources.ApplyResources(Me.ListBup, "ListBup")
        Me.ListBup.FormattingEnabled = True
        Me.ListBup.Name = "ListBup"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btnAnnuler
        '
        Me.btnAnnuler.Image = Global.Support.Resources2.Delete_icon_32x
        resources.ApplyResources(Me.btnAnnuler, "btnAnnuler")
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'FrmUser
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnAnnuler)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmUser"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ButSave As System.Windows.Forms.Button
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ButIn As System.Windows.Forms.Button
    Friend WithEvents ButOut As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListArch As System.Windows.Forms.CheckedListBox
    Friend WithEvents ListBup As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace
