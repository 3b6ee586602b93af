Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDelLineorPoint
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDelLineorPoint))
        Me.ChkCreLine = New System.Windows.Forms.CheckBox()
        Me.ChkCreWpts = New System.Windows.Forms.CheckBox()
        Me.ButCancel = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabNbLine = New System.Windows.Forms.Label()
        Me.PB1 = New System.Windows.Forms.ProgressBar()
        Me.GrpDelLine = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CboNbLine = New System.Windows.Forms.ComboBox()
        Me.ButDelTransfertLine = New System.Windows.Forms.Button()
        Me.GrpDelLine.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChkCreLine
        '
        resources.ApplyResources(Me.ChkCreLine, "ChkCreLine")
        Me.ChkCreLine.Image = Global.Support.Resources2.NavLine
        Me.ChkCreLine.Name = "ChkCreLine"
        Me.ChkCreLine.UseVisualStyleBackColor = True
        '
        'ChkCreWpts
        '
        resources.ApplyResources(Me.ChkCreWpts, "ChkCreWpts")
        Me.ChkCreWpts.Image = Global.Support.Resources2.Wp_GPS
        Me.ChkCreWpts.Name = "ChkCreWpts"
        Me.ChkCreWpts.UseVisualStyleBackColor = True
        '
        'ButCancel
        '
        resources.ApplyResources(Me.ButCancel, "ButCancel")
        Me.ButCancel.Image = Global.Support.Resources2.Delete_icon_32x
        Me.ButCancel.Name = "ButCancel"
        Me.ButCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'LabNbLine
        '
        resources.ApplyResources(Me.LabNbLine, "LabNbLine")
        Me.LabNbLine.Name = "LabNbLine"
        '
        'PB1
        '
        resources.ApplyResources(Me.PB1, "PB1")
        Me.PB1.Name = "PB1"
        '
        'GrpDelLine
        '
        resources.ApplyResources(Me.GrpDelLine, "GrpDelLine")
        Me.GrpDelLine.Controls.Add(Me.Label3)
        Me.GrpDelLine.Controls.Add(Me.Label2)
        Me.GrpDelLine.Controls.Add(Me.CboNbLine)
        Me.GrpDelLine.Controls.Add(Me.ButDelTransfertLine)
        Me.GrpDelLine.Controls.Add(Me.LabNbLine)
        Me.GrpDelLine.Controls.Add(Me.PB1)
        Me.GrpDelLine.Name = "GrpDelLine"
        Me.GrpDelLine.TabStop = False
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'CboNbLine
        '
        resources.ApplyResources(Me.CboNbLine, "CboNbLine")
        Me.CboNbLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboNbLine.FormattingEnabled = True
        Me.CboNbLine.Items.AddRange(New Object() {resources.GetString("CboNbLine.Items"), resources.GetString("CboNbLine.Items1"), resources.GetString("CboNbLine.Items2"), resources.GetString("CboNbLine.Items3"), resources.GetString("CboNbLine.Items4"), resources.GetString("CboNbLine.Items5"), resources.GetString("CboNbLine.Items6")})
        Me.CboNbLine.Name = "CboNbLine"
        '
        'ButDelTransfertLine
        '
        resources.ApplyResources(Me.ButDelTransfertLine, "ButDelTransfertLine")
        Me.ButDelTransfertLine.Image = Global.Support.Resources2.Sweep
        Me.ButDelTransfertLine.Name = "ButDelTransfertLine"
        Me.ButDelTransfertLine.UseVisualStyleBackColor = True
        '
        'FrmDelLineorPoint
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GrpDelLine)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButCancel)
        Me.Controls.Add(Me.ChkCreLine)
        Me.Controls.Add(Me.ChkCreWpts)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmDelLineorPoint"
        Me.GrpDelLine.ResumeLayout(False)
        Me.GrpDelLine.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ChkCreLine As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCreWpts As System.Windows.Forms.CheckBox
    Friend WithEvents ButCancel As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabNbLine As System.Windows.Forms.Label
    Friend WithEvents PB1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GrpDelLine As System.Windows.Forms.GroupBox
    Friend WithEvents ButDelTransfertLine As System.Windows.Forms.Button
    Friend WithEvents CboNbLine As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
End Namespace
