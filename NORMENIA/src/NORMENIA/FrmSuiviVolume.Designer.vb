Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSuiviVolume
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSuiviVolume))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtVolumeEstim = New System.Windows.Forms.TextBox()
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.btnShowKeyboard = New System.Windows.Forms.Button()
        Me.btnEnregistrer = New System.Windows.Forms.Button()
        Me.ButAddVol = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabVolumeTotal = New System.Windows.Forms.Label()
        Me.ButExport = New System.Windows.Forms.Button()
        Me.LabDiff = New System.Windows.Forms.Label()
        Me.GrdSuivieVol = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Txtno_Bloc = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.GrdSuivieVol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TxtVolumeEstim
        '
        resources.ApplyResources(Me.TxtVolumeEstim, "TxtVolumeEstim")
        Me.TxtVolumeEstim.Name = "TxtVolumeEstim"
        '
        'btnAnnuler
        '
        resources.ApplyResources(Me.btnAnnuler, "btnAnnuler")
        Me.btnAnnuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnuler.Image = Global.Support.Resources2.Delete_icon_32x
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'btnShowKeyboard
        '
        resources.ApplyResources(Me.btnShowKeyboard, "btnShowKeyboard")
        Me.btnShowKeyboard.Name = "btnShowKeyboard"
        Me.btnShowKeyboard.UseVisualStyleBackColor = True
        '
        'btnEnregistrer
        '
        resources.ApplyResources(Me.btnEnregistrer, "btnEnregistrer")
        Me.btnEnregistrer.Image = Global.Support.Resources2.save48
        Me.btnEnregistrer.Name = "btnEnregistrer"
        Me.btnEnregistrer.UseVisualStyleBackColor = True
        '
        'ButAddVol
        '
        resources.ApplyResources(Me.ButAddVol, "ButAddVol")
        Me.ButAddVol.Image = Global.Support.Resources2.add_more_green_icone_7113_32
        Me.ButAddVol.Name = "ButAddVol"
        Me.ButAddVol.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'LabVolumeTotal
        '
        resources.ApplyResources(Me.LabVolumeTotal, "LabVol")
        Me.LabVolumeTotal.Name = "LabVol"
        '
        'ButExport
        '
        resources.ApplyResources(Me.ButExport, "ButExport")
        Me.ButExport.Image = Global.Support.Resources2.excel
        Me.ButExport.Name = "ButExport"
        Me.ButExport.UseVisualStyleBackColor = True
        '
        'LabDiff
        '
        resources.ApplyResources(Me.LabDiff, "LabDiff")
        Me.LabDiff.Name = "LabDiff"
        '
        'GrdSuivieVol
        '
        resources.ApplyResources(Me.GrdSuivieVol, "GrdSuivieVol")
        Me.GrdSuivieVol.Name = "GrdSuivieVol"
        Me.GrdSuivieVol.Rows.Count = 1
        Me.GrdSuivieVol.Rows.DefaultSize = 43
        Me.GrdSuivieVol.StyleInfo = resources.GetString("GrdSuivieVol.StyleInfo")
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Txtno_Bloc
        '
        resources.ApplyResources(Me.Txtno_Bloc, "Txtno_Bloc")
        Me.Txtno_Bloc.Name = "Txtno_Bloc"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'FrmSuiviVolume
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Txtno_Bloc)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LabDiff)
        Me.Controls.Add(Me.ButExport)
        Me.Controls.Add(Me.LabVolumeTotal)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ButAddVol)
        Me.Controls.Add(Me.GrdSuivieVol)
        Me.Controls.Add(Me.btnAnnuler)
        Me.Controls.Add(Me.btnShowKeyboard)
        Me.Controls.Add(Me.btnEnregistrer)
        Me.Controls.Add(Me.TxtVolumeEstim)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSuiviVolume"
        CType(Me.GrdSuivieVol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtVolumeEstim As System.Windows.Forms.TextBox
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents btnShowKeyboard As System.Windows.Forms.Button
    Friend WithEvents btnEnregistrer As System.Windows.Forms.Button
    Friend WithEvents ButAddVol As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabVolumeTotal As System.Windows.Forms.Label
    Friend WithEvents ButExport As System.Windows.Forms.Button
    Friend WithEvents LabDiff As System.Windows.Forms.Label
    Friend WithEvents GrdSuivieVol As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Txtno_Bloc As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
End Namespace
