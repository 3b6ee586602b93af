Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPasssWord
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPasssWord))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtPassWord = New System.Windows.Forms.TextBox()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.ButQuit = New System.Windows.Forms.Button()
        Me.btnShowKeyboard = New System.Windows.Forms.Button()
        Me.TxtComfirm = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ChkSeePassw = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TxtPassWord
        '
        resources.ApplyResources(Me.TxtPassWord, "TxtPassWord")
        Me.TxtPassWord.Name = "TxtPassWord"
        '
        'OkButton
        '
        resources.ApplyResources(Me.OkButton, "ButOk")
        Me.OkButton.Image = Global.Support.Resources2.OK
        Me.OkButton.Name = "ButOk"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'ButQuit
        '
        resources.ApplyResources(Me.ButQuit, "ButQuit")
        Me.ButQuit.Image = Global.Support.Resources2.Delete_icon_32x
        Me.ButQuit.Name = "ButQuit"
        Me.ButQuit.UseVisualStyleBackColor = True
        '
        'btnShowKeyboard
        '
        resources.ApplyResources(Me.btnShowKeyboard, "btnShowKeyboard")
        Me.btnShowKeyboard.Name = "btnShowKeyboard"
        Me.btnShowKeyboard.UseVisualStyleBackColor = True
        '
        'TxtComfirm
        '
        resources.ApplyResources(Me.TxtComfirm, "TxtComfirm")
        Me.TxtComfirm.Name = "TxtComfirm"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'ChkSeePassw
        '
        resources.ApplyResources(Me.ChkSeePassw, "ChkSeePassw")
        Me.ChkSeePassw.Name = "ChkSeePassw"
        Me.ChkSeePassw.UseVisualStyleBackColor = True
        '
        'Frm_PassWord
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ChkSeePassw)
        Me.Controls.Add(Me.TxtComfirm)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnShowKeyboard)
        Me.Controls.Add(Me.ButQuit)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.TxtPassWord)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Frm_PassWord"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtPassWord As System.Windows.Forms.TextBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ButQuit As System.Windows.Forms.Button
    Friend WithEvents btnShowKeyboard As System.Windows.Forms.Button
    Friend WithEvents TxtComfirm As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ChkSeePassw As System.Windows.Forms.CheckBox
End Class
End Namespace
