Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAddJPG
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAddJPG))
        Me.grpRepertoireSortie = New System.Windows.Forms.GroupBox
        Me.lblDirName = New System.Windows.Forms.Label
        Me.btnSelectFile = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.ButFindUSBStick = New System.Windows.Forms.Button
        Me.GrdProjet = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.ButAddToProjet = New System.Windows.Forms.Button
        Me.ButSearch = New System.Windows.Forms.Button
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.ButDel = New System.Windows.Forms.Button
        Me.GrdDelete = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.ButSelect = New System.Windows.Forms.Button
        Me.PB1 = New System.Windows.Forms.ProgressBar
        Me.grpRepertoireSortie.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.GrdProjet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.GrdDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpRepertoireSortie
        '
        resources.ApplyResources(Me.grpRepertoireSortie, "grpRepertoireSortie")
        Me.grpRepertoireSortie.Controls.Add(Me.lblDirName)
        Me.grpRepertoireSortie.Controls.Add(Me.btnSelectFile)
        Me.grpRepertoireSortie.Name = "grpRepertoireSortie"
        Me.grpRepertoireSortie.TabStop = False
        '
        'lblDirName
        '
        resources.ApplyResources(Me.lblDirName, "lblDirName")
        Me.lblDirName.BackColor = System.Drawing.Color.White
        Me.lblDirName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDirName.Name = "lblDirName"
        '
        'btnSelectFile
        '
        resources.ApplyResources(Me.btnSelectFile, "btnSelectFile")
        Me.btnSelectFile.Image = Global.Support.Resources2.Folder_Open_icon_32
        Me.btnSelectFile.Name = "btnSelectFile"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.ButFindUSBStick)
        Me.TabPage1.Controls.Add(Me.GrdProjet)
        Me.TabPage1.Controls.Add(Me.ButAddToProjet)
        Me.TabPage1.Controls.Add(Me.ButSearch)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        '
        'ButFindUSBStick
        '
        resources.ApplyResources(Me.ButFindUSBStick, "ButFindUSBStick")
        Me.ButFindUSBStick.Image = Global.Support.Resources2.Cle_USB_2
        Me.ButFindUSBStick.Name = "ButFindUSBStick"
        '
        'GrdProjet
        '
        Me.GrdProjet.AllowEditing = False
        Me.GrdProjet.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.GrdProjet, "GrdProjet")
        Me.GrdProjet.Name = "GrdProjet"
        Me.GrdProjet.Rows.Count = 1
        Me.GrdProjet.Rows.DefaultSize = 30
        Me.GrdProjet.StyleInfo = resources.GetString("GrdProjet.StyleInfo")
        '
        'ButAddToProjet
        '
        resources.ApplyResources(Me.ButAddToProjet, "ButAddToProjet")
        Me.ButAddToProjet.Image = Global.Support.Resources2.Archive
        Me.ButAddToProjet.Name = "ButAddToProjet"
        Me.ButAddToProjet.UseVisualStyleBackColor = True
        '
        'ButSearch
        '
        resources.ApplyResources(Me.ButSearch, "ButSearch")
        Me.ButSearch.Image = Global.Support.Resources2.Circulation
        Me.ButSearch.Name = "ButSearch"
        Me.ButSearch.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.ButDel)
        Me.TabPage2.Controls.Add(Me.GrdDelete)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        '
        'ButDel
        '
        resources.ApplyResources(Me.ButDel, "ButDel")
        Me.ButDel.Image = Global.Support.Resources2.Remove_img
        Me.ButDel.Name = "ButDel"
        Me.ButDel.UseVisualStyleBackColor = True
        '
        'GrdDelete
        '
        Me.GrdDelete.AllowEditing = False
        Me.GrdDelete.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.GrdDelete, "GrdDelete")
        Me.GrdDelete.Name = "GrdDelete"
        Me.GrdDelete.Rows.Count = 1
        Me.GrdDelete.Rows.DefaultSize = 30
        Me.GrdDelete.StyleInfo = resources.GetString("GrdDelete.StyleInfo")
        '
        'ButSelect
        '
        resources.ApplyResources(Me.ButSelect, "ButSelect")
        Me.ButSelect.Image = Global.Support.Resources2._exit
        Me.ButSelect.Name = "ButSelect"
        Me.ButSelect.UseVisualStyleBackColor = True
        '
        'PB1
        '
        resources.ApplyResources(Me.PB1, "PB1")
        Me.PB1.Name = "PB1"
        '
        'FrmAddJPG
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PB1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ButSelect)
        Me.Controls.Add(Me.grpRepertoireSortie)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAddJPG"
        Me.grpRepertoireSortie.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.GrdProjet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.GrdDelete, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButSelect As System.Windows.Forms.Button
    Friend WithEvents ButAddToProjet As System.Windows.Forms.Button
    Friend WithEvents ButSearch As System.Windows.Forms.Button
    Friend WithEvents grpRepertoireSortie As System.Windows.Forms.GroupBox
    Friend WithEvents ButFindUSBStick As System.Windows.Forms.Button
    Friend WithEvents lblDirName As System.Windows.Forms.Label
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ButDel As System.Windows.Forms.Button
    Friend WithEvents PB1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GrdProjet As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents GrdDelete As C1.Win.C1FlexGrid.C1FlexGrid
End Class
End Namespace
