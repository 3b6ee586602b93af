Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UscDownloadProject
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur de composants Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur de composants Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UscDownloadProject))
        Me.btnDownloadProject = New System.Windows.Forms.Button()
        Me.lblProjetTelecharge = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnDownloadProject
        '
        resources.ApplyResources(Me.btnDownloadProject, "btnDownloadProject")
        Me.btnDownloadProject.Name = "btnDownloadProject"
        Me.btnDownloadProject.UseVisualStyleBackColor = True
        '
        'lblProjetTelecharge
        '
        resources.ApplyResources(Me.lblProjetTelecharge, "lblProjetTelecharge")
        Me.lblProjetTelecharge.Name = "lblProjetTelecharge"
        '
        'UscDownloadProject
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblProjetTelecharge)
        Me.Controls.Add(Me.btnDownloadProject)
        Me.Name = "UscDownloadProject"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnDownloadProject As System.Windows.Forms.Button
    Friend WithEvents lblProjetTelecharge As System.Windows.Forms.Label

End Class
End Namespace
