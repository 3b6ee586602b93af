Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPourcEss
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPourcEss))
        Me.LabNbVoy = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnStatistics = New System.Windows.Forms.Button()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.GrdPoucEssence = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        CType(Me.GrdPoucEssence, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabNbVoy
        '
        resources.ApplyResources(Me.LabNbVoy, "LabNbVoy")
        Me.LabNbVoy.Name = "LabNbVoy"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'btnStatistics
        '
        resources.ApplyResources(Me.btnStatistics, "btnStatistics")
        Me.btnStatistics.Image = Global.Support.Resources2.Import1
        Me.btnStatistics.Name = "btnStatistics"
        Me.ToolTip1.SetToolTip(Me.btnStatistics, resources.GetString("btnStatistics.ToolTip"))
        Me.btnStatistics.UseVisualStyleBackColor = True
        '
        'btnSettings
        '
        resources.ApplyResources(Me.btnSettings, "btnSettings")
        Me.btnSettings.Name = "btnSettings"
        Me.ToolTip1.SetToolTip(Me.btnSettings, resources.GetString("btnSettings.ToolTip"))
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'GrdPoucEssence
        '
        resources.ApplyResources(Me.GrdPoucEssence, "GrdPoucEssence")
        Me.GrdPoucEssence.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me.GrdPoucEssence.ExtendLastCol = True
        Me.GrdPoucEssence.Name = "GrdPoucEssence"
        Me.GrdPoucEssence.Rows.Count = 5
        Me.GrdPoucEssence.Rows.DefaultSize = 39
        Me.GrdPoucEssence.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.GrdPoucEssence.StyleInfo = resources.GetString("GrdPoucEssence.StyleInfo")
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
        'FrmPourcEss
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnStatistics)
        Me.Controls.Add(Me.GrdPoucEssence)
        Me.Controls.Add(Me.btnSettings)
        Me.Controls.Add(Me.btnAnnuler)
        Me.Controls.Add(Me.LabNbVoy)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPourcEss"
        CType(Me.GrdPoucEssence, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents LabNbVoy As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnSettings As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnStatistics As System.Windows.Forms.Button
    Friend WithEvents GrdPoucEssence As C1.Win.C1FlexGrid.C1FlexGrid
End Class
End Namespace
