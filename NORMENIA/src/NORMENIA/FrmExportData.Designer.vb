Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmExportData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmExportData))
        Me.grpRepertoireSortie = New System.Windows.Forms.GroupBox()
        Me.ButFindUSBStick = New System.Windows.Forms.Button()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ChkHData = New System.Windows.Forms.CheckBox()
        Me.RadFromArchive = New System.Windows.Forms.RadioButton()
        Me.DateStart = New C1.Win.C1Input.C1DateEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ChkTrack = New System.Windows.Forms.CheckBox()
        Me.ChkWaypoint = New System.Windows.Forms.CheckBox()
        Me.radGPX = New System.Windows.Forms.RadioButton()
        Me.PBar1 = New System.Windows.Forms.ProgressBar()
        Me.LabTransfert = New System.Windows.Forms.Label()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnQuitter = New System.Windows.Forms.Button()
        Me.grpRepertoireSortie.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DateStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpRepertoireSortie
        '
        resources.ApplyResources(Me.grpRepertoireSortie, "grpRepertoireSortie")
        Me.grpRepertoireSortie.Controls.Add(Me.ButFindUSBStick)
        Me.grpRepertoireSortie.Controls.Add(Me.lblFileName)
        Me.grpRepertoireSortie.Controls.Add(Me.btnSelectFile)
        Me.grpRepertoireSortie.Name = "grpRepertoireSortie"
        Me.grpRepertoireSortie.TabStop = False
        '
        'ButFindUSBStick
        '
        resources.ApplyResources(Me.ButFindUSBStick, "ButFindUSBStick")
        Me.ButFindUSBStick.Image = Global.Support.Resources2.Cle_USB_2
        Me.ButFindUSBStick.Name = "ButFindUSBStick"
        '
        'lblFileName
        '
        resources.ApplyResources(Me.lblFileName, "lblFileName")
        Me.lblFileName.BackColor = System.Drawing.Color.White
        Me.lblFileName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFileName.Name = "lblFileName"
        '
        'btnSelectFile
        '
        resources.ApplyResources(Me.btnSelectFile, "btnSelectFile")
        Me.btnSelectFile.Image = Global.Support.Resources2.Folder_Open_icon_32
        Me.btnSelectFile.Name = "btnSelectFile"
        '
        'FolderBrowserDialog1
        '
        resources.ApplyResources(Me.FolderBrowserDialog1, "FolderBrowserDialog1")
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.ChkHData)
        Me.GroupBox1.Controls.Add(Me.RadFromArchive)
        Me.GroupBox1.Controls.Add(Me.DateStart)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ChkTrack)
        Me.GroupBox1.Controls.Add(Me.ChkWaypoint)
        Me.GroupBox1.Controls.Add(Me.radGPX)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'ChkHData
        '
        resources.ApplyResources(Me.ChkHData, "ChkHData")
        Me.ChkHData.Name = "ChkHData"
        Me.ChkHData.UseVisualStyleBackColor = True
        '
        'RadFromArchive
        '
        resources.ApplyResources(Me.RadFromArchive, "RadFromArchive")
        Me.RadFromArchive.Name = "RadFromArchive"
        Me.RadFromArchive.UseVisualStyleBackColor = True
        '
        'DateStart
        '
        resources.ApplyResources(Me.DateStart, "DateStart")
        Me.DateStart.Calendar.AccessibleDescription = resources.GetString("resource.AccessibleDescription")
        Me.DateStart.Calendar.AccessibleName = resources.GetString("resource.AccessibleName")
        Me.DateStart.Calendar.AutoScroll = CType(resources.GetObject("resource.AutoScroll"), Boolean)
        Me.DateStart.Calendar.BackgroundImage = CType(resources.GetObject("resource.BackgroundImage"), System.Drawing.Image)
        Me.DateStart.Calendar.BackgroundImageLayout = CType(resources.GetObject("resource.BackgroundImageLayout"), System.Windows.Forms.ImageLayout)
        Me.DateStart.Calendar.DayNameLength = 1
        Me.DateStart.Calendar.FirstDayOfWeek = CType(resources.GetObject("resource.FirstDayOfWeek"), System.Windows.Forms.Day)
        Me.DateStart.Calendar.Font = CType(resources.GetObject("resource.Font"), System.Drawing.Font)
        Me.DateStart.Calendar.ImeMode = CType(resources.GetObject("resource.ImeMode"), System.Windows.Forms.ImeMode)
        Me.DateStart.Calendar.RightToLeft = CType(resources.GetObject("resource.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.DateStart.Calendar.RightToLeftLayout = CType(resources.GetObject("resource.RightToLeftLayout"), Boolean)
        Me.DateStart.Calendar.ShowWeekNumbers = CType(resources.GetObject("resource.ShowWeekNumbers"), Boolean)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).DisplayFormat.FormatType = CType(resources.GetObject("resource.FormatType"), C1.Win.C1Input.FormatTypeEnum)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).DisplayFormat.Inherit = CType(resources.GetObject("resource.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).EditFormat.FormatType = CType(resources.GetObject("resource.FormatType1"), C1.Win.C1Input.FormatTypeEnum)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).EditFormat.Inherit = CType(resources.GetObject("resource.Inherit1"), C1.Win.C1Input.FormatInfoInheritFlags)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).ErrorInfo.BeepOnError = CType(resources.GetObject("resource.BeepOnError"), Boolean)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).ErrorInfo.ErrorMessage = resources.GetString("resource.ErrorMessage")
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).ErrorInfo.ErrorMessageCaption = resources.GetString("resource.ErrorMessageCaption")
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).ErrorInfo.ShowErrorMessage = CType(resources.GetObject("resource.ShowErrorMessage"), Boolean)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).MaskInfo.AutoTabWhenFilled = CType(resources.GetObject("resource.AutoTabWhenFilled"), Boolean)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).MaskInfo.CopyWithLiterals = CType(resources.GetObject("resource.CopyWithLiterals"), Boolean)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).MaskInfo.Inherit = CType(resources.GetObject("resource.Inherit2"), C1.Win.C1Input.MaskInfoInheritFlags)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).MaskInfo.PromptChar = CType(resources.GetObject("resource.PromptChar"), Char)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).MaskInfo.ShowLiterals = CType(resources.GetObject("resource.ShowLiterals"), C1.Win.C1Input.ShowLiteralsEnum)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).MaskInfo.StoredEmptyChar = CType(resources.GetObject("resource.StoredEmptyChar"), Char)
        Me.DateStart.Name = "DateStart"
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).ParseInfo.DateTimeStyle = CType(resources.GetObject("resource.DateTimeStyle"), C1.Win.C1Input.DateTimeStyleFlags)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).ParseInfo.Inherit = CType(resources.GetObject("resource.Inherit3"), C1.Win.C1Input.ParseInfoInheritFlags)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).PostValidation.Inherit = CType(resources.GetObject("resource.Inherit4"), C1.Win.C1Input.PostValidationInheritFlags)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).PostValidation.Validation = CType(resources.GetObject("resource.Validation"), C1.Win.C1Input.PostValidationTypeEnum)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).PreValidation.Inherit = CType(resources.GetObject("resource.Inherit5"), C1.Win.C1Input.PreValidationInheritFlags)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).PreValidation.ItemSeparator = resources.GetString("resource.ItemSeparator")
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).PreValidation.PatternString = resources.GetString("resource.PatternString")
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).PreValidation.RegexOptions = CType(resources.GetObject("resource.RegexOptions"), C1.Win.C1Input.RegexOptionFlags)
        CType(Me.DateStart, C1.Win.C1Input.C1TextBox).PreValidation.Validation = CType(resources.GetObject("resource.Validation1"), C1.Win.C1Input.PreValidationTypeEnum)
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ChkTrack
        '
        resources.ApplyResources(Me.ChkTrack, "ChkTrack")
        Me.ChkTrack.Checked = True
        Me.ChkTrack.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkTrack.Name = "ChkTrack"
        Me.ChkTrack.UseVisualStyleBackColor = True
        '
        'ChkWaypoint
        '
        resources.ApplyResources(Me.ChkWaypoint, "ChkWaypoint")
        Me.ChkWaypoint.Checked = True
        Me.ChkWaypoint.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkWaypoint.Name = "ChkWaypoint"
        Me.ChkWaypoint.UseVisualStyleBackColor = True
        '
        'radGPX
        '
        resources.ApplyResources(Me.radGPX, "radGPX")
        Me.radGPX.Checked = True
        Me.radGPX.Name = "radGPX"
        Me.radGPX.TabStop = True
        Me.radGPX.UseVisualStyleBackColor = True
        '
        'PBar1
        '
        resources.ApplyResources(Me.PBar1, "PBar1")
        Me.PBar1.Name = "PBar1"
        '
        'LabTransfert
        '
        resources.ApplyResources(Me.LabTransfert, "LabTransfert")
        Me.LabTransfert.Name = "LabTransfert"
        '
        'btnExport
        '
        resources.ApplyResources(Me.btnExport, "btnExport")
        Me.btnExport.Image = Global.Support.Resources2.LayerExportToFile32
        Me.btnExport.Name = "btnExport"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnQuitter
        '
        resources.ApplyResources(Me.btnQuitter, "btnQuitter")
        Me.btnQuitter.Image = Global.Support.Resources2.Delete_icon_32x
        Me.btnQuitter.Name = "btnQuitter"
        Me.btnQuitter.UseVisualStyleBackColor = True
        '
        'FrmExportData
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpRepertoireSortie)
        Me.Controls.Add(Me.PBar1)
        Me.Controls.Add(Me.LabTransfert)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnQuitter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmExportData"
        Me.grpRepertoireSortie.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DateStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnQuitter As System.Windows.Forms.Button
    Friend WithEvents grpRepertoireSortie As System.Windows.Forms.GroupBox
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radGPX As System.Windows.Forms.RadioButton
    Friend WithEvents ChkTrack As System.Windows.Forms.CheckBox
    Friend WithEvents ChkWaypoint As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DateStart As C1.Win.C1Input.C1DateEdit
    Friend WithEvents PBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents LabTransfert As System.Windows.Forms.Label
    Friend WithEvents RadFromArchive As System.Windows.Forms.RadioButton
    Friend WithEvents ButFindUSBStick As System.Windows.Forms.Button
    Friend WithEvents ChkHData As System.Windows.Forms.CheckBox
End Class
End Namespace
