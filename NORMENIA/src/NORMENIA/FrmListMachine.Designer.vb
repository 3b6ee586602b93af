Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmListMachine
    Inherits System.Windows.Forms.Form

    'Form переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmListMachine))
        Me.ListMachine = New System.Windows.Forms.CheckedListBox()
        Me.ButImport = New System.Windows.Forms.Button()
        Me.ButExport = New System.Windows.Forms.Button()
        Me.ButDelMAchine = New System.Windows.Forms.Button()
        Me.ButAddMach = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'ListMachine
        '
        resources.ApplyResources(Me.ListMachine, "ListMachine")
        Me.ListMachine.CheckOnClick = True
        Me.ListMachine.FormattingEnabled = True
        Me.ListMachine.Name = "ListMachine"
        Me.ToolTip1.SetToolTip(Me.ListMachine, resources.GetString("ListMachine.ToolTip"))
        '
        'ButImport
        '
        resources.ApplyResources(Me.ButImport, "ButImport")
        Me.ButImport.Image = Global.Support.Resources2.Export
        Me.ButImport.Name = "ButImport"
        Me.ToolTip1.SetToolTip(Me.ButImport, resources.GetString("ButImport.ToolTip"))
        Me.ButImport.UseVisualStyleBackColor = True
        '
        'ButExport
        '
        resources.ApplyResources(Me.ButExport, "ButExport")
        Me.ButExport.Image = Global.Support.Resources2.Import
        Me.ButExport.Name = "ButExport"
        Me.ToolTip1.SetToolTip(Me.ButExport, resources.GetString("ButExport.ToolTip"))
        Me.ButExport.UseVisualStyleBackColor = True
        '
        'ButDelMAchine
        '
        resources.ApplyResources(Me.ButDelMAchine, "ButDelMAchine")
        Me.ButDelMAchine.Image = Global.Support.Resources2.Remove
        Me.ButDelMAchine.Name = "ButDelMAchine"
        Me.ToolTip1.SetToolTip(Me.ButDelMAchine, resources.GetString("ButDelMAchine.ToolTip"))
        Me.ButDelMAchine.UseVisualStyleBackColor = True
        '
        'ButAddMach
        '
        resources.ApplyResources(Me.ButAddMach, "ButAddMach")
        Me.ButAddMach.Image = Global.Support.Resources2.add_more_green_icone_7113_32
        Me.ButAddMach.Name = "ButAddMach"
        Me.ToolTip1.SetToolTip(Me.ButAddMach, resources.GetString("ButAddMach.ToolTip"))
        Me.ButAddMach.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Image = Global.Support.Resources2.SaveConf
        Me.btnSave.Name = "btnSave"
        Me.ToolTip1.SetToolTip(Me.btnSave, resources.GetString("btnSave.ToolTip"))
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnQuit
        '
        resources.ApplyResources(Me.btnQuit, "btnQuit")
        Me.btnQuit.Image = Global.Support.Resources2._exit
        Me.btnQuit.Name = "btnQuit"
        Me.ToolTip1.SetToolTip(Me.btnQuit, resources.GetString("btnQuit.ToolTip"))
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'FrmListMachine
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButImport)
        Me.Controls.Add(Me.ButExport)
        Me.Controls.Add(Me.ButDelMAchine)
        Me.Controls.Add(Me.ButAddMach)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.ListMachine)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmListMachine"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListMachine As System.Windows.Forms.CheckedListBox
    Friend WithEvents ButDelMAchine As System.Windows.Forms.Button
    Friend WithEvents ButAddMach As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents ButImport As System.Windows.Forms.Button
    Friend WithEvents ButExport As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
End Namespace
