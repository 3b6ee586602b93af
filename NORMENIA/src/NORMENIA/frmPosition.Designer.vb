Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPosition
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPosition))
        Me.LabPosiX = New System.Windows.Forms.Label
        Me.ButQuit = New System.Windows.Forms.Button
        Me.LabPosiY = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LabPosiX
        '
        resources.ApplyResources(Me.LabPosiX, "LabPosiX")
        Me.LabPosiX.Name = "LabPosiX"
        '
        'ButQuit
        '
        resources.ApplyResources(Me.ButQuit, "ButQuit")
        Me.ButQuit.Image = Global.Support.Resources2.Accect
        Me.ButQuit.Name = "ButQuit"
        Me.ButQuit.UseVisualStyleBackColor = True
        '
        'LabPosiY
        '
        resources.ApplyResources(Me.LabPosiY, "LabPosiY")
        Me.LabPosiY.Name = "LabPosiY"
        '
        'FrmPosition
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabPosiY)
        Me.Controls.Add(Me.ButQuit)
        Me.Controls.Add(Me.LabPosiX)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmPosition"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabPosiX As System.Windows.Forms.Label
    Friend WithEvents ButQuit As System.Windows.Forms.Button
    Friend WithEvents LabPosiY As System.Windows.Forms.Label
End Class
End Namespace
