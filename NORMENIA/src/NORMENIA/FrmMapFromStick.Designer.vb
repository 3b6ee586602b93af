Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMapFromStick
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMapFromStick))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ButAnnuler = New System.Windows.Forms.Button()
        Me.ButAddToProjet = New System.Windows.Forms.Button()
        Me.GrdProjet = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ButSearch = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GrdProjet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.ButAnnuler)
        Me.GroupBox1.Controls.Add(Me.ButAddToProjet)
        Me.GroupBox1.Controls.Add(Me.GrdProjet)
        Me.GroupBox1.Controls.Add(Me.ButSearch)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'ButAnnuler
        '
        resources.ApplyResources(Me.ButAnnuler, "ButAnnuler")
        Me.ButAnnuler.Image = Global.Support.Resources2.Delete_icon_32x
        Me.ButAnnuler.Name = "ButAnnuler"
        Me.ButAnnuler.UseVisualStyleBackColor = True
        '
        'ButAddToProjet
        '
        resources.ApplyResources(Me.ButAddToProjet, "ButAddToProjet")
        Me.ButAddToProjet.Image = Global.Support.Resources2.Archive
        Me.ButAddToProjet.Name = "ButAddToProjet"
        Me.ButAddToProjet.UseVisualStyleBackColor = True
        '
        'GrdProjet
        '
        resources.ApplyResources(Me.GrdProjet, "GrdProjet")
        Me.GrdProjet.AllowEditing = False
        Me.GrdProjet.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GrdProjet.Name = "GrdProjet"
        Me.GrdProjet.Rows.Count = 1
        Me.GrdProjet.Rows.DefaultSize = 31
        Me.GrdProjet.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.GrdProjet.StyleInfo = resources.GetString("GrdProjet.StyleInfo")
        '
        'ButSearch
        '
        resources.ApplyResources(Me.ButSearch, "ButSearch")
        Me.ButSearch.Image = Global.Support.Resources2.Cle_USB_2
        Me.ButSearch.Name = "ButSearch"
        Me.ButSearch.UseVisualStyleBackColor = True
        '
        'FrmMapFromStick
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMapFromStick"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.GrdProjet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ButAddToProjet As System.Windows.Forms.Button
    Friend WithEvents ButSearch As System.Windows.Forms.Button
    Friend WithEvents ButAnnuler As System.Windows.Forms.Button
    Friend WithEvents GrdProjet As C1.Win.C1FlexGrid.C1FlexGrid
End Class
End Namespace
