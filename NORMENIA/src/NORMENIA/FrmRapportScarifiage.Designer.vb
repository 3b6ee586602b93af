Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRapportScarifiage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRapportScarifiage))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnEditBufferSize = New System.Windows.Forms.Button
        Me.lblBufferSize = New System.Windows.Forms.Label
        Me.btnCalculate = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblLength = New System.Windows.Forms.Label
        Me.lblArea = New System.Windows.Forms.Label
        Me.btnAnnuler = New System.Windows.Forms.Button
        Me.lblStartDate = New System.Windows.Forms.Label
        Me.btnReset = New System.Windows.Forms.Button
        Me.CboDebut = New System.Windows.Forms.ComboBox
        Me.CboFin = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.CboHDeb = New System.Windows.Forms.ComboBox
        Me.CboHFin = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadFin = New System.Windows.Forms.RadioButton
        Me.RadNow = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.ChkuseModuleSca = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 15)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "DÉBUT"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 216)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(169, 24)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Zone de détection"
        '
        'btnEditBufferSize
        '
        Me.btnEditBufferSize.Image = Global.Support.Resources2.SaveConf
        Me.btnEditBufferSize.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnEditBufferSize.Location = New System.Drawing.Point(322, 200)
        Me.btnEditBufferSize.Name = "btnEditBufferSize"
        Me.btnEditBufferSize.Size = New System.Drawing.Size(71, 56)
        Me.btnEditBufferSize.TabIndex = 11
        Me.btnEditBufferSize.UseVisualStyleBackColor = True
        '
        'lblBufferSize
        '
        Me.lblBufferSize.AutoSize = True
        Me.lblBufferSize.Location = New System.Drawing.Point(254, 216)
        Me.lblBufferSize.Name = "lblBufferSize"
        Me.lblBufferSize.Size = New System.Drawing.Size(20, 24)
        Me.lblBufferSize.TabIndex = 12
        Me.lblBufferSize.Text = "0"
        '
        'btnCalculate
        '
        Me.btnCalculate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCalculate.Location = New System.Drawing.Point(21, 381)
        Me.btnCalculate.Margin = New System.Windows.Forms.Padding(6)
        Me.btnCalculate.Name = "btnCalculate"
        Me.btnCalculate.Size = New System.Drawing.Size(258, 53)
        Me.btnCalculate.TabIndex = 13
        Me.btnCalculate.Text = "Calculer"
        Me.btnCalculate.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 304)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 24)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Résultats : "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 263)
        Me.Label4.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(107, 24)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Longueur : "
        '
        'lblLength
        '
        Me.lblLength.AutoSize = True
        Me.lblLength.Location = New System.Drawing.Point(131, 265)
        Me.lblLength.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblLength.Name = "lblLength"
        Me.lblLength.Size = New System.Drawing.Size(0, 24)
        Me.lblLength.TabIndex = 17
        '
        'lblArea
        '
        Me.lblArea.AutoSize = True
        Me.lblArea.Location = New System.Drawing.Point(131, 309)
        Me.lblArea.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblArea.Name = "lblArea"
        Me.lblArea.Size = New System.Drawing.Size(0, 24)
        Me.lblArea.TabIndex = 16
        '
        'btnAnnuler
        '
        Me.btnAnnuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAnnuler.Image = Global.Support.Resources2._exit
        Me.btnAnnuler.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAnnuler.Location = New System.Drawing.Point(408, 381)
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.Size = New System.Drawing.Size(142, 53)
        Me.btnAnnuler.TabIndex = 63
        Me.btnAnnuler.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'lblStartDate
        '
        Me.lblStartDate.AutoSize = True
        Me.lblStartDate.Location = New System.Drawing.Point(14, 186)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.Size = New System.Drawing.Size(112, 24)
        Me.lblStartDate.TabIndex = 64
        Me.lblStartDate.Text = "01-01-2009"
        Me.lblStartDate.Visible = False
        '
        'btnReset
        '
        Me.btnReset.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnReset.Location = New System.Drawing.Point(408, 263)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(142, 53)
        Me.btnReset.TabIndex = 65
        Me.btnReset.Text = "Remettre à zéro"
        Me.btnReset.UseVisualStyleBackColor = True
        Me.btnReset.Visible = False
        '
        'CboDebut
        '
        Me.CboDebut.AutoCompleteCustomSource.AddRange(New String() {"Dimanche", "Lundi", "Mardi", "Mercredi", "Jeudi", "Vendredi", "Samedi"})
        Me.CboDebut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDebut.FormattingEnabled = True
        Me.CboDebut.Items.AddRange(New Object() {"Dimanche", "Lundi", "Mardi", "Mercredi", "Jeudi", "Vendredi", "Samedi"})
        Me.CboDebut.Location = New System.Drawing.Point(127, 14)
        Me.CboDebut.Name = "CboDebut"
        Me.CboDebut.Size = New System.Drawing.Size(131, 32)
        Me.CboDebut.TabIndex = 67
        '
        'CboFin
        '
        Me.CboFin.AutoCompleteCustomSource.AddRange(New String() {"Dimanche", "Lundi", "Mardi", "Mercredi", "Jeudi", "Vendredi", "Samedi"})
        Me.CboFin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboFin.FormattingEnabled = True
        Me.CboFin.Items.AddRange(New Object() {"Dimanche", "Lundi", "Mardi", "Mercredi", "Jeudi", "Vendredi", "Samedi"})
        Me.CboFin.Location = New System.Drawing.Point(113, 68)
        Me.CboFin.Name = "CboFin"
        Me.CboFin.Size = New System.Drawing.Size(131, 32)
        Me.CboFin.TabIndex = 68
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(291, 15)
        Me.Label6.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(73, 24)
        Me.Label6.TabIndex = 69
        Me.Label6.Text = "Heure : "
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(276, 73)
        Me.Label7.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(73, 24)
        Me.Label7.TabIndex = 70
        Me.Label7.Text = "Heure : "
        '
        'CboHDeb
        '
        Me.CboHDeb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboHDeb.FormattingEnabled = True
        Me.CboHDeb.Location = New System.Drawing.Point(386, 15)
        Me.CboHDeb.Name = "CboHDeb"
        Me.CboHDeb.Size = New System.Drawing.Size(131, 32)
        Me.CboHDeb.TabIndex = 72
        '
        'CboHFin
        '
        Me.CboHFin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboHFin.FormattingEnabled = True
        Me.CboHFin.Location = New System.Drawing.Point(371, 68)
        Me.CboHFin.Name = "CboHFin"
        Me.CboHFin.Size = New System.Drawing.Size(131, 32)
        Me.CboHFin.TabIndex = 73
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadFin)
        Me.GroupBox1.Controls.Add(Me.CboHFin)
        Me.GroupBox1.Controls.Add(Me.RadNow)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.CboFin)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 59)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(513, 119)
        Me.GroupBox1.TabIndex = 74
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Fin"
        '
        'RadFin
        '
        Me.RadFin.AutoSize = True
        Me.RadFin.Location = New System.Drawing.Point(24, 72)
        Me.RadFin.Name = "RadFin"
        Me.RadFin.Size = New System.Drawing.Size(65, 28)
        Me.RadFin.TabIndex = 76
        Me.RadFin.Text = "Fin : "
        Me.RadFin.UseVisualStyleBackColor = True
        '
        'RadNow
        '
        Me.RadNow.AutoSize = True
        Me.RadNow.Checked = True
        Me.RadNow.Location = New System.Drawing.Point(24, 28)
        Me.RadNow.Name = "RadNow"
        Me.RadNow.Size = New System.Drawing.Size(120, 28)
        Me.RadNow.TabIndex = 75
        Me.RadNow.TabStop = True
        Me.RadNow.Text = "Auj/hiér :"
        Me.RadNow.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(291, 127)
        Me.Label5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(73, 24)
        Me.Label5.TabIndex = 70
        Me.Label5.Text = "Heure : "
        '
        'ChkuseModuleSca
        '
        Me.ChkuseModuleSca.AutoSize = True
        Me.ChkuseModuleSca.Location = New System.Drawing.Point(18, 340)
        Me.ChkuseModuleSca.Name = "ChkuseModuleSca"
        Me.ChkuseModuleSca.Size = New System.Drawing.Size(348, 28)
        Me.ChkuseModuleSca.TabIndex = 75
        Me.ChkuseModuleSca.Text = "Inclure la comptabilisation des arbres"
        Me.ChkuseModuleSca.UseVisualStyleBackColor = True
        '
        'FrmRapportScarifiage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(562, 445)
        Me.Controls.Add(Me.ChkuseModuleSca)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CboHDeb)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CboDebut)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.lblStartDate)
        Me.Controls.Add(Me.btnAnnuler)
        Me.Controls.Add(Me.lblLength)
        Me.Controls.Add(Me.lblArea)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnCalculate)
        Me.Controls.Add(Me.lblBufferSize)
        Me.Controls.Add(Me.btnEditBufferSize)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRapportScarifiage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Rapport de scarifiage"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnEditBufferSize As System.Windows.Forms.Button
    Friend WithEvents lblBufferSize As System.Windows.Forms.Label
    Friend WithEvents btnCalculate As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblLength As System.Windows.Forms.Label
    Friend WithEvents lblArea As System.Windows.Forms.Label
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents lblStartDate As System.Windows.Forms.Label
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents CboDebut As System.Windows.Forms.ComboBox
    Friend WithEvents CboFin As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CboHDeb As System.Windows.Forms.ComboBox
    Friend WithEvents CboHFin As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadFin As System.Windows.Forms.RadioButton
    Friend WithEvents RadNow As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ChkuseModuleSca As System.Windows.Forms.CheckBox
End Class
End Namespace
