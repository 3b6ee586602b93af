Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmIdentify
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
        Me.lstResults = New System.Windows.Forms.ListBox()
        Me.lvAttributes = New System.Windows.Forms.ListView()
        Me.colChamp = New System.Windows.Forms.ColumnHeader()
        Me.colValeur = New System.Windows.Forms.ColumnHeader()
        Me.btnFermer = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lstResults
        '
        Me.lstResults.FormattingEnabled = True
        Me.lstResults.IntegralHeight = False
        Me.lstResults.Location = New System.Drawing.Point(12, 12)
        Me.lstResults.Name = "lstResults"
        Me.lstResults.Size = New System.Drawing.Size(220, 300)
        Me.lstResults.TabIndex = 0
        '
        'lvAttributes
        '
        Me.lvAttributes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colChamp, Me.colValeur})
        Me.lvAttributes.FullRowSelect = True
        Me.lvAttributes.GridLines = True
        Me.lvAttributes.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvAttributes.HideSelection = False
        Me.lvAttributes.Location = New System.Drawing.Point(244, 12)
        Me.lvAttributes.MultiSelect = False
        Me.lvAttributes.Name = "lvAttributes"
        Me.lvAttributes.Size = New System.Drawing.Size(420, 300)
        Me.lvAttributes.TabIndex = 1
        Me.lvAttributes.UseCompatibleStateImageBehavior = False
        Me.lvAttributes.View = System.Windows.Forms.View.Details
        '
        'colChamp
        '
        Me.colChamp.Text = "Champ"
        Me.colChamp.Width = 160
        '
        'colValeur
        '
        Me.colValeur.Text = "Valeur"
        Me.colValeur.Width = 236
        '
        'btnFermer
        '
        Me.btnFermer.Location = New System.Drawing.Point(447, 324)
        Me.btnFermer.Name = "btnFermer"
        Me.btnFermer.Size = New System.Drawing.Size(217, 60)
        Me.btnFermer.TabIndex = 2
        Me.btnFermer.Text = "Fermer"
        Me.btnFermer.UseVisualStyleBackColor = True
        '
        'FrmIdentify
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.btnFermer
        Me.ClientSize = New System.Drawing.Size(676, 396)
        Me.Controls.Add(Me.btnFermer)
        Me.Controls.Add(Me.lvAttributes)
        Me.Controls.Add(Me.lstResults)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmIdentify"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Identification"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstResults As System.Windows.Forms.ListBox
    Friend WithEvents lvAttributes As System.Windows.Forms.ListView
    Friend WithEvents colChamp As System.Windows.Forms.ColumnHeader
    Friend WithEvents colValeur As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnFermer As System.Windows.Forms.Button
End Class
End Namespace
