Namespace Support
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Windows Form Designer requires the following procedure
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseDialog))
    Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
    Me.btnAnnuler = New System.Windows.Forms.Button
    Me.btnEnregistrer = New System.Windows.Forms.Button
    Me.Label7 = New System.Windows.Forms.Label
    Me.lblTelephone = New System.Windows.Forms.Label
    Me.lblVALVOBEX = New System.Windows.Forms.Label
    Me.lblObtenirNumLicense = New System.Windows.Forms.Label
    Me.lblMessageEnregistrer = New System.Windows.Forms.Label
    Me.lblNomProduit = New System.Windows.Forms.Label
    Me.lblVotreNumeroLicense = New System.Windows.Forms.Label
    Me.lblVotreNumeroProduit = New System.Windows.Forms.Label
    Me.LinkCourriel = New System.Windows.Forms.LinkLabel
    Me.LinkWebSite = New System.Windows.Forms.LinkLabel
    Me.txtNumLicense = New System.Windows.Forms.TextBox
    Me.lblNumProduit = New System.Windows.Forms.TextBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.Label2 = New System.Windows.Forms.Label
    Me.ButKBoard = New System.Windows.Forms.Button
    Me.SuspendLayout()
    '
    'btnAnnuler
    '
    Me.btnAnnuler.BackColor = System.Drawing.SystemColors.Control
    Me.btnAnnuler.Cursor = System.Windows.Forms.Cursors.Default
    Me.btnAnnuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
    resources.ApplyResources(Me.btnAnnuler, "btnAnnuler")
    Me.btnAnnuler.ForeColor = System.Drawing.SystemColors.ControlText
    Me.btnAnnuler.Name = "btnAnnuler"
    Me.btnAnnuler.UseVisualStyleBackColor = False
    '
    'btnEnregistrer
    '
    Me.btnEnregistrer.BackColor = System.Drawing.SystemColors.Control
    Me.btnEnregistrer.Cursor = System.Windows.Forms.Cursors.Default
    resources.ApplyResources(Me.btnEnregistrer, "btnEnregistrer")
    Me.btnEnregistrer.ForeColor = System.Drawing.SystemColors.ControlText
    Me.btnEnregistrer.Name = "btnEnregistrer"
    Me.btnEnregistrer.UseVisualStyleBackColor = False
    '
    'Label7
    '
    resources.ApplyResources(Me.Label7, "Label7")
    Me.Label7.BackColor = System.Drawing.SystemColors.Control
    Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label7.Name = "Label7"
    '
    'lblTelephone
    '
    resources.ApplyResources(Me.lblTelephone, "lblTelephone")
    Me.lblTelephone.BackColor = System.Drawing.SystemColors.Control
    Me.lblTelephone.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblTelephone.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblTelephone.Name = "lblTelephone"
    '
    'lblVALVOBEX
    '
    Me.lblVALVOBEX.BackColor = System.Drawing.SystemColors.Control
    Me.lblVALVOBEX.Cursor = System.Windows.Forms.Cursors.Default
    resources.ApplyResources(Me.lblVALVOBEX, "lblVALVOBEX")
    Me.lblVALVOBEX.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblVALVOBEX.Name = "lblVALVOBEX"
    '
    'lblObtenirNumLicense
    '
    Me.lblObtenirNumLicense.BackColor = System.Drawing.SystemColors.Control
    Me.lblObtenirNumLicense.Cursor = System.Windows.Forms.Cursors.Default
    resources.ApplyResources(Me.lblObtenirNumLicense, "lblObtenirNumLicense")
    Me.lblObtenirNumLicense.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblObtenirNumLicense.Name = "lblObtenirNumLicense"
    '
    'lblMessageEnregistrer
    '
    Me.lblMessageEnregistrer.BackColor = System.Drawing.SystemColors.Control
    Me.lblMessageEnregistrer.Cursor = System.Windows.Forms.Cursors.Default
    resources.ApplyResources(Me.lblMessageEnregistrer, "lblMessageEnregistrer")
    Me.lblMessageEnregistrer.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblMessageEnregistrer.Name = "lblMessageEnregistrer"
    '
    'lblNomProduit
    '
    Me.lblNomProduit.BackColor = System.Drawing.SystemColors.Control
    Me.lblNomProduit.Cursor = System.Windows.Forms.Cursors.Default
    resources.ApplyResources(Me.lblNomProduit, "lblNomProduit")
    Me.lblNomProduit.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblNomProduit.Name = "lblNomProduit"
    '
    'lblVotreNumeroLicense
    '
    resources.ApplyResources(Me.lblVotreNumeroLicense, "lblVotreNumeroLicense")
    Me.lblVotreNumeroLicense.BackColor = System.Drawing.SystemColors.Control
    Me.lblVotreNumeroLicense.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblVotreNumeroLicense.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblVotreNumeroLicense.Name = "lblVotreNumeroLicense"
    '
    'lblVotreNumeroProduit
    '
    Me.lblVotreNumeroProduit.BackColor = System.Drawing.SystemColors.Control
    Me.lblVotreNumeroProduit.Cursor = System.Windows.Forms.Cursors.Default
    resources.ApplyResources(Me.lblVotreNumeroProduit, "lblVotreNumeroProduit")
    Me.lblVotreNumeroProduit.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblVotreNumeroProduit.Name = "lblVotreNumeroProduit"
    '
    'LinkCourriel
    '
    resources.ApplyResources(Me.LinkCourriel, "LinkCourriel")
    Me.LinkCourriel.Name = "LinkCourriel"
    Me.LinkCourriel.TabStop = True
    '
    'LinkWebSite
    '
    resources.ApplyResources(Me.LinkWebSite, "LinkWebSite")
    Me.LinkWebSite.Name = "LinkWebSite"
    Me.LinkWebSite.TabStop = True
    '
    'txtNumLicense
    '
    resources.ApplyResources(Me.txtNumLicense, "txtNumLicense")
    Me.txtNumLicense.Name = "txtNumLicense"
    '
    'lblNumProduit
    '
    resources.ApplyResources(Me.lblNumProduit, "lblNumProduit")
    Me.lblNumProduit.Name = "lblNumProduit"
    Me.lblNumProduit.ReadOnly = True
    '
    'Label1
    '
    resources.ApplyResources(Me.Label1, "Label1")
    Me.Label1.BackColor = System.Drawing.SystemColors.Control
    Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label1.Name = "Label1"
    '
    'Label2
    '
    resources.ApplyResources(Me.Label2, "Label2")
    Me.Label2.BackColor = System.Drawing.SystemColors.Control
    Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label2.Name = "Label2"
    '
    'ButKBoard
    '
    resources.ApplyResources(Me.ButKBoard, "ButKBoard")
    Me.ButKBoard.Name = "ButKBoard"
    Me.ButKBoard.UseVisualStyleBackColor = True
    '
    'Form_Register
    '
    Me.AcceptButton = Me.btnEnregistrer
    resources.ApplyResources(Me, "$this")
    Me.CancelButton = Me.btnAnnuler
    Me.Controls.Add(Me.ButKBoard)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.lblNumProduit)
    Me.Controls.Add(Me.txtNumLicense)
    Me.Controls.Add(Me.LinkCourriel)
    Me.Controls.Add(Me.LinkWebSite)
    Me.Controls.Add(Me.btnAnnuler)
    Me.Controls.Add(Me.btnEnregistrer)
    Me.Controls.Add(Me.Label7)
    Me.Controls.Add(Me.lblTelephone)
    Me.Controls.Add(Me.lblVALVOBEX)
    Me.Controls.Add(Me.lblObtenirNumLicense)
    Me.Controls.Add(Me.lblMessageEnregistrer)
    Me.Controls.Add(Me.lblNomProduit)
    Me.Controls.Add(Me.lblVotreNumeroLicense)
    Me.Controls.Add(Me.lblVotreNumeroProduit)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "Form_Register"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
    Public HelpToolTip As System.Windows.Forms.ToolTip
    Public WithEvents btnAnnuler As System.Windows.Forms.Button
    Public WithEvents btnEnregistrer As System.Windows.Forms.Button
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents lblTelephone As System.Windows.Forms.Label
    Public WithEvents lblVALVOBEX As System.Windows.Forms.Label
    Public WithEvents lblObtenirNumLicense As System.Windows.Forms.Label
    Public WithEvents lblMessageEnregistrer As System.Windows.Forms.Label
    Public WithEvents lblNomProduit As System.Windows.Forms.Label
    Public WithEvents lblVotreNumeroLicense As System.Windows.Forms.Label
    Public WithEvents lblVotreNumeroProduit As System.Windows.Forms.Label
    Friend WithEvents LinkCourriel As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkWebSite As System.Windows.Forms.LinkLabel
    Friend WithEvents txtNumLicense As System.Windows.Forms.TextBox
    Friend WithEvents lblNumProduit As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButKBoard As System.Windows.Forms.Button
End Class
End Namespace
