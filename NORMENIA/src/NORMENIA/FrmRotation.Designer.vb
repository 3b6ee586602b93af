Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRotation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRotation))
        Me.btnPlus = New System.Windows.Forms.Button()
        Me.btnMoins = New System.Windows.Forms.Button()
        Me.LabRotation = New System.Windows.Forms.Label()
        Me.ChkRotate = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButMoreTime = New System.Windows.Forms.Button()
        Me.ButLessTime = New System.Windows.Forms.Button()
        Me.LabFreqRot = New System.Windows.Forms.Label()
        Me.ButSave = New System.Windows.Forms.Button()
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.ChkVoirButSurMap = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnPlus
        '
        resources.ApplyResources(Me.btnPlus, "btnPlus")
        Me.btnPlus.Name = "btnPlus"
        Me.btnPlus.UseVisualStyleBackColor = True
        '
        'btnMoins
        '
        resources.ApplyResources(Me.btnMoins, "btnMoins")
        Me.btnMoins.Name = "btnMoins"
        Me.btnMoins.UseVisualStyleBackColor = True
        '
        'LabRotation
        '
        resources.ApplyResources(Me.LabRotation, "LabRotation")
        Me.LabRotation.Name = "LabRotation"
        '
        'ChkRotate
        '
        resources.ApplyResources(Me.ChkRotate, "ChkRotate")
        Me.ChkRotate.Name = "ChkRotate"
        Me.ChkRotate.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ButMoreTime
        '
        resources.ApplyResources(Me.ButMoreTime, "ButMoreTime")
        Me.ButMoreTime.Name = "ButMoreTime"
        Me.ButMoreTime.UseVisualStyleBackColor = True
        '
        'ButLessTime
        '
        resources.ApplyResources(Me.ButLessTime, "ButLessTime")
        Me.ButLessTime.Name = "ButLessTime"
        Me.ButLessTime.UseVisualStyleBackColor = True
        '
        'LabFreqRot
        '
        resources.ApplyResources(Me.LabFreqRot, "LabFreqRot")
        Me.LabFreqRot.Name = "LabFreqRot"
        '
        'ButSave
        '
        resources.ApplyResources(Me.ButSave, "ButSave")
        Me.ButSave.Image = Global.Support.Resources2.SaveConf
        Me.ButSave.Name = "ButSave"
        Me.ButSave.UseVisualStyleBackColor = True
        '
        'btnAnnuler
        '
        resources.ApplyResources(Me.btnAnnuler, "btnAnnuler")
        Me.btnAnnuler.Image = Global.Support.Resources2.Delete_icon_32x
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        resources.ApplyResources(Me.btnReset, "btnReset")
        Me.btnReset.Image = Global.Support.Resources2.Circulation
        Me.btnReset.Name = "btnReset"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'ChkVoirButSurMap
        '
        resources.ApplyResources(Me.ChkVoirButSurMap, "ChkVoirButSurMap")
        Me.ChkVoirButSurMap.Name = "ChkVoirButSurMap"
        Me.ChkVoirButSurMap.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'FrmRotation
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ChkVoirButSurMap)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButMoreTime)
        Me.Controls.Add(Me.ButLessTime)
        Me.Controls.Add(Me.LabFreqRot)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ButSave)
        Me.Controls.Add(Me.ChkRotate)
        Me.Controls.Add(Me.btnAnnuler)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.btnPlus)
        Me.Controls.Add(Me.btnMoins)
        Me.Controls.Add(Me.LabRotation)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRotation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnPlus As System.Windows.Forms.Button
    Friend WithEvents btnMoins As System.Windows.Forms.Button
    Friend WithEvents LabRotation As System.Windows.Forms.Label
    Friend WithEvents ChkRotate As System.Windows.Forms.CheckBox
    Friend WithEvents ButSave As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButMoreTime As System.Windows.Forms.Button
    Friend WithEvents ButLessTime As System.Windows.Forms.Button
    Friend WithEvents LabFreqRot As System.Windows.Forms.Label
    Friend WithEvents ChkVoirButSurMap As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
End Namespace
