Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOpenMap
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmOpenMap))
        Me.cboProjets = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnOuvrir = New System.Windows.Forms.Button()
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.btnImporter = New System.Windows.Forms.Button()
        Me.chkProjetParDefault = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButSearch = New System.Windows.Forms.Button()
        Me.ButAddToProjet = New System.Windows.Forms.Button()
        Me.ButSelect = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GrdProjet = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Pb1 = New System.Windows.Forms.ProgressBar()
        Me.ChkStarGPS = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GrdProjet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboProjets
        '
        Me.cboProjets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboProjets, "cboProjets")
        Me.cboProjets.FormattingEnabled = True
        Me.cboProjets.Name = "cboProjets"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btnOuvrir
        '
        resources.ApplyResources(Me.btnOuvrir, "btnOuvrir")
        Me.btnOuvrir.Image = Global.Support.Resources2.FolderWithGISDataOpenState32
        Me.btnOuvrir.Name = "btnOuvrir"
        Me.ToolTip1.SetToolTip(Me.btnOuvrir, resources.GetString("btnOuvrir.ToolTip"))
        Me.btnOuvrir.UseVisualStyleBackColor = True
        '
        'btnAnnuler
        '
        resources.ApplyResources(Me.btnAnnuler, "btnAnnuler")
        Me.btnAnnuler.Image = Global.Support.Resources2.Delete_icon_32x
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.ToolTip1.SetToolTip(Me.btnAnnuler, resources.GetString("btnAnnuler.ToolTip"))
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'btnImporter
        '
        Me.btnImporter.Image = Global.Support.Resources2.EffectsLayerDepthPriority32
        resources.ApplyResources(Me.btnImporter, "btnImporter")
        Me.btnImporter.Name = "btnImporter"
        Me.ToolTip1.SetToolTip(Me.btnImporter, resources.GetString("btnImporter.ToolTip"))
        Me.btnImporter.UseVisualStyleBackColor = True
        '
        'chkProjetParDefault
        '
        Me.chkProjetParDefault.Checked = True
        Me.chkProjetParDefault.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.chkProjetParDefault, "chkProjetParDefault")
        Me.chkProjetParDefault.Name = "chkProjetParDefault"
        Me.chkProjetParDefault.UseVisualStyleBackColor = True
        '
        'ButSearch
        '
        Me.ButSearch.Image = Global.Support.Resources2.Cle_USB_2
        resources.ApplyResources(Me.ButSearch, "ButSearch")
        Me.ButSearch.Name = "ButSearch"
        Me.ToolTip1.SetToolTip(Me.ButSearch, resources.GetString("ButSearch.ToolTip"))
        Me.ButSearch.UseVisualStyleBackColor = True
        '
        'ButAddToProjet
        '
        Me.ButAddToProjet.Image = Global.Support.Resources2.Archive
        resources.ApplyResources(Me.ButAddToProjet, "ButAddToProjet")
        Me.ButAddToProjet.Name = "ButAddToProjet"
        Me.ToolTip1.SetToolTip(Me.ButAddToProjet, resources.GetString("ButAddToProjet.ToolTip"))
        Me.ButAddToProjet.UseVisualStyleBackColor = True
        '
        'ButSelect
        '
        Me.ButSelect.Image = Global.Support.Resources2.Accect
        resources.ApplyResources(Me.ButSelect, "ButSelect")
        Me.ButSelect.Name = "ButSelect"
        Me.ToolTip1.SetToolTip(Me.ButSelect, resources.GetString("ButSelect.ToolTip"))
        Me.ButSelect.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButSelect)
        Me.GroupBox1.Controls.Add(Me.ButAddToProjet)
        Me.GroupBox1.Controls.Add(Me.GrdProjet)
        Me.GroupBox1.Controls.Add(Me.ButSearch)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'GrdProjet
        '
        Me.GrdProjet.AllowEditing = False
        Me.GrdProjet.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.GrdProjet, "GrdProjet")
        Me.GrdProjet.Name = "GrdProjet"
        Me.GrdProjet.Rows.Count = 1
        Me.GrdProjet.Rows.DefaultSize = 31
        Me.GrdProjet.StyleInfo = resources.GetString("GrdProjet.StyleInfo")
        '
        'Pb1
        '
        resources.ApplyResources(Me.Pb1, "Pb1")
        Me.Pb1.Name = "Pb1"
        '
        'ChkStarGPS
        '
        Me.ChkStarGPS.Checked = True
        Me.ChkStarGPS.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.ChkStarGPS, "ChkStarGPS")
        Me.ChkStarGPS.Name = "ChkStarGPS"
        Me.ChkStarGPS.UseVisualStyleBackColor = True
        '
        'FrmOpenMap
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ChkStarGPS)
        Me.Controls.Add(Me.Pb1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkProjetParDefault)
        Me.Controls.Add(Me.btnImporter)
        Me.Controls.Add(Me.btnAnnuler)
        Me.Controls.Add(Me.btnOuvrir)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboProjets)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmOpenMap"
        Me.ShowIcon = False
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.GrdProjet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboProjets As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOuvrir As System.Windows.Forms.Button
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents btnImporter As System.Windows.Forms.Button
    Friend WithEvents chkProjetParDefault As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ButSearch As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ButAddToProjet As System.Windows.Forms.Button
    Friend WithEvents GrdProjet As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ButSelect As System.Windows.Forms.Button
    Friend WithEvents Pb1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ChkStarGPS As System.Windows.Forms.CheckBox
End Class
End Namespace
