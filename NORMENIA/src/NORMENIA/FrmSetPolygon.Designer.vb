Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSetPolygon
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSetPolygon))
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnAjouter = New System.Windows.Forms.Button
        Me.cboCouleur = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ButDelelement = New System.Windows.Forms.Button
        Me.ButAddElement = New System.Windows.Forms.Button
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.ButCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btnAjouter
        '
        resources.ApplyResources(Me.btnAjouter, "btnAjouter")
        Me.btnAjouter.Name = "btnAjouter"
        Me.btnAjouter.UseVisualStyleBackColor = True
        '
        'cboCouleur
        '
        Me.cboCouleur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboCouleur, "cboCouleur")
        Me.cboCouleur.FormattingEnabled = True
        Me.cboCouleur.Items.AddRange(New Object() {resources.GetString("cboCouleur.Items"), resources.GetString("cboCouleur.Items1"), resources.GetString("cboCouleur.Items2"), resources.GetString("cboCouleur.Items3"), resources.GetString("cboCouleur.Items4"), resources.GetString("cboCouleur.Items5"), resources.GetString("cboCouleur.Items6"), resources.GetString("cboCouleur.Items7"), resources.GetString("cboCouleur.Items8"), resources.GetString("cboCouleur.Items9"), resources.GetString("cboCouleur.Items10"), resources.GetString("cboCouleur.Items11"), resources.GetString("cboCouleur.Items12"), resources.GetString("cboCouleur.Items13"), resources.GetString("cboCouleur.Items14"), resources.GetString("cboCouleur.Items15"), resources.GetString("cboCouleur.Items16"), resources.GetString("cboCouleur.Items17")})
        Me.cboCouleur.Name = "cboCouleur"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.Label2.UseCompatibleTextRendering = True
        '
        'ButDelelement
        '
        Me.ButDelelement.Image = Global.Support.Resources2.Delete_icon_32x
        resources.ApplyResources(Me.ButDelelement, "ButDelelement")
        Me.ButDelelement.Name = "ButDelelement"
        Me.ButDelelement.UseVisualStyleBackColor = True
        '
        'ButAddElement
        '
        Me.ButAddElement.Image = Global.Support.Resources2.add_more_green_icone_7113_32
        resources.ApplyResources(Me.ButAddElement, "ButAddElement")
        Me.ButAddElement.Name = "ButAddElement"
        Me.ButAddElement.UseVisualStyleBackColor = True
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboType, "cboType")
        Me.cboType.FormattingEnabled = True
        Me.cboType.Items.AddRange(New Object() {resources.GetString("cboType.Items"), resources.GetString("cboType.Items1"), resources.GetString("cboType.Items2"), resources.GetString("cboType.Items3"), resources.GetString("cboType.Items4")})
        Me.cboType.Name = "cboType"
        '
        'ButCancel
        '
        Me.ButCancel.Image = Global.Support.Resources2.Remove
        resources.ApplyResources(Me.ButCancel, "ButCancel")
        Me.ButCancel.Name = "ButCancel"
        Me.ButCancel.UseVisualStyleBackColor = True
        '
        'FrmSetPolygon
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButCancel
        Me.Controls.Add(Me.ButCancel)
        Me.Controls.Add(Me.ButDelelement)
        Me.Controls.Add(Me.ButAddElement)
        Me.Controls.Add(Me.cboType)
        Me.Controls.Add(Me.cboCouleur)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnAjouter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmSetPolygon"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAjouter As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboCouleur As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButDelelement As System.Windows.Forms.Button
    Friend WithEvents ButAddElement As System.Windows.Forms.Button
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents ButCancel As System.Windows.Forms.Button
End Class
End Namespace
