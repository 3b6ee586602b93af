Namespace NORMENIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_view_PDF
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_view_PDF))
        Me.pdfDocumentViewer1 = New Spire.PdfViewer.Forms.PdfDocumentViewer()
        Me.CboPDF = New System.Windows.Forms.ComboBox()
        Me.ButRemove = New System.Windows.Forms.Button()
        Me.ButQuit = New System.Windows.Forms.Button()
        Me.ButSee = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'pdfDocumentViewer1
        '
        resources.ApplyResources(Me.pdfDocumentViewer1, "pdfDocumentViewer1")
        Me.pdfDocumentViewer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.pdfDocumentViewer1.MultiPagesThreshold = 60
        Me.pdfDocumentViewer1.Name = "pdfDocumentViewer1"
        Me.pdfDocumentViewer1.Threshold = 60
        Me.pdfDocumentViewer1.ZoomMode = Spire.PdfViewer.Forms.ZoomMode.Default
        '
        'CboPDF
        '
        resources.ApplyResources(Me.CboPDF, "CboPDF")
        Me.CboPDF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboPDF.FormattingEnabled = True
        Me.CboPDF.Name = "CboPDF"
        '
        'ButRemove
        '
        Me.ButRemove.Image = Global.Support.Resources2.trash
        resources.ApplyResources(Me.ButRemove, "ButRemove")
        Me.ButRemove.Name = "ButRemove"
        Me.ButRemove.UseVisualStyleBackColor = True
        '
        'ButQuit
        '
        resources.ApplyResources(Me.ButQuit, "ButQuit")
        Me.ButQuit.Image = Global.Support.Resources2.Delete_icon_32x
        Me.ButQuit.Name = "ButQuit"
        Me.ButQuit.UseVisualStyleBackColor = True
        '
        'ButSee
        '
        Me.ButSee.Image = Global.Support.Resources2.PDF
        resources.ApplyResources(Me.ButSee, "ButSee")
        Me.ButSee.Name = "ButSee"
        Me.ButSee.UseVisualStyleBackColor = True
        '
        'Frm_view_PDF
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButRemove)
        Me.Controls.Add(Me.ButQuit)
        Me.Controls.Add(Me.CboPDF)
        Me.Controls.Add(Me.pdfDocumentViewer1)
        Me.Controls.Add(Me.ButSee)
        Me.MinimizeBox = False
        Me.Name = "Frm_view_PDF"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents pdfDocumentViewer1 As Spire.PdfViewer.Forms.PdfDocumentViewer
    Friend WithEvents ButSee As System.Windows.Forms.Button
    Friend WithEvents CboPDF As System.Windows.Forms.ComboBox
    Friend WithEvents ButQuit As System.Windows.Forms.Button
    Friend WithEvents ButRemove As System.Windows.Forms.Button
End Class
End Namespace
