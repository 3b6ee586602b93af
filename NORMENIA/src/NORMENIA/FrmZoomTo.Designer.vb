Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmZoomTo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmZoomTo))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadFin = New System.Windows.Forms.RadioButton
        Me.CboHFin = New System.Windows.Forms.ComboBox
        Me.RadNow = New System.Windows.Forms.RadioButton
        Me.Label7 = New System.Windows.Forms.Label
        Me.CboFin = New System.Windows.Forms.ComboBox
        Me.CboHDeb = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.CboDebut = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ButZoomTo = New System.Windows.Forms.Button
        Me.ButQuit = New System.Windows.Forms.Button
        Me.RadThisWeek = New System.Windows.Forms.RadioButton
        Me.RadLastWeek = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadFin)
        Me.GroupBox1.Controls.Add(Me.CboHFin)
        Me.GroupBox1.Controls.Add(Me.RadNow)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.CboFin)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(15, 137)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(513, 119)
        Me.GroupBox1.TabIndex = 81
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "date de fin :"
        '
        'RadFin
        '
        Me.RadFin.AutoSize = True
        Me.RadFin.Location = New System.Drawing.Point(24, 72)
        Me.RadFin.Name = "RadFin"
        Me.RadFin.Size = New System.Drawing.Size(72, 29)
        Me.RadFin.TabIndex = 76
        Me.RadFin.Text = "date"
        Me.RadFin.UseVisualStyleBackColor = True
        '
        'CboHFin
        '
        Me.CboHFin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboHFin.FormattingEnabled = True
        Me.CboHFin.Location = New System.Drawing.Point(371, 68)
        Me.CboHFin.Name = "CboHFin"
        Me.CboHFin.Size = New System.Drawing.Size(131, 33)
        Me.CboHFin.TabIndex = 73
        '
        'RadNow
        '
        Me.RadNow.AutoSize = True
        Me.RadNow.Checked = True
        Me.RadNow.Location = New System.Drawing.Point(24, 28)
        Me.RadNow.Name = "RadNow"
        Me.RadNow.Size = New System.Drawing.Size(137, 29)
        Me.RadNow.TabIndex = 75
        Me.RadNow.TabStop = True
        Me.RadNow.Text = "maintenant"
        Me.RadNow.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(276, 73)
        Me.Label7.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(82, 25)
        Me.Label7.TabIndex = 70
        Me.Label7.Text = "Heure :"
        '
        'CboFin
        '
        Me.CboFin.AutoCompleteCustomSource.AddRange(New String() {"lundi", "mardi", "mercredi", "jeudi", "vendredi", "samedi", "dimanche"})
        Me.CboFin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboFin.FormattingEnabled = True
        Me.CboFin.Items.AddRange(New Object() {"lundi", "mardi", "mercredi", "jeudi", "vendredi", "samedi", "dimanche"})
        Me.CboFin.Location = New System.Drawing.Point(113, 68)
        Me.CboFin.Name = "CboFin"
        Me.CboFin.Size = New System.Drawing.Size(131, 33)
        Me.CboFin.TabIndex = 68
        '
        'CboHDeb
        '
        Me.CboHDeb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboHDeb.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboHDeb.FormattingEnabled = True
        Me.CboHDeb.Location = New System.Drawing.Point(387, 99)
        Me.CboHDeb.Name = "CboHDeb"
        Me.CboHDeb.Size = New System.Drawing.Size(131, 33)
        Me.CboHDeb.TabIndex = 80
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(292, 99)
        Me.Label6.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(82, 25)
        Me.Label6.TabIndex = 78
        Me.Label6.Text = "Heure :"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(292, 205)
        Me.Label5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 25)
        Me.Label5.TabIndex = 79
        Me.Label5.Text = "Heure :"
        '
        'CboDebut
        '
        Me.CboDebut.AutoCompleteCustomSource.AddRange(New String() {"lundi", "mardi", "mercredi", "jeudi", "vendredi", "samedi", "dimanche"})
        Me.CboDebut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDebut.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboDebut.FormattingEnabled = True
        Me.CboDebut.Items.AddRange(New Object() {"lundi", "mardi", "mercredi", "jeudi", "vendredi", "samedi", "dimanche"})
        Me.CboDebut.Location = New System.Drawing.Point(128, 98)
        Me.CboDebut.Name = "CboDebut"
        Me.CboDebut.Size = New System.Drawing.Size(131, 33)
        Me.CboDebut.TabIndex = 77
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 99)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 25)
        Me.Label1.TabIndex = 75
        Me.Label1.Text = "date de :"
        '
        'ButZoomTo
        '
        Me.ButZoomTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!)
        Me.ButZoomTo.Image = Global.Support.Resources2.Accect
        Me.ButZoomTo.Location = New System.Drawing.Point(39, 280)
        Me.ButZoomTo.Name = "ButZoomTo"
        Me.ButZoomTo.Size = New System.Drawing.Size(217, 60)
        Me.ButZoomTo.TabIndex = 82
        Me.ButZoomTo.UseVisualStyleBackColor = True
        '
        'ButQuit
        '
        Me.ButQuit.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!)
        Me.ButQuit.Image = Global.Support.Resources2.Delete_icon_32x
        Me.ButQuit.Location = New System.Drawing.Point(296, 280)
        Me.ButQuit.Name = "ButQuit"
        Me.ButQuit.Size = New System.Drawing.Size(217, 60)
        Me.ButQuit.TabIndex = 83
        Me.ButQuit.UseVisualStyleBackColor = True
        '
        'RadThisWeek
        '
        Me.RadThisWeek.AutoSize = True
        Me.RadThisWeek.Checked = True
        Me.RadThisWeek.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!)
        Me.RadThisWeek.Location = New System.Drawing.Point(21, 25)
        Me.RadThisWeek.Name = "RadThisWeek"
        Me.RadThisWeek.Size = New System.Drawing.Size(168, 29)
        Me.RadThisWeek.TabIndex = 84
        Me.RadThisWeek.TabStop = True
        Me.RadThisWeek.Text = "cette semaine"
        Me.RadThisWeek.UseVisualStyleBackColor = True
        '
        'RadLastWeek
        '
        Me.RadLastWeek.AutoSize = True
        Me.RadLastWeek.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!)
        Me.RadLastWeek.Location = New System.Drawing.Point(278, 25)
        Me.RadLastWeek.Name = "RadLastWeek"
        Me.RadLastWeek.Size = New System.Drawing.Size(199, 29)
        Me.RadLastWeek.TabIndex = 85
        Me.RadLastWeek.Text = "semaine prochaine"
        Me.RadLastWeek.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadThisWeek)
        Me.GroupBox2.Controls.Add(Me.RadLastWeek)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(513, 73)
        Me.GroupBox2.TabIndex = 86
        Me.GroupBox2.TabStop = False
        '
        'FrmZoomTo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(538, 358)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ButQuit)
        Me.Controls.Add(Me.ButZoomTo)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CboHDeb)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CboDebut)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmZoomTo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GPS : sélectionner la période ..."
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadFin As System.Windows.Forms.RadioButton
    Friend WithEvents CboHFin As System.Windows.Forms.ComboBox
    Friend WithEvents RadNow As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CboFin As System.Windows.Forms.ComboBox
    Friend WithEvents CboHDeb As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CboDebut As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButZoomTo As System.Windows.Forms.Button
    Friend WithEvents ButQuit As System.Windows.Forms.Button
    Friend WithEvents RadThisWeek As System.Windows.Forms.RadioButton
    Friend WithEvents RadLastWeek As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
End Class
End Namespace
