Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPanierStatistics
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPanierStatistics))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GrdStatistics = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.DateTimePicker1 = New C1.Win.C1Input.C1DateEdit()
        Me.DateTimePicker2 = New C1.Win.C1Input.C1DateEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.lblMachineName = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        CType(Me.GrdStatistics, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateTimePicker1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateTimePicker2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GrdStatistics
        '
        Me.GrdStatistics.AllowEditing = False
        resources.ApplyResources(Me.GrdStatistics, "GrdStatistics")
        Me.GrdStatistics.Name = "GrdStatistics"
        Me.GrdStatistics.Rows.Count = 1
        Me.GrdStatistics.Rows.DefaultSize = 31
        Me.GrdStatistics.StyleInfo = resources.GetString("GrdStatistics.StyleInfo")
        '
        'btnAnnuler
        '
        resources.ApplyResources(Me.btnAnnuler, "btnAnnuler")
        Me.btnAnnuler.Image = Global.Support.Resources2.Delete_icon_32x
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'DateTimePicker1
        '
        resources.ApplyResources(Me.DateTimePicker1, "DateTimePicker1")
        Me.DateTimePicker1.Calendar.RightToLeft = CType(resources.GetObject("DateTimePicker1.Calendar.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.DateTimePicker1.DisplayFormat.CustomFormat = resources.GetString("DateTimePicker1.DisplayFormat.CustomFormat")
        Me.DateTimePicker1.DisplayFormat.Inherit = CType(resources.GetObject("DateTimePicker1.DisplayFormat.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        '
        'DateTimePicker2
        '
        resources.ApplyResources(Me.DateTimePicker2, "DateTimePicker2")
        Me.DateTimePicker2.Calendar.RightToLeft = CType(resources.GetObject("DateTimePicker2.Calendar.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.DateTimePicker2.DisplayFormat.CustomFormat = resources.GetString("DateTimePicker2.DisplayFormat.CustomFormat")
        Me.DateTimePicker2.DisplayFormat.Inherit = CType(resources.GetObject("DateTimePicker2.DisplayFormat.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        Me.DateTimePicker2.EditFormat.CustomFormat = resources.GetString("DateTimePicker2.EditFormat.CustomFormat")
        Me.DateTimePicker2.EditFormat.Inherit = CType(resources.GetObject("DateTimePicker2.EditFormat.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        Me.DateTimePicker2.Name = "DateTimePicker2"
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
        'lblTotal
        '
        resources.ApplyResources(Me.lblTotal, "lblTotal")
        Me.lblTotal.Name = "lblTotal"
        '
        'lblMachineName
        '
        resources.ApplyResources(Me.lblMachineName, "lblMachineName")
        Me.lblMachineName.Name = "lblMachineName"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'FrmPanierStatistics
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblMachineName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblTotal)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DateTimePicker2)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.btnAnnuler)
        Me.Controls.Add(Me.GrdStatistics)
        Me.Controls.Add(Me.Label2)
        Me.MinimizeBox = False
        Me.Name = "FrmPanierStatistics"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.GrdStatistics, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateTimePicker1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateTimePicker2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents GrdStatistics As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents DateTimePicker1 As C1.Win.C1Input.C1DateEdit
    Friend WithEvents DateTimePicker2 As C1.Win.C1Input.C1DateEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents lblMachineName As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
End Namespace
