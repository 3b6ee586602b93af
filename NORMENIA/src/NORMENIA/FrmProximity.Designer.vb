Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmProximity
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
        Me.lblProximity = New System.Windows.Forms.Label()
        Me.clbProximity = New System.Windows.Forms.CheckedListBox()
        Me.lblInclusion = New System.Windows.Forms.Label()
        Me.clbInclusion = New System.Windows.Forms.CheckedListBox()
        Me.lblDistance = New System.Windows.Forms.Label()
        Me.nudDistance = New System.Windows.Forms.NumericUpDown()
        Me.lblColor = New System.Windows.Forms.Label()
        Me.btnColor = New System.Windows.Forms.Button()
        Me.btnEnregistrer = New System.Windows.Forms.Button()
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        CType(Me.nudDistance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblProximity
        '
        Me.lblProximity.Location = New System.Drawing.Point(12, 12)
        Me.lblProximity.Name = "lblProximity"
        Me.lblProximity.Size = New System.Drawing.Size(300, 25)
        Me.lblProximity.TabIndex = 0
        Me.lblProximity.Text = "Couches de proximité :"
        '
        'clbProximity
        '
        Me.clbProximity.CheckOnClick = True
        Me.clbProximity.FormattingEnabled = True
        Me.clbProximity.Location = New System.Drawing.Point(12, 40)
        Me.clbProximity.Name = "clbProximity"
        Me.clbProximity.Size = New System.Drawing.Size(300, 204)
        Me.clbProximity.TabIndex = 1
        '
        'lblInclusion
        '
        Me.lblInclusion.Location = New System.Drawing.Point(324, 12)
        Me.lblInclusion.Name = "lblInclusion"
        Me.lblInclusion.Size = New System.Drawing.Size(300, 25)
        Me.lblInclusion.TabIndex = 2
        Me.lblInclusion.Text = "Couches d'inclusion :"
        '
        'clbInclusion
        '
        Me.clbInclusion.CheckOnClick = True
        Me.clbInclusion.FormattingEnabled = True
        Me.clbInclusion.Location = New System.Drawing.Point(324, 40)
        Me.clbInclusion.Name = "clbInclusion"
        Me.clbInclusion.Size = New System.Drawing.Size(300, 204)
        Me.clbInclusion.TabIndex = 3
        '
        'lblDistance
        '
        Me.lblDistance.Location = New System.Drawing.Point(12, 262)
        Me.lblDistance.Name = "lblDistance"
        Me.lblDistance.Size = New System.Drawing.Size(150, 25)
        Me.lblDistance.TabIndex = 4
        Me.lblDistance.Text = "Distance (m) :"
        '
        'nudDistance
        '
        Me.nudDistance.Location = New System.Drawing.Point(170, 258)
        Me.nudDistance.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.nudDistance.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDistance.Name = "nudDistance"
        Me.nudDistance.Size = New System.Drawing.Size(120, 31)
        Me.nudDistance.TabIndex = 5
        Me.nudDistance.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'lblColor
        '
        Me.lblColor.Location = New System.Drawing.Point(324, 262)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(100, 25)
        Me.lblColor.TabIndex = 6
        Me.lblColor.Text = "Couleur :"
        '
        'btnColor
        '
        Me.btnColor.BackColor = System.Drawing.Color.Aqua
        Me.btnColor.Location = New System.Drawing.Point(430, 252)
        Me.btnColor.Name = "btnColor"
        Me.btnColor.Size = New System.Drawing.Size(120, 45)
        Me.btnColor.TabIndex = 7
        '
        'btnEnregistrer
        '
        Me.btnEnregistrer.Location = New System.Drawing.Point(12, 316)
        Me.btnEnregistrer.Name = "btnEnregistrer"
        Me.btnEnregistrer.Size = New System.Drawing.Size(217, 60)
        Me.btnEnregistrer.TabIndex = 8
        Me.btnEnregistrer.Text = "Enregistrer"
        Me.btnEnregistrer.UseVisualStyleBackColor = True
        '
        'btnAnnuler
        '
        Me.btnAnnuler.Location = New System.Drawing.Point(407, 316)
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.Size = New System.Drawing.Size(217, 60)
        Me.btnAnnuler.TabIndex = 9
        Me.btnAnnuler.Text = "Annuler"
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'FrmProximity
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.btnAnnuler
        Me.ClientSize = New System.Drawing.Size(636, 388)
        Me.Controls.Add(Me.btnAnnuler)
        Me.Controls.Add(Me.btnEnregistrer)
        Me.Controls.Add(Me.btnColor)
        Me.Controls.Add(Me.lblColor)
        Me.Controls.Add(Me.nudDistance)
        Me.Controls.Add(Me.lblDistance)
        Me.Controls.Add(Me.clbInclusion)
        Me.Controls.Add(Me.lblInclusion)
        Me.Controls.Add(Me.clbProximity)
        Me.Controls.Add(Me.lblProximity)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmProximity"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestion des alertes"
        CType(Me.nudDistance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblProximity As System.Windows.Forms.Label
    Friend WithEvents clbProximity As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblInclusion As System.Windows.Forms.Label
    Friend WithEvents clbInclusion As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblDistance As System.Windows.Forms.Label
    Friend WithEvents nudDistance As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents btnColor As System.Windows.Forms.Button
    Friend WithEvents btnEnregistrer As System.Windows.Forms.Button
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
End Class
End Namespace
