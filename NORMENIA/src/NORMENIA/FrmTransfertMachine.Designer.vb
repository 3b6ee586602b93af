Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTransfertMachine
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTransfertMachine))
        Me.RadExport = New System.Windows.Forms.RadioButton()
        Me.RadImport = New System.Windows.Forms.RadioButton()
        Me.grpRepertoireSortie = New System.Windows.Forms.GroupBox()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnQuitter = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DateStart = New C1.Win.C1Input.C1DateEdit()
        Me.PBar1 = New System.Windows.Forms.ProgressBar()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadLine = New System.Windows.Forms.RadioButton()
        Me.RadPoint = New System.Windows.Forms.RadioButton()
        Me.btnShowKeyboard = New System.Windows.Forms.Button()
        Me.grpRepertoireSortie.SuspendLayout()
        CType(Me.DateStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RadExport
        '
        resources.ApplyResources(Me.RadExport, "RadExport")
        Me.RadExport.Checked = True
        Me.RadExport.Name = "RadExport"
        Me.RadExport.TabStop = True
        Me.RadExport.UseVisualStyleBackColor = True
        '
        'RadImport
        '
        resources.ApplyResources(Me.RadImport, "RadImport")
        Me.RadImport.Name = "RadImport"
        Me.RadImport.UseVisualStyleBackColor = True
        '
        'grpRepertoireSortie
        '
        resources.ApplyResources(Me.grpRepertoireSortie, "grpRepertoireSortie")
        Me.grpRepertoireSortie.Controls.Add(Me.lblFileName)
        Me.grpRepertoireSortie.Controls.Add(Me.btnSelectFile)
        Me.grpRepertoireSortie.Name = "grpRepertoireSortie"
        Me.grpRepertoireSortie.TabStop = False
        '
        'lblFileName
        '
        resources.ApplyResources(Me.lblFileName, "lblFileName")
        Me.lblFileName.BackColor = System.Drawing.Color.White
        Me.lblFileName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFileName.Name = "lblFileName"
        '
        'btnSelectFile
        '
        resources.ApplyResources(Me.btnSelectFile, "btnSelectFile")
        Me.btnSelectFile.Name = "btnSelectFile"
        '
        'btnExport
        '
        resources.ApplyResources(Me.btnExport, "btnExport")
        Me.btnExport.Name = "btnExport"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnQuitter
        '
        resources.ApplyResources(Me.btnQuitter, "btnQuitter")
        Me.btnQuitter.Name = "btnQuitter"
        Me.btnQuitter.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'DateStart
        '
        resources.ApplyResources(Me.DateStart, "DateStart")
        Me.DateStart.Calendar.DayNameLength = 1
        Me.DateStart.Calendar.Font = CType(resources.GetObject("DateStart.Calendar.Font"), System.Drawing.Font)
        Me.DateStart.Calendar.RightToLeft = CType(resources.GetObject("DateStart.Calendar.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.DateStart.DisplayFormat.FormatType = CType(resources.GetObject("DateStart.DisplayFormat.FormatType"), C1.Win.C1Input.FormatTypeEnum)
        Me.DateStart.DisplayFormat.Inherit = CType(resources.GetObject("DateStart.DisplayFormat.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        Me.DateStart.EditFormat.FormatType = CType(resources.GetObject("DateStart.EditFormat.FormatType"), C1.Win.C1Input.FormatTypeEnum)
        Me.DateStart.EditFormat.Inherit = CType(resources.GetObject("DateStart.EditFormat.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        Me.DateStart.Name = "DateStart"
        '
        'PBar1
        '
        resources.ApplyResources(Me.PBar1, "PBar1")
        Me.PBar1.Name = "PBar1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadLine)
        Me.GroupBox1.Controls.Add(Me.RadPoint)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'RadLine
        '
        resources.ApplyResources(Me.RadLine, "RadLine")
        Me.RadLine.Name = "RadLine"
        Me.RadLine.UseVisualStyleBackColor = True
        '
        'RadPoint
        '
        resources.ApplyResources(Me.RadPoint, "RadPoint")
        Me.RadPoint.Checked = True
        Me.RadPoint.Name = "RadPoint"
        Me.RadPoint.TabStop = True
        Me.RadPoint.UseVisualStyleBackColor = True
        '
        'btnShowKeyboard
        '
        resources.ApplyResources(Me.btnShowKeyboard, "btnShowKeyboard")
        Me.btnShowKeyboard.Name = "btnShowKeyboard"
        Me.btnShowKeyboard.UseVisualStyleBackColor = True
        '
        'FrmTransfertMachine
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnShowKeyboard)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PBar1)
        Me.Controls.Add(Me.DateStart)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnQuitter)
        Me.Controls.Add(Me.grpRepertoireSortie)
        Me.Controls.Add(Me.RadImport)
        Me.Controls.Add(Me.RadExport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmTransfertMachine"
        Me.grpRepertoireSortie.ResumeLayout(False)
        CType(Me.DateStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RadExport As System.Windows.Forms.RadioButton
    Friend WithEvents RadImport As System.Windows.Forms.RadioButton
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnQuitter As System.Windows.Forms.Button
    Friend WithEvents grpRepertoireSortie As System.Windows.Forms.GroupBox
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DateStart As C1.Win.C1Input.C1DateEdit
    Friend WithEvents PBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadLine As System.Windows.Forms.RadioButton
    Friend WithEvents RadPoint As System.Windows.Forms.RadioButton
    Friend WithEvents btnShowKeyboard As System.Windows.Forms.Button
End Class
End Namespace
