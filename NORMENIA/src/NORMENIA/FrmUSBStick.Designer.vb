Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUSBStick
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmUSBStick))
        Me.ButRefresh = New System.Windows.Forms.Button
        Me.ButSelect = New System.Windows.Forms.Button
        Me.ButQuit = New System.Windows.Forms.Button
        Me.ButSave = New System.Windows.Forms.Button
        Me.GrdUSBStick = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.GrdUSBStick, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButRefresh
        '
        resources.ApplyResources(Me.ButRefresh, "ButRefresh")
        Me.ButRefresh.Image = Global.Support.Resources2.Circulation
        Me.ButRefresh.Name = "ButRefresh"
        Me.ButRefresh.UseVisualStyleBackColor = True
        '
        'ButSelect
        '
        resources.ApplyResources(Me.ButSelect, "ButSelect")
        Me.ButSelect.Image = Global.Support.Resources2.Accect
        Me.ButSelect.Name = "ButSelect"
        Me.ButSelect.UseVisualStyleBackColor = True
        '
        'ButQuit
        '
        resources.ApplyResources(Me.ButQuit, "ButQuit")
        Me.ButQuit.Image = Global.Support.Resources2.Delete_icon_32x
        Me.ButQuit.Name = "ButQuit"
        Me.ButQuit.UseVisualStyleBackColor = True
        '
        'ButSave
        '
        resources.ApplyResources(Me.ButSave, "ButSave")
        Me.ButSave.Image = Global.Support.Resources2.Export
        Me.ButSave.Name = "ButSave"
        Me.ButSave.UseVisualStyleBackColor = True
        '
        'GrdUSBStick
        '
        Me.GrdUSBStick.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.GrdUSBStick.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.GrdUSBStick, "GrdUSBStick")
        Me.GrdUSBStick.Name = "GrdUSBStick"
        Me.GrdUSBStick.Rows.Count = 1
        Me.GrdUSBStick.Rows.DefaultSize = 34
        Me.GrdUSBStick.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.GrdUSBStick.StyleInfo = resources.GetString("GrdUSBStick.StyleInfo")
        '
        'FrmUSBStick
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButSave)
        Me.Controls.Add(Me.ButQuit)
        Me.Controls.Add(Me.ButSelect)
        Me.Controls.Add(Me.ButRefresh)
        Me.Controls.Add(Me.GrdUSBStick)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmUSBStick"
        CType(Me.GrdUSBStick, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButRefresh As System.Windows.Forms.Button
    Friend WithEvents ButSelect As System.Windows.Forms.Button
    Friend WithEvents ButQuit As System.Windows.Forms.Button
    Friend WithEvents ButSave As System.Windows.Forms.Button
    Friend WithEvents GrdUSBStick As C1.Win.C1FlexGrid.C1FlexGrid
End Class
End Namespace
