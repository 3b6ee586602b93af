Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCopyDatatoProject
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCopyDatatoProject))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboProjetsIn = New System.Windows.Forms.ComboBox()
        Me.cboProjetsOut = New System.Windows.Forms.ComboBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.btnTransfert = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ButDelShortCut = New System.Windows.Forms.Button()
        Me.Butquit2 = New System.Windows.Forms.Button()
        Me.ButDelPrj = New System.Windows.Forms.Button()
        Me.ListDelPrj = New System.Windows.Forms.CheckedListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.ButFindOnUSB = New System.Windows.Forms.Button()
        Me.ChkDontRename = New System.Windows.Forms.CheckBox()
        Me.btnImporter = New System.Windows.Forms.Button()
        Me.LabNewProjet = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ButUpdate = New System.Windows.Forms.Button()
        Me.CboMapToUpdate = New System.Windows.Forms.ComboBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.TabControl1.SuspendLayout
        Me.TabPage1.SuspendLayout
        Me.TabPage2.SuspendLayout
        Me.TabPage3.SuspendLayout
        Me.SuspendLayout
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
        'cboProjetsIn
        '
        resources.ApplyResources(Me.cboProjetsIn, "cboProjetsIn")
        Me.cboProjetsIn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProjetsIn.FormattingEnabled = true
        Me.cboProjetsIn.Name = "cboProjetsIn"
        '
        'cboProjetsOut
        '
        resources.ApplyResources(Me.cboProjetsOut, "cboProjetsOut")
        Me.cboProjetsOut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProjetsOut.FormattingEnabled = true
        Me.cboProjetsOut.Name = "cboProjetsOut"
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
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.btnAnnuler)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.btnTransfert)
        Me.TabPage1.Controls.Add(Me.cboProjetsIn)
        Me.TabPage1.Controls.Add(Me.cboProjetsOut)
        Me.TabPage1.Name = "TabPage1"
        '
        'btnAnnuler
        '
        resources.ApplyResources(Me.btnAnnuler, "btnAnnuler")
        Me.btnAnnuler.Image = Global.Support.Resources2.Delete_icon_32x
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.UseVisualStyleBackColor = true
        '
        'btnTransfert
        '
        resources.ApplyResources(Me.btnTransfert, "btnTransfert")
        Me.btnTransfert.Image = Global.Support.Resources2.Uniform
        Me.btnTransfert.Name = "btnTransfert"
        Me.btnTransfert.UseVisualStyleBackColor = true
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Controls.Add(Me.ButDelShortCut)
        Me.TabPage2.Controls.Add(Me.Butquit2)
        Me.TabPage2.Controls.Add(Me.ButDelPrj)
        Me.TabPage2.Controls.Add(Me.ListDelPrj)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = true
        '
        'ButDelShortCut
        '
        resources.ApplyResources(Me.ButDelShortCut, "ButDelShortCut")
        Me.ButDelShortCut.Image = Global.Support.Resources2.Garmin
        Me.ButDelShortCut.Name = "ButDelShortCut"
        Me.ButDelShortCut.UseVisualStyleBackColor = true
        '
        'Butquit2
        '
        resources.ApplyResources(Me.Butquit2, "Butquit2")
        Me.Butquit2.Image = Global.Support.Resources2.Delete_icon_32x
        Me.Butquit2.Name = "Butquit2"
        Me.Butquit2.UseVisualStyleBackColor = true
        '
        'ButDelPrj
        '
        resources.ApplyResources(Me.ButDelPrj, "ButDelPrj")
        Me.ButDelPrj.Image = Global.Support.Resources2.Eraser_2_icon_32x32
        Me.ButDelPrj.Name = "ButDelPrj"
        Me.ButDelPrj.UseVisualStyleBackColor = true
        '
        'ListDelPrj
        '
        resources.ApplyResources(Me.ListDelPrj, "ListDelPrj")
        Me.ListDelPrj.CheckOnClick = true
        Me.ListDelPrj.FormattingEnabled = true
        Me.ListDelPrj.Name = "ListDelPrj"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TabPage3
        '
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.ButFindOnUSB)
        Me.TabPage3.Controls.Add(Me.ChkDontRename)
        Me.TabPage3.Controls.Add(Me.btnImporter)
        Me.TabPage3.Controls.Add(Me.LabNewProjet)
        Me.TabPage3.Controls.Add(Me.Label4)
        Me.TabPage3.Controls.Add(Me.Button1)
        Me.TabPage3.Controls.Add(Me.Label5)
        Me.TabPage3.Controls.Add(Me.ButUpdate)
        Me.TabPage3.Controls.Add(Me.CboMapToUpdate)
        Me.TabPage3.Name = "TabPage3"
        '
        'ButFindOnUSB
        '
        resources.ApplyResources(Me.ButFindOnUSB, "ButFindOnUSB")
        Me.ButFindOnUSB.Image = Global.Support.Resources2.Recherche
        Me.ButFindOnUSB.Name = "ButFindOnUSB"
        Me.ButFindOnUSB.UseVisualStyleBackColor = true
        '
        'ChkDontRename
        '
        resources.ApplyResources(Me.ChkDontRename, "ChkDontRename")
        Me.ChkDontRename.Name = "ChkDontRename"
        Me.ChkDontRename.UseVisualStyleBackColor = true
        '
        'btnImporter
        '
        resources.ApplyResources(Me.btnImporter, "btnImporter")
        Me.btnImporter.Image = Global.Support.Resources2.FolderWithGISDataOpenState32
        Me.btnImporter.Name = "btnImporter"
        Me.btnImporter.UseVisualStyleBackColor = true
        '
        'LabNewProjet
        '
        resources.ApplyResources(Me.LabNewProjet, "LabNewProjet")
        Me.LabNewProjet.Name = "LabNewProjet"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Image = Global.Support.Resources2.Delete_icon_32x
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = true
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'ButUpdate
        '
        resources.ApplyResources(Me.ButUpdate, "ButUpdate")
        Me.ButUpdate.Image = Global.Support.Resources2.EffectsLayerDepthPriority32
        Me.ButUpdate.Name = "ButUpdate"
        Me.ButUpdate.UseVisualStyleBackColor = true
        '
        'CboMapToUpdate
        '
        resources.ApplyResources(Me.CboMapToUpdate, "CboMapToUpdate")
        Me.CboMapToUpdate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboMapToUpdate.FormattingEnabled = true
        Me.CboMapToUpdate.Name = "CboMapToUpdate"
        '
        'ProgressBar1
        '
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.Name = "ProgressBar1"
        '
        'FrmCopyDatatoProject
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "FrmCopyDatatoProject"
        Me.TabControl1.ResumeLayout(false)
        Me.TabPage1.ResumeLayout(false)
        Me.TabPage1.PerformLayout
        Me.TabPage2.ResumeLayout(false)
        Me.TabPage2.PerformLayout
        Me.TabPage3.ResumeLayout(false)
        Me.TabPage3.PerformLayout
        Me.ResumeLayout(false)

End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboProjetsIn As System.Windows.Forms.ComboBox
    Friend WithEvents btnTransfert As System.Windows.Forms.Button
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents cboProjetsOut As System.Windows.Forms.ComboBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ListDelPrj As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Butquit2 As System.Windows.Forms.Button
    Friend WithEvents ButDelPrj As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents LabNewProjet As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ButUpdate As System.Windows.Forms.Button
    Friend WithEvents CboMapToUpdate As System.Windows.Forms.ComboBox
    Friend WithEvents btnImporter As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ChkDontRename As System.Windows.Forms.CheckBox
    Friend WithEvents ButFindOnUSB As System.Windows.Forms.Button
    Friend WithEvents ButDelShortCut As System.Windows.Forms.Button
End Class
End Namespace
