<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuitterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.btnSelectFolder = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblStatut = New System.Windows.Forms.Label()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.lblReading = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.timerUpdateStatus = New System.Windows.Forms.Timer(Me.components)
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.btnInstaller = New System.Windows.Forms.Button()
        Me.btnUninstall = New System.Windows.Forms.Button()
        Me.timerUpdateReading = New System.Windows.Forms.Timer(Me.components)
        Me.btnShowData = New System.Windows.Forms.Button()
        Me.txtMachineName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Accéléromètre"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConfigurationToolStripMenuItem, Me.QuitterToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(149, 48)
        '
        'ConfigurationToolStripMenuItem
        '
        Me.ConfigurationToolStripMenuItem.Name = "ConfigurationToolStripMenuItem"
        Me.ConfigurationToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.ConfigurationToolStripMenuItem.Text = "Configuration"
        '
        'QuitterToolStripMenuItem
        '
        Me.QuitterToolStripMenuItem.Name = "QuitterToolStripMenuItem"
        Me.QuitterToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.QuitterToolStripMenuItem.Text = "Quitter"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 23)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(131, 30)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Emplacement :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDatabase
        '
        Me.txtDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDatabase.Location = New System.Drawing.Point(153, 22)
        Me.txtDatabase.Margin = New System.Windows.Forms.Padding(5, 6, 5, 6)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(446, 29)
        Me.txtDatabase.TabIndex = 2
        '
        'btnSelectFolder
        '
        Me.btnSelectFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectFolder.Image = CType(resources.GetObject("btnSelectFolder.Image"), System.Drawing.Image)
        Me.btnSelectFolder.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSelectFolder.Location = New System.Drawing.Point(615, 12)
        Me.btnSelectFolder.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSelectFolder.Name = "btnSelectFolder"
        Me.btnSelectFolder.Size = New System.Drawing.Size(55, 50)
        Me.btnSelectFolder.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 63)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(131, 30)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Interval :"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(153, 61)
        Me.NumericUpDown1.Margin = New System.Windows.Forms.Padding(2)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(111, 29)
        Me.NumericUpDown1.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 238)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(99, 30)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Service :"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStatut
        '
        Me.lblStatut.Location = New System.Drawing.Point(191, 244)
        Me.lblStatut.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblStatut.Name = "lblStatut"
        Me.lblStatut.Size = New System.Drawing.Size(509, 24)
        Me.lblStatut.TabIndex = 9
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(388, 277)
        Me.btnStart.Margin = New System.Windows.Forms.Padding(2)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(134, 38)
        Me.btnStart.TabIndex = 10
        Me.btnStart.Text = "Démarrer"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(539, 276)
        Me.btnStop.Margin = New System.Windows.Forms.Padding(2)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(131, 38)
        Me.btnStop.TabIndex = 11
        Me.btnStop.Text = "Arrêter"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'lblReading
        '
        Me.lblReading.Location = New System.Drawing.Point(305, 134)
        Me.lblReading.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lblReading.Name = "lblReading"
        Me.lblReading.Size = New System.Drawing.Size(354, 91)
        Me.lblReading.TabIndex = 12
        '
        'btnSave
        '
        Me.btnSave.AutoSize = True
        Me.btnSave.Location = New System.Drawing.Point(44, 136)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(240, 38)
        Me.btnSave.TabIndex = 13
        Me.btnSave.Text = "Enregistrer les paramètres"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'timerUpdateStatus
        '
        Me.timerUpdateStatus.Enabled = True
        Me.timerUpdateStatus.Interval = 200
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 24
        Me.ListBox1.Location = New System.Drawing.Point(12, 320)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(658, 100)
        Me.ListBox1.TabIndex = 14
        '
        'btnInstaller
        '
        Me.btnInstaller.Enabled = False
        Me.btnInstaller.Location = New System.Drawing.Point(44, 277)
        Me.btnInstaller.Margin = New System.Windows.Forms.Padding(2)
        Me.btnInstaller.Name = "btnInstaller"
        Me.btnInstaller.Size = New System.Drawing.Size(131, 38)
        Me.btnInstaller.TabIndex = 15
        Me.btnInstaller.Text = "Installer"
        Me.btnInstaller.UseVisualStyleBackColor = True
        '
        'btnUninstall
        '
        Me.btnUninstall.Enabled = False
        Me.btnUninstall.Location = New System.Drawing.Point(195, 276)
        Me.btnUninstall.Margin = New System.Windows.Forms.Padding(2)
        Me.btnUninstall.Name = "btnUninstall"
        Me.btnUninstall.Size = New System.Drawing.Size(171, 38)
        Me.btnUninstall.TabIndex = 16
        Me.btnUninstall.Text = "Désinstaller"
        Me.btnUninstall.UseVisualStyleBackColor = True
        '
        'timerUpdateReading
        '
        Me.timerUpdateReading.Enabled = True
        Me.timerUpdateReading.Interval = 1000
        '
        'btnShowData
        '
        Me.btnShowData.AutoSize = True
        Me.btnShowData.Location = New System.Drawing.Point(45, 187)
        Me.btnShowData.Margin = New System.Windows.Forms.Padding(2)
        Me.btnShowData.Name = "btnShowData"
        Me.btnShowData.Size = New System.Drawing.Size(239, 38)
        Me.btnShowData.TabIndex = 17
        Me.btnShowData.Text = "Consulter les données"
        Me.btnShowData.UseVisualStyleBackColor = True
        '
        'txtMachineName
        '
        Me.txtMachineName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMachineName.Location = New System.Drawing.Point(153, 99)
        Me.txtMachineName.Margin = New System.Windows.Forms.Padding(5, 6, 5, 6)
        Me.txtMachineName.Name = "txtMachineName"
        Me.txtMachineName.Size = New System.Drawing.Size(446, 29)
        Me.txtMachineName.TabIndex = 19
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 100)
        Me.Label3.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(131, 30)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Nom machine :"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(673, 435)
        Me.Controls.Add(Me.txtMachineName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnShowData)
        Me.Controls.Add(Me.btnUninstall)
        Me.Controls.Add(Me.btnInstaller)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblReading)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.lblStatut)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnSelectFolder)
        Me.Controls.Add(Me.txtDatabase)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(5, 6, 5, 6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Accéléromètre"
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ConfigurationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents QuitterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label1 As Label
    Friend WithEvents txtDatabase As TextBox
    Friend WithEvents btnSelectFolder As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents NumericUpDown1 As NumericUpDown
    Friend WithEvents Label4 As Label
    Friend WithEvents lblStatut As Label
    Friend WithEvents btnStart As Button
    Friend WithEvents btnStop As Button
    Friend WithEvents lblReading As Label
    Friend WithEvents btnSave As Button
    Friend WithEvents timerUpdateStatus As Timer
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents btnInstaller As Button
    Friend WithEvents btnUninstall As Button
    Friend WithEvents timerUpdateReading As Timer
    Friend WithEvents btnShowData As Button
    Friend WithEvents txtMachineName As TextBox
    Friend WithEvents Label3 As Label
End Class
