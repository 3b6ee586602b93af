Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBufferSetting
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBufferSetting))
        Me.ButBuffer1 = New System.Windows.Forms.Button()
        Me.ButBuffer2 = New System.Windows.Forms.Button()
        Me.ButBuffer3 = New System.Windows.Forms.Button()
        Me.Param1Plus = New System.Windows.Forms.Button()
        Me.Param2Plus = New System.Windows.Forms.Button()
        Me.Param3Plus = New System.Windows.Forms.Button()
        Me.Param3Moins = New System.Windows.Forms.Button()
        Me.Param2Moins = New System.Windows.Forms.Button()
        Me.Param1Moins = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ButBuffer1
        '
        resources.ApplyResources(Me.ButBuffer1, "ButBuffer1")
        Me.ButBuffer1.Name = "ButBuffer1"
        Me.ButBuffer1.UseVisualStyleBackColor = True
        '
        'ButBuffer2
        '
        resources.ApplyResources(Me.ButBuffer2, "ButBuffer2")
        Me.ButBuffer2.Name = "ButBuffer2"
        Me.ButBuffer2.UseVisualStyleBackColor = True
        '
        'ButBuffer3
        '
        resources.ApplyResources(Me.ButBuffer3, "ButBuffer3")
        Me.ButBuffer3.Name = "ButBuffer3"
        Me.ButBuffer3.UseVisualStyleBackColor = True
        '
        'Param1Plus
        '
        resources.ApplyResources(Me.Param1Plus, "Param1Plus")
        Me.Param1Plus.Name = "Param1Plus"
        Me.Param1Plus.UseVisualStyleBackColor = True
        '
        'Param2Plus
        '
        resources.ApplyResources(Me.Param2Plus, "Param2Plus")
        Me.Param2Plus.Name = "Param2Plus"
        Me.Param2Plus.UseVisualStyleBackColor = True
        '
        'Param3Plus
        '
        resources.ApplyResources(Me.Param3Plus, "Param3Plus")
        Me.Param3Plus.Name = "Param3Plus"
        Me.Param3Plus.UseVisualStyleBackColor = True
        '
        'Param3Moins
        '
        resources.ApplyResources(Me.Param3Moins, "Param3Moins")
        Me.Param3Moins.Name = "Param3Moins"
        Me.Param3Moins.UseVisualStyleBackColor = True
        '
        'Param2Moins
        '
        resources.ApplyResources(Me.Param2Moins, "Param2Moins")
        Me.Param2Moins.Name = "Param2Moins"
        Me.Param2Moins.UseVisualStyleBackColor = True
        '
        'Param1Moins
        '
        resources.ApplyResources(Me.Param1Moins, "Param1Moins")
        Me.Param1Moins.Name = "Param1Moins"
        Me.Param1Moins.UseVisualStyleBackColor = True
        '
        'FrmBufferSetting
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Param3Moins)
        Me.Controls.Add(Me.Param2Moins)
        Me.Controls.Add(Me.Param1Moins)
        Me.Controls.Add(Me.Param3Plus)
        Me.Controls.Add(Me.Param2Plus)
        Me.Controls.Add(Me.Param1Plus)
        Me.Controls.Add(Me.ButBuffer3)
        Me.Controls.Add(Me.ButBuffer2)
        Me.Controls.Add(Me.ButBuffer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBufferSetting"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButBuffer1 As System.Windows.Forms.Button
    Friend WithEvents ButBuffer2 As System.Windows.Forms.Button
    Friend WithEvents ButBuffer3 As System.Windows.Forms.Button
    Friend WithEvents Param1Plus As System.Windows.Forms.Button
    Friend WithEvents Param2Plus As System.Windows.Forms.Button
    Friend WithEvents Param3Plus As System.Windows.Forms.Button
    Friend WithEvents Param3Moins As System.Windows.Forms.Button
    Friend WithEvents Param2Moins As System.Windows.Forms.Button
    Friend WithEvents Param1Moins As System.Windows.Forms.Button
End Class
End Namespace
