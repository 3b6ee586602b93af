Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmChoixGPS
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmChoixGPS))
        Me.ButClose = New System.Windows.Forms.Button()
        Me.GRD_Port = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ButRemane = New System.Windows.Forms.Button()
        CType(Me.GRD_Port, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButClose
        '
        resources.ApplyResources(Me.ButClose, "ButClose")
        Me.ButClose.Image = Global.Support.Resources2.Accect
        Me.ButClose.Name = "ButClose"
        Me.ButClose.UseVisualStyleBackColor = True
        '
        'GRD_Port
        '
        resources.ApplyResources(Me.GRD_Port, "GRD_Port")
        Me.GRD_Port.AllowEditing = False
        Me.GRD_Port.Name = "GRD_Port"
        Me.GRD_Port.Rows.Count = 1
        Me.GRD_Port.Rows.DefaultSize = 28
        Me.GRD_Port.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.GRD_Port.StyleInfo = resources.GetString("GRD_Port.StyleInfo")
        '
        'ButRemane
        '
        resources.ApplyResources(Me.ButRemane, "ButRemane")
        Me.ButRemane.Image = Global.Support.Resources2.EditingStopEditing32
        Me.ButRemane.Name = "ButRemane"
        Me.ButRemane.UseVisualStyleBackColor = True
        '
        'FrmChoixGPS
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButRemane)
        Me.Controls.Add(Me.GRD_Port)
        Me.Controls.Add(Me.ButClose)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmChoixGPS"
        Me.ShowInTaskbar = False
        Me.TopMost = True
        CType(Me.GRD_Port, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButClose As System.Windows.Forms.Button
    Friend WithEvents GRD_Port As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ButRemane As System.Windows.Forms.Button
End Class
End Namespace
