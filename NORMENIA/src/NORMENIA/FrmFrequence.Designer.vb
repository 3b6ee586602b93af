Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFrequence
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFrequence))
        Me.lblFrequence = New System.Windows.Forms.Label()
        Me.btnMoins = New System.Windows.Forms.Button()
        Me.btnPlus = New System.Windows.Forms.Button()
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.btnEnregistrer = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblFrequence
        '
        resources.ApplyResources(Me.lblFrequence, "lblFrequence")
        Me.lblFrequence.Name = "lblFrequence"
        '
        'btnMoins
        '
        resources.ApplyResources(Me.btnMoins, "btnMoins")
        Me.btnMoins.Name = "btnMoins"
        Me.btnMoins.UseVisualStyleBackColor = True
        '
        'btnPlus
        '
        resources.ApplyResources(Me.btnPlus, "btnPlus")
        Me.btnPlus.Name = "btnPlus"
        Me.btnPlus.UseVisualStyleBackColor = True
        '
        'btnAnnuler
        '
        resources.ApplyResources(Me.btnAnnuler, "btnAnnuler")
        Me.btnAnnuler.Image = Global.Support.Resources2.Delete_icon_32x
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'btnEnregistrer
        '
        resources.ApplyResources(Me.btnEnregistrer, "btnEnregistrer")
        Me.btnEnregistrer.Image = Global.Support.Resources2.save48
        Me.btnEnregistrer.Name = "btnEnregistrer"
        Me.btnEnregistrer.UseVisualStyleBackColor = True
        '
        'FrmFrequence
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnAnnuler)
        Me.Controls.Add(Me.btnEnregistrer)
        Me.Controls.Add(Me.btnPlus)
        Me.Controls.Add(Me.btnMoins)
        Me.Controls.Add(Me.lblFrequence)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFrequence"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblFrequence As System.Windows.Forms.Label
    Friend WithEvents btnMoins As System.Windows.Forms.Button
    Friend WithEvents btnPlus As System.Windows.Forms.Button
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents btnEnregistrer As System.Windows.Forms.Button
End Class
End Namespace
