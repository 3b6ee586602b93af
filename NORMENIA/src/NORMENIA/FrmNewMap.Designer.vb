Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmNewMap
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmNewMap))
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.btnCreer = New System.Windows.Forms.Button()
        Me.lblProjectName = New System.Windows.Forms.Label()
        Me.txtProjectName = New System.Windows.Forms.TextBox()
        Me.btnShowKeyboard = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboProjection = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'btnAnnuler
        '
        resources.ApplyResources(Me.btnAnnuler, "btnAnnuler")
        Me.btnAnnuler.Image = Global.Support.Resources2.Delete_icon_32x
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.ToolTip1.SetToolTip(Me.btnAnnuler, resources.GetString("btnAnnuler.ToolTip"))
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'btnCreer
        '
        resources.ApplyResources(Me.btnCreer, "btnCreer")
        Me.btnCreer.Image = Global.Support.Resources2.Garmin
        Me.btnCreer.Name = "btnCreer"
        Me.ToolTip1.SetToolTip(Me.btnCreer, resources.GetString("btnCreer.ToolTip"))
        Me.btnCreer.UseVisualStyleBackColor = True
        '
        'lblProjectName
        '
        resources.ApplyResources(Me.lblProjectName, "lblProjectName")
        Me.lblProjectName.Name = "lblProjectName"
        '
        'txtProjectName
        '
        resources.ApplyResources(Me.txtProjectName, "txtProjectName")
        Me.txtProjectName.Name = "txtProjectName"
        '
        'btnShowKeyboard
        '
        resources.ApplyResources(Me.btnShowKeyboard, "btnShowKeyboard")
        Me.btnShowKeyboard.Name = "btnShowKeyboard"
        Me.btnShowKeyboard.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cboProjection
        '
        Me.cboProjection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProjection.FormattingEnabled = True
        Me.cboProjection.Items.AddRange(New Object() {resources.GetString("cboProjection.Items"), resources.GetString("cboProjection.Items1"), resources.GetString("cboProjection.Items2"), resources.GetString("cboProjection.Items3"), resources.GetString("cboProjection.Items4"), resources.GetString("cboProjection.Items5")})
        resources.ApplyResources(Me.cboProjection, "cboProjection")
        Me.cboProjection.Name = "cboProjection"
        '
        'FrmNewMap
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cboProjection)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnShowKeyboard)
        Me.Controls.Add(Me.txtProjectName)
        Me.Controls.Add(Me.lblProjectName)
        Me.Controls.Add(Me.btnAnnuler)
        Me.Controls.Add(Me.btnCreer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmNewMap"
        Me.ShowIcon = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents btnCreer As System.Windows.Forms.Button
    Friend WithEvents lblProjectName As System.Windows.Forms.Label
    Friend WithEvents txtProjectName As System.Windows.Forms.TextBox
    Friend WithEvents btnShowKeyboard As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboProjection As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
End Namespace
