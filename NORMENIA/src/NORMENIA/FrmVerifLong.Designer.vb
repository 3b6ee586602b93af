Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmVerifLong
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVerifLong))
        Me.btnAnnuler = New System.Windows.Forms.Button
        Me.btnEnregistrer = New System.Windows.Forms.Button
        Me.ChkTextEnc = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtMMachine = New System.Windows.Forms.TextBox
        Me.TxtMesure = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ChkCorrect = New System.Windows.Forms.CheckBox
        Me.GrdInfoVL = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.ButtextMMach = New System.Windows.Forms.Button
        Me.ButTextMR = New System.Windows.Forms.Button
        CType(Me.GrdInfoVL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnAnnuler
        '
        Me.btnAnnuler.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnAnnuler.Image = Global.Support.Resources2.Delete_icon_32x
        Me.btnAnnuler.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAnnuler.Location = New System.Drawing.Point(391, 375)
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.Size = New System.Drawing.Size(99, 54)
        Me.btnAnnuler.TabIndex = 18
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'btnEnregistrer
        '
        Me.btnEnregistrer.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnEnregistrer.Image = Global.Support.Resources2.save48
        Me.btnEnregistrer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnEnregistrer.Location = New System.Drawing.Point(252, 375)
        Me.btnEnregistrer.Name = "btnEnregistrer"
        Me.btnEnregistrer.Size = New System.Drawing.Size(99, 54)
        Me.btnEnregistrer.TabIndex = 17
        Me.btnEnregistrer.UseVisualStyleBackColor = True
        '
        'ChkTextEnc
        '
        Me.ChkTextEnc.AutoSize = True
        Me.ChkTextEnc.Font = New System.Drawing.Font("Cambria", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkTextEnc.Location = New System.Drawing.Point(12, 12)
        Me.ChkTextEnc.Name = "ChkTextEnc"
        Me.ChkTextEnc.Size = New System.Drawing.Size(275, 29)
        Me.ChkTextEnc.TabIndex = 20
        Me.ChkTextEnc.Text = "Texte MISE EN CANIVEAU"
        Me.ChkTextEnc.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Cambria", 15.75!)
        Me.Label1.Location = New System.Drawing.Point(14, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(224, 25)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Valeur Machine :"
        '
        'TxtMMachine
        '
        Me.TxtMMachine.Font = New System.Drawing.Font("Cambria", 15.75!)
        Me.TxtMMachine.Location = New System.Drawing.Point(54, 95)
        Me.TxtMMachine.Name = "TxtMMachine"
        Me.TxtMMachine.Size = New System.Drawing.Size(119, 31)
        Me.TxtMMachine.TabIndex = 22
        '
        'TxtMesure
        '
        Me.TxtMesure.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtMesure.Font = New System.Drawing.Font("Cambria", 15.75!)
        Me.TxtMesure.Location = New System.Drawing.Point(551, 95)
        Me.TxtMesure.Name = "TxtMesure"
        Me.TxtMesure.Size = New System.Drawing.Size(119, 31)
        Me.TxtMesure.TabIndex = 24
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Cambria", 15.75!)
        Me.Label2.Location = New System.Drawing.Point(546, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(143, 25)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Mesure Réelle"
        '
        'ChkCorrect
        '
        Me.ChkCorrect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChkCorrect.AutoSize = True
        Me.ChkCorrect.Font = New System.Drawing.Font("Cambria", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkCorrect.Location = New System.Drawing.Point(566, 12)
        Me.ChkCorrect.Name = "ChkCorrect"
        Me.ChkCorrect.Size = New System.Drawing.Size(108, 29)
        Me.ChkCorrect.TabIndex = 25
        Me.ChkCorrect.Text = "Correct"
        Me.ChkCorrect.UseVisualStyleBackColor = True
        '
        'GrdInfoVL
        '
        Me.GrdInfoVL.AllowEditing = False
        Me.GrdInfoVL.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrdInfoVL.ColumnInfo = resources.GetString("GrdInfoVL.ColumnInfo")
        Me.GrdInfoVL.Font = New System.Drawing.Font("Cambria", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrdInfoVL.Location = New System.Drawing.Point(7, 142)
        Me.GrdInfoVL.Name = "GrdInfoVL"
        Me.GrdInfoVL.Rows.Count = 2
        Me.GrdInfoVL.Rows.DefaultSize = 25
        Me.GrdInfoVL.Size = New System.Drawing.Size(791, 227)
        Me.GrdInfoVL.StyleInfo = resources.GetString("GrdInfoVL.StyleInfo")
        Me.GrdInfoVL.TabIndex = 0
        '
        'ButtextMMach
        '
        Me.ButtextMMach.Image = CType(resources.GetObject("ButtextMMach.Image"), System.Drawing.Image)
        Me.ButtextMMach.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtextMMach.Location = New System.Drawing.Point(190, 84)
        Me.ButtextMMach.Name = "ButtextMMach"
        Me.ButtextMMach.Size = New System.Drawing.Size(72, 54)
        Me.ButtextMMach.TabIndex = 26
        Me.ButtextMMach.UseVisualStyleBackColor = True
        '
        'ButTextMR
        '
        Me.ButTextMR.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButTextMR.Image = CType(resources.GetObject("ButTextMR.Image"), System.Drawing.Image)
        Me.ButTextMR.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButTextMR.Location = New System.Drawing.Point(685, 84)
        Me.ButTextMR.Name = "ButTextMR"
        Me.ButTextMR.Size = New System.Drawing.Size(72, 54)
        Me.ButTextMR.TabIndex = 27
        Me.ButTextMR.UseVisualStyleBackColor = True
        '
        'FrmVerifLong
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 431)
        Me.Controls.Add(Me.ButTextMR)
        Me.Controls.Add(Me.ButtextMMach)
        Me.Controls.Add(Me.ChkCorrect)
        Me.Controls.Add(Me.TxtMesure)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtMMachine)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ChkTextEnc)
        Me.Controls.Add(Me.btnAnnuler)
        Me.Controls.Add(Me.btnEnregistrer)
        Me.Controls.Add(Me.GrdInfoVL)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 400)
        Me.Name = "FrmVerifLong"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Information Chaînage"
        CType(Me.GrdInfoVL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents btnEnregistrer As System.Windows.Forms.Button
    Friend WithEvents ChkTextEnc As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtMMachine As System.Windows.Forms.TextBox
    Friend WithEvents TxtMesure As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ChkCorrect As System.Windows.Forms.CheckBox
    Friend WithEvents GrdInfoVL As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ButtextMMach As System.Windows.Forms.Button
    Friend WithEvents ButTextMR As System.Windows.Forms.Button

End Class
End Namespace
