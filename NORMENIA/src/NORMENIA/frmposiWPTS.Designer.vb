Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmposiWPTS
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmposiWPTS))
        Me.ButPosiGPS = New System.Windows.Forms.Button
        Me.ButDeterm = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ButCancel = New System.Windows.Forms.Button
        Me.ChkBigWpt = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'ButPosiGPS
        '
        resources.ApplyResources(Me.ButPosiGPS, "ButPosiGPS")
        Me.ButPosiGPS.Image = Global.Support.Resources2.satellite
        Me.ButPosiGPS.Name = "ButPosiGPS"
        Me.ButPosiGPS.UseVisualStyleBackColor = True
        '
        'ButDeterm
        '
        resources.ApplyResources(Me.ButDeterm, "ButDeterm")
        Me.ButDeterm.Image = Global.Support.Resources2.Garmin
        Me.ButDeterm.Name = "ButDeterm"
        Me.ButDeterm.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ButCancel
        '
        resources.ApplyResources(Me.ButCancel, "ButCancel")
        Me.ButCancel.Image = Global.Support.Resources2.OK
        Me.ButCancel.Name = "ButCancel"
        Me.ButCancel.UseVisualStyleBackColor = True
        '
        'ChkBigWpt
        '
        resources.ApplyResources(Me.ChkBigWpt, "ChkBigWpt")
        Me.ChkBigWpt.Name = "ChkBigWpt"
        Me.ChkBigWpt.UseVisualStyleBackColor = True
        '
        'FrmposiWPTS
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ChkBigWpt)
        Me.Controls.Add(Me.ButCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButDeterm)
        Me.Controls.Add(Me.ButPosiGPS)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmposiWPTS"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButPosiGPS As System.Windows.Forms.Button
    Friend WithEvents ButDeterm As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButCancel As System.Windows.Forms.Button
    Friend WithEvents ChkBigWpt As System.Windows.Forms.CheckBox
End Class
End Namespace
