Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmConfig_Panier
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmConfig_Panier))
        Me.grpRepertoireSortie = New System.Windows.Forms.GroupBox()
        Me.CboFileConf = New System.Windows.Forms.ComboBox()
        Me.ButFindUSBStick = New System.Windows.Forms.Button()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressIndicator = New System.Windows.Forms.ProgressBar()
        Me.ImportRadio = New System.Windows.Forms.RadioButton()
        Me.RadExp = New System.Windows.Forms.RadioButton()
        Me.ButQuit = New System.Windows.Forms.Button()
        Me.ButExec = New System.Windows.Forms.Button()
        Me.grpRepertoireSortie.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpRepertoireSortie
        '
        resources.ApplyResources(Me.grpRepertoireSortie, "grpRepertoireSortie")
        Me.grpRepertoireSortie.Controls.Add(Me.CboFileConf)
        Me.grpRepertoireSortie.Controls.Add(Me.ButFindUSBStick)
        Me.grpRepertoireSortie.Controls.Add(Me.btnSelectFile)
        Me.grpRepertoireSortie.Name = "grpRepertoireSortie"
        Me.grpRepertoireSortie.TabStop = False
        '
        'CboFileConf
        '
        Me.CboFileConf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.CboFileConf, "CboFileConf")
        Me.CboFileConf.FormattingEnabled = True
        Me.CboFileConf.Name = "CboFileConf"
        '
        'ButFindUSBStick
        '
        resources.ApplyResources(Me.ButFindUSBStick, "ButFindUSBStick")
        Me.ButFindUSBStick.Image = Global.Support.Resources2.Cle_USB_2
        Me.ButFindUSBStick.Name = "ButFindUSBStick"
        '
        'btnSelectFile
        '
        resources.ApplyResources(Me.btnSelectFile, "btnSelectFile")
        Me.btnSelectFile.Image = Global.Support.Resources2.Folder_Open_icon_32
        Me.btnSelectFile.Name = "btnSelectFile"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ProgressIndicator
        '
        resources.ApplyResources(Me.ProgressIndicator, "PB1")
        Me.ProgressIndicator.Name = "PB1"
        '
        'ImportRadio
        '
        resources.ApplyResources(Me.ImportRadio, "RadImp")
        Me.ImportRadio.Checked = True
        Me.ImportRadio.Name = "RadImp"
        Me.ImportRadio.TabStop = True
        Me.ImportRadio.UseVisualStyleBackColor = True
        '
        'RadExp
        '
        resources.ApplyResources(Me.RadExp, "RadExp")
        Me.RadExp.Name = "RadExp"
        Me.RadExp.UseVisualStyleBackColor = True
        '
        'ButQuit
        '
        resources.ApplyResources(Me.ButQuit, "ButQuit")
        Me.ButQuit.Image = Global.Support.Resources2.Delete_icon_32x
        Me.ButQuit.Name = "ButQuit"
        Me.ButQuit.UseVisualStyleBackColor = True
        '
        'ButExec
        '
        resources.ApplyResources(Me.ButExec, "ButExec")
        Me.ButExec.Image = Global.Support.Resources2.Accect
        Me.ButExec.Name = "ButExec"
        Me.ButExec.UseVisualStyleBackColor = True
        '
        'FrmConfig_Panier
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButQuit)
        Me.Controls.Add(Me.ButExec)
        Me.Controls.Add(Me.RadExp)
        Me.Controls.Add(Me.ImportRadio)
        Me.Controls.Add(Me.ProgressIndicator)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.grpRepertoireSortie)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmConfig_Panier"
        Me.grpRepertoireSortie.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpRepertoireSortie As System.Windows.Forms.GroupBox
    Friend WithEvents ButFindUSBStick As System.Windows.Forms.Button
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgressIndicator As System.Windows.Forms.ProgressBar
    Friend WithEvents ImportRadio As System.Windows.Forms.RadioButton
    Friend WithEvents RadExp As System.Windows.Forms.RadioButton
    Friend WithEvents ButQuit As System.Windows.Forms.Button
    Friend WithEvents ButExec As System.Windows.Forms.Button
    Friend WithEvents CboFileConf As System.Windows.Forms.ComboBox
End Class
End Namespace
