Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_find_BlueT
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_find_BlueT))
        Me.LabDevice = New System.Windows.Forms.Label
        Me.Label_Dev = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.LabPort = New System.Windows.Forms.Label
        Me.ButQuit = New System.Windows.Forms.Button
        Me.But_Device_Name = New System.Windows.Forms.Button
        Me.ButOpen = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LabDevice
        '
        resources.ApplyResources(Me.LabDevice, "LabDevice")
        Me.LabDevice.Name = "LabDevice"
        '
        'Label_Dev
        '
        resources.ApplyResources(Me.Label_Dev, "Label_Dev")
        Me.Label_Dev.Name = "Label_Dev"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'LabPort
        '
        resources.ApplyResources(Me.LabPort, "LabPort")
        Me.LabPort.Name = "LabPort"
        '
        'ButQuit
        '
        resources.ApplyResources(Me.ButQuit, "ButQuit")
        Me.ButQuit.Image = Global.Support.Resources2.Accect
        Me.ButQuit.Name = "ButQuit"
        Me.ButQuit.UseVisualStyleBackColor = True
        '
        'But_Device_Name
        '
        resources.ApplyResources(Me.But_Device_Name, "But_Device_Name")
        Me.But_Device_Name.Image = Global.Support.Resources2.bluetooth
        Me.But_Device_Name.Name = "But_Device_Name"
        Me.But_Device_Name.UseVisualStyleBackColor = True
        '
        'ButOpen
        '
        resources.ApplyResources(Me.ButOpen, "ButOpen")
        Me.ButOpen.Image = Global.Support.Resources2.Recherche1
        Me.ButOpen.Name = "ButOpen"
        Me.ButOpen.UseVisualStyleBackColor = True
        '
        'Frm_find_BlueT
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LabPort)
        Me.Controls.Add(Me.ButQuit)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label_Dev)
        Me.Controls.Add(Me.LabDevice)
        Me.Controls.Add(Me.But_Device_Name)
        Me.Controls.Add(Me.ButOpen)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_find_BlueT"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButOpen As System.Windows.Forms.Button
    Friend WithEvents But_Device_Name As System.Windows.Forms.Button
    Friend WithEvents LabDevice As System.Windows.Forms.Label
    Friend WithEvents Label_Dev As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButQuit As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabPort As System.Windows.Forms.Label
End Class
End Namespace
