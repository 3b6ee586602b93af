Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDeleteTrack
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDeleteTrack))
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnQuitter = New System.Windows.Forms.Button()
        Me.DateStart = New C1.Win.C1Input.C1DateEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PB1 = New System.Windows.Forms.ProgressBar()
        CType(Me.DateStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.Image = Global.Support.Resources2.Accect
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnQuitter
        '
        resources.ApplyResources(Me.btnQuitter, "btnQuitter")
        Me.btnQuitter.Image = Global.Support.Resources2.Delete_icon_32x
        Me.btnQuitter.Name = "btnQuitter"
        Me.btnQuitter.UseVisualStyleBackColor = True
        '
        'DateStart
        '
        resources.ApplyResources(Me.DateStart, "DateStart")
        '
        '
        '
        Me.DateStart.Calendar.AccessibleDescription = resources.GetString("resource.AccessibleDescription")
        Me.DateStart.Calendar.AccessibleName = resources.GetString("resource.AccessibleName1")
        Me.DateStart.Calendar.AutoScroll = CType(resources.GetObject("resource.AutoScroll"), Boolean)
        Me.DateStart.Calendar.BackgroundImage = CType(resources.GetObject("resource.BackgroundImage"), System.Drawing.Image)
        Me.DateStart.Calendar.BackgroundImageLayout = CType(resources.GetObject("resource.BackgroundImageLayout"), System.Windows.Forms.ImageLayout)
        Me.DateStart.Calendar.DayNameLength = C1.Win.C1Input.DayNameLength.Letter
        Me.DateStart.Calendar.FirstDayOfWeek = CType(resources.GetObject("resource.FirstDayOfWeek"), System.Windows.Forms.Day)
        Me.DateStart.Calendar.Font = CType(resources.GetObject("resource.Font1"), System.Drawing.Font)
        Me.DateStart.Calendar.ImeMode = CType(resources.GetObject("resource.ImeMode"), System.Windows.Forms.ImeMode)
        Me.DateStart.Calendar.RightToLeft = CType(resources.GetObject("resource.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.DateStart.Calendar.RightToLeftLayout = CType(resources.GetObject("resource.RightToLeftLayout"), Boolean)
        Me.DateStart.Calendar.ShowWeekNumbers = CType(resources.GetObject("resource.ShowWeekNumbers"), Boolean)
        Me.DateStart.DisplayFormat.FormatType = CType(resources.GetObject("resource.FormatType"), C1.Win.C1Input.FormatTypeEnum)
        Me.DateStart.DisplayFormat.Inherit = CType(resources.GetObject("resource.Inherit"), C1.Win.C1Input.FormatInfoInheritFlags)
        Me.DateStart.EditFormat.FormatType = CType(resources.GetObject("resource.FormatType1"), C1.Win.C1Input.FormatTypeEnum)
        Me.DateStart.EditFormat.Inherit = CType(resources.GetObject("resource.Inherit1"), C1.Win.C1Input.FormatInfoInheritFlags)
        Me.DateStart.ErrorInfo.BeepOnError = CType(resources.GetObject("resource.BeepOnError"), Boolean)
        Me.DateStart.ErrorInfo.ErrorMessage = resources.GetString("resource.ErrorMessage")
        Me.DateStart.ErrorInfo.ErrorMessageCaption = resources.GetString("resource.ErrorMessageCaption")
        Me.DateStart.ErrorInfo.ShowErrorMessage = CType(resources.GetObject("resource.ShowErrorMessage"), Boolean)
        Me.DateStart.MaskInfo.AutoTabWhenFilled = CType(resources.GetObject("resource.AutoTabWhenFilled"), Boolean)
        Me.DateStart.MaskInfo.CopyWithLiterals = CType(resources.GetObject("resource.CopyWithLiterals"), Boolean)
        Me.DateStart.MaskInfo.Inherit = CType(resources.GetObject("resource.Inherit3"), C1.Win.C1Input.MaskInfoInheritFlags)
        Me.DateStart.MaskInfo.PromptChar = CType(resources.GetObject("resource.PromptChar"), Global.System.Char)
        Me.DateStart.MaskInfo.ShowLiterals = CType(resources.GetObject("resource.ShowLiterals"), C1.Win.C1Input.ShowLiteralsEnum)
        Me.DateStart.MaskInfo.StoredEmptyChar = CType(resources.GetObject("resource.StoredEmptyChar"), Global.System.Char)
        Me.DateStart.Name = "DateStart"
        Me.DateStart.ParseInfo.DateTimeStyle = CType(resources.GetObject("resource.DateTimeStyle"), C1.Win.C1Input.DateTimeStyleFlags)
        Me.DateStart.ParseInfo.Inherit = CType(resources.GetObject("resource.Inherit4"), C1.Win.C1Input.ParseInfoInheritFlags)
        Me.DateStart.PostValidation.Inherit = CType(resources.GetObject("resource.Inherit5"), C1.Win.C1Input.PostValidationInheritFlags)
        Me.DateStart.PostValidation.Validation = CType(resources.GetObject("resource.Validation"), C1.Win.C1Input.PostValidationTypeEnum)
        Me.DateStart.PreValidation.Inherit = CType(resources.GetObject("resource.Inherit6"), C1.Win.C1Input.PreValidationInheritFlags)
        Me.DateStart.PreValidation.ItemSeparator = resources.GetString("resource.ItemSeparator")
        Me.DateStart.PreValidation.PatternString = resources.GetString("resource.PatternString")
        Me.DateStart.PreValidation.RegexOptions = CType(resources.GetObject("resource.RegexOptions"), C1.Win.C1Input.RegexOptionFlags)
        Me.DateStart.PreValidation.Validation = CType(resources.GetObject("resource.Validation1"), C1.Win.C1Input.PreValidationTypeEnum)
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'PB1
        '
        resources.ApplyResources(Me.PB1, "PB1")
        Me.PB1.Name = "PB1"
        '
        'FrmDeleteTrack
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PB1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnQuitter)
        Me.Controls.Add(Me.DateStart)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmDeleteTrack"
        CType(Me.DateStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnQuitter As System.Windows.Forms.Button
    Friend WithEvents DateStart As C1.Win.C1Input.C1DateEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PB1 As System.Windows.Forms.ProgressBar
End Class
End Namespace
