Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPanierConfig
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPanierConfig))
        Me.btnAnnuler = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnShowKeyboard = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtBlockNumber = New System.Windows.Forms.TextBox()
        Me.txtSector = New System.Windows.Forms.TextBox()
        Me.txtContractor = New System.Windows.Forms.TextBox()
        Me.cboOperator = New System.Windows.Forms.ComboBox()
        Me.BtnAddOperator = New System.Windows.Forms.Button()
        Me.numBasketVolume = New System.Windows.Forms.NumericUpDown()
        CType(Me.numBasketVolume, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnAnnuler
        '
        resources.ApplyResources(Me.btnAnnuler, "btnAnnuler")
        Me.btnAnnuler.Image = Global.Support.Resources2.Delete_icon_32x
        Me.btnAnnuler.Name = "btnAnnuler"
        Me.btnAnnuler.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Image = Global.Support.Resources2.SaveConf
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnShowKeyboard
        '
        resources.ApplyResources(Me.btnShowKeyboard, "btnShowKeyboard")
        Me.btnShowKeyboard.Name = "btnShowKeyboard"
        Me.ToolTip1.SetToolTip(Me.btnShowKeyboard, resources.GetString("btnShowKeyboard.ToolTip"))
        Me.btnShowKeyboard.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'txtBlockNumber
        '
        resources.ApplyResources(Me.txtBlockNumber, "txtBlockNumber")
        Me.txtBlockNumber.Name = "txtBlockNumber"
        '
        'txtSector
        '
        resources.ApplyResources(Me.txtSector, "txtSector")
        Me.txtSector.Name = "txtSector"
        '
        'txtContractor
        '
        resources.ApplyResources(Me.txtContractor, "txtContractor")
        Me.txtContractor.Name = "txtContractor"
        '
        'cboOperator
        '
        Me.cboOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboOperator, "cboOperator")
        Me.cboOperator.FormattingEnabled = True
        Me.cboOperator.Name = "cboOperator"
        '
        'BtnAddOperator
        '
        resources.ApplyResources(Me.BtnAddOperator, "BtnAddOperator")
        Me.BtnAddOperator.Name = "BtnAddOperator"
        Me.BtnAddOperator.UseVisualStyleBackColor = True
        '
        'numBasketVolume
        '
        resources.ApplyResources(Me.numBasketVolume, "numBasketVolume")
        Me.numBasketVolume.InterceptArrowKeys = False
        Me.numBasketVolume.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.numBasketVolume.Name = "numBasketVolume"
        '
        'FrmPanierConfig
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.numBasketVolume)
        Me.Controls.Add(Me.btnShowKeyboard)
        Me.Controls.Add(Me.BtnAddOperator)
        Me.Controls.Add(Me.cboOperator)
        Me.Controls.Add(Me.txtContractor)
        Me.Controls.Add(Me.txtSector)
        Me.Controls.Add(Me.txtBlockNumber)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnAnnuler)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPanierConfig"
        CType(Me.numBasketVolume, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnAnnuler As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtBlockNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtSector As System.Windows.Forms.TextBox
    Friend WithEvents txtContractor As System.Windows.Forms.TextBox
    Friend WithEvents cboOperator As System.Windows.Forms.ComboBox
    Friend WithEvents BtnAddOperator As System.Windows.Forms.Button
    Friend WithEvents btnShowKeyboard As System.Windows.Forms.Button
    Friend WithEvents numBasketVolume As System.Windows.Forms.NumericUpDown
End Class
End Namespace
