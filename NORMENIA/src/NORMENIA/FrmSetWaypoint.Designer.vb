Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSetWaypoint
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSetWaypoint))
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.ButDelelement = New System.Windows.Forms.Button
        Me.ButAddElement = New System.Windows.Forms.Button
        Me.btnAjouter = New System.Windows.Forms.Button
        Me.btnAnnuler = New System.Windows.Forms.Button
        Me.LabPosi = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cboType
        '
        resources.ApplyResources(Me.cboType, "cboType")
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.FormattingEnabled = True
        Me.cboType.Items.AddRange(New Object() {resources.GetString("cboType.Items"), resources.GetString("cboType.Items1"), resources.GetString("cboType.Items2"), resources.GetString("cboType.Items3"), resources.GetString("cboType.Items4")})
        Me.cboType.Name = "cboType"
        '
        'ButDelelement
        '
        resources.ApplyResources(Me.ButDelelement, "ButDelelement")
        Me.ButDelelement.Image = Global.Support.Resources2.Delete_icon_32x
        Me.ButDelelement.Name = "ButDelelement"
        Me.ButDelelement.UseVisualStyleBackColor = True
        '
        'ButAddElement
        '
        resources.ApplyResources(Me.ButAddElement, "ButAddElement")
        Me.ButAddElement.Image = Global.Support.Resources2.add_more_green_icone_7113_32
        Me.ButAddElement.Name = "ButAddElement"
        Me.ButAddElement.UseVisualStyleBackColor = True
        '
        'btnAjouter
        '
        resources.ApplyResources(Me.btnAjouter, "btnAjouter")
        Me.btnAjouter.Image = Global.Support.Resources2.Accect
        Me.btnAjouter.Name = "btnAjouter"
        Me.btnAjouter.UseVisualStyleBackColor = True
        '
        'btnAnnuler
        '
        resources.ApplyResources(Me.btnAnnuler, "btnAnnuler")
        Me.btnAnnuler.Image = Global.Support.Resources2._exit
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'LabPosi
        '
        resources.ApplyResources(Me.LabPosi, "LabPosi")
        Me.LabPosi.Name = "LabPosi"
        '
        'FrmSetWaypoint
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabPosi)
        Me.Controls.Add(Me.ButDelelement)
        Me.Controls.Add(Me.ButAddElement)
        Me.Controls.Add(Me.cboType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnAjouter)
        Me.Controls.Add(Me.btnAnnuler)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmSetWaypoint"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAjouter As System.Windows.Forms.Button
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents ButAddElement As System.Windows.Forms.Button
    Friend WithEvents ButDelelement As System.Windows.Forms.Button
    Friend WithEvents LabPosi As System.Windows.Forms.Label
End Class
End Namespace
