Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmListePort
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmListePort))
        Me.ButClose = New System.Windows.Forms.Button
        Me.GRD_Port = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.ButFM = New System.Windows.Forms.Button
        Me.ButRemane = New System.Windows.Forms.Button
        CType(Me.GRD_Port, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButClose
        '
        Me.ButClose.Image = Global.Support.Resources2.Accect
        resources.ApplyResources(Me.ButClose, "ButClose")
        Me.ButClose.Name = "ButClose"
        Me.ButClose.UseVisualStyleBackColor = True
        '
        'GRD_Port
        '
        Me.GRD_Port.AllowEditing = False
        resources.ApplyResources(Me.GRD_Port, "GRD_Port")
        Me.GRD_Port.Name = "GRD_Port"
        Me.GRD_Port.Rows.Count = 1
        Me.GRD_Port.Rows.DefaultSize = 28
        Me.GRD_Port.StyleInfo = resources.GetString("GRD_Port.StyleInfo")
        '
        'ButFM
        '
        resources.ApplyResources(Me.ButFM, "ButFM")
        Me.ButFM.Image = Global.Support.Resources2.Deviceman
        Me.ButFM.Name = "ButFM"
        Me.ButFM.UseVisualStyleBackColor = True
        '
        'ButRemane
        '
        resources.ApplyResources(Me.ButRemane, "ButRemane")
        Me.ButRemane.Image = Global.Support.Resources2.EditingStopEditing32
        Me.ButRemane.Name = "ButRemane"
        Me.ButRemane.UseVisualStyleBackColor = True
        '
        'FrmListePort
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButRemane)
        Me.Controls.Add(Me.ButFM)
        Me.Controls.Add(Me.GRD_Port)
        Me.Controls.Add(Me.ButClose)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmListePort"
        Me.ShowInTaskbar = False
        CType(Me.GRD_Port, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButClose As System.Windows.Forms.Button
    Friend WithEvents GRD_Port As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ButFM As System.Windows.Forms.Button
    Friend WithEvents ButRemane As System.Windows.Forms.Button
End Class
End Namespace
