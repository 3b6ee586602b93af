Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPanier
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPanier))
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutEssences = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutProduits = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPourcent = New System.Windows.Forms.TableLayoutPanel()
        Me.btn25 = New System.Windows.Forms.RadioButton()
        Me.btn50 = New System.Windows.Forms.RadioButton()
        Me.btn75 = New System.Windows.Forms.RadioButton()
        Me.btn100 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPourcent.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAnnuler
        '
        resources.ApplyResources(Me.btnAnnuler, "btnAnnuler")
        Me.btnAnnuler.Image = Global.Support.Resources2.Delete_icon_32x
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Image = Global.Support.Resources2.SaveConf
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'TableLayoutEssences
        '
        resources.ApplyResources(Me.TableLayoutEssences, "TableLayoutEssences")
        Me.TableLayoutEssences.Name = "TableLayoutEssences"
        '
        'TableLayoutProduits
        '
        resources.ApplyResources(Me.TableLayoutProduits, "TableLayoutProduits")
        Me.TableLayoutProduits.Name = "TableLayoutProduits"
        '
        'TableLayoutPourcent
        '
        resources.ApplyResources(Me.TableLayoutPourcent, "TableLayoutPourcent")
        Me.TableLayoutPourcent.Controls.Add(Me.btn25, 0, 3)
        Me.TableLayoutPourcent.Controls.Add(Me.btn50, 0, 2)
        Me.TableLayoutPourcent.Controls.Add(Me.btn75, 0, 1)
        Me.TableLayoutPourcent.Controls.Add(Me.btn100, 0, 0)
        Me.TableLayoutPourcent.Name = "TableLayoutPourcent"
        '
        'btn25
        '
        resources.ApplyResources(Me.btn25, "btn25")
        Me.btn25.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btn25.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.btn25.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btn25.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btn25.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLight
        Me.btn25.Name = "btn25"
        Me.btn25.Tag = "25"
        Me.btn25.UseVisualStyleBackColor = True
        '
        'btn50
        '
        resources.ApplyResources(Me.btn50, "btn50")
        Me.btn50.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btn50.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.btn50.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btn50.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btn50.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLight
        Me.btn50.Name = "btn50"
        Me.btn50.Tag = "50"
        Me.btn50.UseVisualStyleBackColor = True
        '
        'btn75
        '
        resources.ApplyResources(Me.btn75, "btn75")
        Me.btn75.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btn75.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.btn75.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btn75.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btn75.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLight
        Me.btn75.Name = "btn75"
        Me.btn75.Tag = "75"
        Me.btn75.UseVisualStyleBackColor = True
        '
        'btn100
        '
        resources.ApplyResources(Me.btn100, "btn100")
        Me.btn100.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btn100.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.btn100.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btn100.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btn100.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLight
        Me.btn100.Name = "btn100"
        Me.btn100.Tag = "100"
        Me.btn100.UseVisualStyleBackColor = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label3.Name = "Label3"
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TableLayoutEssences)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TableLayoutProduits)
        '
        'FrmPanier
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnAnnuler)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TableLayoutPourcent)
        Me.MinimizeBox = False
        Me.Name = "FrmPanier"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TableLayoutPourcent.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TableLayoutEssences As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutProduits As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPourcent As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btn25 As System.Windows.Forms.RadioButton
    Friend WithEvents btn50 As System.Windows.Forms.RadioButton
    Friend WithEvents btn75 As System.Windows.Forms.RadioButton
    Friend WithEvents btn100 As System.Windows.Forms.RadioButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
End Class
End Namespace
