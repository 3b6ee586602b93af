Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmStatHData
    Inherits System.Windows.Forms.Form

    'La méthode substituée Dispose du formulaire pour nettoyer la liste des composants.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmStatHData))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DateStart = New C1.Win.C1Input.C1DateEdit()
        Me.DateStop = New C1.Win.C1Input.C1DateEdit()
        Me.GrdStat = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.LabProd = New System.Windows.Forms.Label()
        Me.ChkRapDetail = New System.Windows.Forms.CheckBox()
        Me.PB1 = New System.Windows.Forms.ProgressBar()
        Me.LabFind = New System.Windows.Forms.Label()
        Me.ButExp_Excel = New System.Windows.Forms.Button()
        Me.ButExport = New System.Windows.Forms.Button()
        Me.ButdelData = New System.Windows.Forms.Button()
        Me.ButReset = New System.Windows.Forms.Button()
        Me.ButQuit = New System.Windows.Forms.Button()
        Me.ButSelect = New System.Windows.Forms.Button()
        Me.ButRefresh = New System.Windows.Forms.Button()
        Me.CboChantier = New System.Windows.Forms.ComboBox()
        Me.ChkChantier = New System.Windows.Forms.CheckBox()
        CType(Me.DateStart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateStop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrdStat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(360, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 25)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Au"
        '
        'DateStart
        '
        Me.DateStart.AutoSize = False
        Me.DateStart.ButtonWidth = 50
        Me.DateStart.Calendar.DayNameLength = 1
        Me.DateStart.Calendar.Font = New System.Drawing.Font("Tahoma", 15.75!)
        Me.DateStart.Calendar.RightToLeft = System.Windows.Forms.RightToLeft.Inherit
        Me.DateStart.CustomFormat = "dd/MM/yyyy"
        Me.DateStart.DisplayFormat.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.DateStart.DisplayFormat.Inherit = CType(220, C1.Win.C1Input.FormatInfoInheritFlags)
        Me.DateStart.EditFormat.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.DateStart.EditFormat.Inherit = CType(220, C1.Win.C1Input.FormatInfoInheritFlags)
        Me.DateStart.Font = New System.Drawing.Font("Tahoma", 14.25!)
        Me.DateStart.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.DateStart.Location = New System.Drawing.Point(77, 59)
        Me.DateStart.Name = "DateStart"
        Me.DateStart.Size = New System.Drawing.Size(277, 56)
        Me.DateStart.TabIndex = 7
        Me.DateStart.Tag = Nothing
        '
        'DateStop
        '
        Me.DateStop.AutoSize = False
        Me.DateStop.ButtonWidth = 50
        Me.DateStop.Calendar.DayNameLength = 1
        Me.DateStop.Calendar.Font = New System.Drawing.Font("Tahoma", 15.75!)
        Me.DateStop.Calendar.RightToLeft = System.Windows.Forms.RightToLeft.Inherit
        Me.DateStop.CustomFormat = "dd/MM/yyyy"
        Me.DateStop.DisplayFormat.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.DateStop.DisplayFormat.Inherit = CType(220, C1.Win.C1Input.FormatInfoInheritFlags)
        Me.DateStop.EditFormat.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.DateStop.EditFormat.Inherit = CType(220, C1.Win.C1Input.FormatInfoInheritFlags)
        Me.DateStop.Font = New System.Drawing.Font("Tahoma", 14.25!)
        Me.DateStop.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
        Me.DateStop.Location = New System.Drawing.Point(415, 59)
        Me.DateStop.Name = "DateStop"
        Me.DateStop.Size = New System.Drawing.Size(290, 56)
        Me.DateStop.TabIndex = 8
        Me.DateStop.Tag = Nothing
        '
        'GrdStat
        '
        Me.GrdStat.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.GrdStat.AllowEditing = False
        Me.GrdStat.AllowFiltering = True
        Me.GrdStat.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GrdStat.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrdStat.ColumnInfo = "3,1,0,0,0,85,Columns:"
        Me.GrdStat.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrdStat.Location = New System.Drawing.Point(16, 137)
        Me.GrdStat.Name = "GrdStat"
        Me.GrdStat.Rows.Count = 2
        Me.GrdStat.Rows.DefaultSize = 28
        Me.GrdStat.Size = New System.Drawing.Size(690, 143)
        Me.GrdStat.StyleInfo = resources.GetString("GrdStat.StyleInfo")
        Me.GrdStat.TabIndex = 73
        '
        'LabProd
        '
        Me.LabProd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabProd.AutoSize = True
        Me.LabProd.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabProd.ForeColor = System.Drawing.Color.Maroon
        Me.LabProd.Location = New System.Drawing.Point(27, 290)
        Me.LabProd.Name = "LabProd"
        Me.LabProd.Size = New System.Drawing.Size(115, 25)
        Me.LabProd.TabIndex = 74
        Me.LabProd.Text = "Productivité"
        '
        'ChkRapDetail
        '
        Me.ChkRapDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ChkRapDetail.AutoSize = True
        Me.ChkRapDetail.Font = New System.Drawing.Font("Tahoma", 15.75!)
        Me.ChkRapDetail.Location = New System.Drawing.Point(192, 361)
        Me.ChkRapDetail.Name = "ChkRapDetail"
        Me.ChkRapDetail.Size = New System.Drawing.Size(182, 29)
        Me.ChkRapDetail.TabIndex = 75
        Me.ChkRapDetail.Text = "Rapport Détaillé"
        Me.ChkRapDetail.UseVisualStyleBackColor = True
        '
        'PB1
        '
        Me.PB1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PB1.Location = New System.Drawing.Point(25, 328)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(667, 11)
        Me.PB1.TabIndex = 78
        Me.PB1.Visible = False
        '
        'LabFind
        '
        Me.LabFind.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabFind.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabFind.Location = New System.Drawing.Point(561, 299)
        Me.LabFind.Name = "LabFind"
        Me.LabFind.Size = New System.Drawing.Size(131, 25)
        Me.LabFind.TabIndex = 79
        Me.LabFind.Text = "DoEvents"
        Me.LabFind.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ButExp_Excel
        '
        Me.ButExp_Excel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButExp_Excel.Image = Global.Support.Resources2.Excel3
        Me.ButExp_Excel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButExp_Excel.Location = New System.Drawing.Point(561, 349)
        Me.ButExp_Excel.Name = "ButExp_Excel"
        Me.ButExp_Excel.Size = New System.Drawing.Size(69, 56)
        Me.ButExp_Excel.TabIndex = 81
        Me.ButExp_Excel.UseVisualStyleBackColor = True
        '
        'ButExport
        '
        Me.ButExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButExport.Image = Global.Support.Resources2.Export
        Me.ButExport.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButExport.Location = New System.Drawing.Point(486, 349)
        Me.ButExport.Name = "ButExport"
        Me.ButExport.Size = New System.Drawing.Size(69, 56)
        Me.ButExport.TabIndex = 80
        Me.ButExport.UseVisualStyleBackColor = True
        '
        'ButdelData
        '
        Me.ButdelData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButdelData.Image = Global.Support.Resources2.RemoveData
        Me.ButdelData.Location = New System.Drawing.Point(16, 349)
        Me.ButdelData.Name = "ButdelData"
        Me.ButdelData.Size = New System.Drawing.Size(69, 56)
        Me.ButdelData.TabIndex = 77
        Me.ButdelData.UseVisualStyleBackColor = True
        '
        'ButReset
        '
        Me.ButReset.Image = Global.Support.Resources2.Crono
        Me.ButReset.Location = New System.Drawing.Point(12, 59)
        Me.ButReset.Name = "ButReset"
        Me.ButReset.Size = New System.Drawing.Size(59, 56)
        Me.ButReset.TabIndex = 76
        Me.ButReset.UseVisualStyleBackColor = True
        '
        'ButQuit
        '
        Me.ButQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButQuit.Image = Global.Support.Resources2.Delete_icon_32x
        Me.ButQuit.Location = New System.Drawing.Point(636, 349)
        Me.ButQuit.Name = "ButQuit"
        Me.ButQuit.Size = New System.Drawing.Size(69, 56)
        Me.ButQuit.TabIndex = 72
        Me.ButQuit.UseVisualStyleBackColor = True
        '
        'ButSelect
        '
        Me.ButSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButSelect.Image = Global.Support.Resources2.Accect
        Me.ButSelect.Location = New System.Drawing.Point(411, 349)
        Me.ButSelect.Name = "ButSelect"
        Me.ButSelect.Size = New System.Drawing.Size(69, 56)
        Me.ButSelect.TabIndex = 71
        Me.ButSelect.UseVisualStyleBackColor = True
        Me.ButSelect.Visible = False
        '
        'ButRefresh
        '
        Me.ButRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButRefresh.Image = Global.Support.Resources2.Circulation
        Me.ButRefresh.Location = New System.Drawing.Point(107, 349)
        Me.ButRefresh.Name = "ButRefresh"
        Me.ButRefresh.Size = New System.Drawing.Size(69, 56)
        Me.ButRefresh.TabIndex = 70
        Me.ButRefresh.UseVisualStyleBackColor = True
        '
        'CboChantier
        '
        Me.CboChantier.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboChantier.Enabled = False
        Me.CboChantier.Font = New System.Drawing.Font("Tahoma", 15.75!)
        Me.CboChantier.FormattingEnabled = True
        Me.CboChantier.Location = New System.Drawing.Point(134, 12)
        Me.CboChantier.Name = "CboChantier"
        Me.CboChantier.Size = New System.Drawing.Size(567, 33)
        Me.CboChantier.TabIndex = 88
        '
        'ChkChantier
        '
        Me.ChkChantier.AutoSize = True
        Me.ChkChantier.Font = New System.Drawing.Font("Tahoma", 15.75!)
        Me.ChkChantier.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ChkChantier.Location = New System.Drawing.Point(16, 12)
        Me.ChkChantier.Name = "ChkChantier"
        Me.ChkChantier.Size = New System.Drawing.Size(112, 29)
        Me.ChkChantier.TabIndex = 87
        Me.ChkChantier.Text = "Chantier"
        Me.ChkChantier.UseVisualStyleBackColor = True
        '
        'FrmStatHData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(719, 417)
        Me.Controls.Add(Me.CboChantier)
        Me.Controls.Add(Me.ChkChantier)
        Me.Controls.Add(Me.ButExp_Excel)
        Me.Controls.Add(Me.ButExport)
        Me.Controls.Add(Me.LabFind)
        Me.Controls.Add(Me.PB1)
        Me.Controls.Add(Me.ButdelData)
        Me.Controls.Add(Me.ButReset)
        Me.Controls.Add(Me.ChkRapDetail)
        Me.Controls.Add(Me.LabProd)
        Me.Controls.Add(Me.GrdStat)
        Me.Controls.Add(Me.ButQuit)
        Me.Controls.Add(Me.ButSelect)
        Me.Controls.Add(Me.ButRefresh)
        Me.Controls.Add(Me.DateStop)
        Me.Controls.Add(Me.DateStart)
        Me.Controls.Add(Me.Label2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 400)
        Me.Name = "FrmStatHData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Statistiques"
        CType(Me.DateStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateStop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrdStat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DateStart As C1.Win.C1Input.C1DateEdit
    Friend WithEvents DateStop As C1.Win.C1Input.C1DateEdit
    Friend WithEvents ButQuit As System.Windows.Forms.Button
    Friend WithEvents ButSelect As System.Windows.Forms.Button
    Friend WithEvents ButRefresh As System.Windows.Forms.Button
    Friend WithEvents GrdStat As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents LabProd As System.Windows.Forms.Label
    Friend WithEvents ChkRapDetail As System.Windows.Forms.CheckBox
    Friend WithEvents ButReset As System.Windows.Forms.Button
    Friend WithEvents ButdelData As System.Windows.Forms.Button
    Friend WithEvents PB1 As System.Windows.Forms.ProgressBar
    Friend WithEvents LabFind As System.Windows.Forms.Label
    Friend WithEvents ButExport As System.Windows.Forms.Button
    Friend WithEvents ButExp_Excel As System.Windows.Forms.Button
    Friend WithEvents CboChantier As System.Windows.Forms.ComboBox
    Friend WithEvents ChkChantier As System.Windows.Forms.CheckBox
End Class
End Namespace
