Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSeePhoto
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSeePhoto))
        Me.ButDelete = New System.Windows.Forms.Button()
        Me.ButOk = New System.Windows.Forms.Button()
        Me.PictPhoto = New System.Windows.Forms.PictureBox()
        CType(Me.PictPhoto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButDelete
        '
        Me.ButDelete.Image = Global.Support.Resources2.NonOk
        Me.ButDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButDelete.Location = New System.Drawing.Point(98, 367)
        Me.ButDelete.Name = "ButDelete"
        Me.ButDelete.Size = New System.Drawing.Size(140, 43)
        Me.ButDelete.TabIndex = 4
        Me.ButDelete.UseVisualStyleBackColor = True
        '
        'ButOk
        '
        Me.ButOk.Image = Global.Support.Resources2.OK
        Me.ButOk.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButOk.Location = New System.Drawing.Point(342, 367)
        Me.ButOk.Name = "ButOk"
        Me.ButOk.Size = New System.Drawing.Size(140, 43)
        Me.ButOk.TabIndex = 3
        Me.ButOk.UseVisualStyleBackColor = True
        '
        'PictPhoto
        '
        Me.PictPhoto.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictPhoto.Location = New System.Drawing.Point(11, 14)
        Me.PictPhoto.Name = "PictPhoto"
        Me.PictPhoto.Size = New System.Drawing.Size(498, 347)
        Me.PictPhoto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictPhoto.TabIndex = 0
        Me.PictPhoto.TabStop = False
        '
        'FrmSeePhoto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(516, 425)
        Me.Controls.Add(Me.ButDelete)
        Me.Controls.Add(Me.ButOk)
        Me.Controls.Add(Me.PictPhoto)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSeePhoto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fotografia"
        CType(Me.PictPhoto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictPhoto As System.Windows.Forms.PictureBox
    Friend WithEvents ButOk As System.Windows.Forms.Button
    Friend WithEvents ButDelete As System.Windows.Forms.Button
End Class
End Namespace
