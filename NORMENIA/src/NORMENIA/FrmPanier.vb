' Shows a dialog where the user picks one essence code, one product code and one percentage, each
' from a group of toggle-style radio buttons. Load builds the essence and product buttons, lays
' them out through the resize handlers, then checks the initial values given to the constructor.
' Each CheckedChanged restyles its button and enables Save only while all three groups have a
' checked button; Save closes with DialogResult OK. When a generated button changes size, its font
' restarts at 18 and shrinks until the text fits, and fonts created this way are tracked so
' replaced ones are disposed.
Namespace NORMENIA
Public Class FrmPanier
    Const cSizeBtn = 90
    Public Property SelectedPercent As String
        Get
            ' The value is the Tag of the checked button, not its Text.
            Return SelectedText(TableLayoutPourcent)
        End Get
        Set(value As String)

            MakeSelected(TableLayoutPourcent, value?.ToString())

        End Set
    End Property
    Public Property SelectedEssence As String
        Get
            Return SelectedText(TableLayoutEssences)
        End Get
        Set(value As String)
            MakeSelected(TableLayoutEssences, value)
        End Set
    End Property

    Public Property SelectedProduit As String
        Get
            Return SelectedText(TableLayoutProduits)
        End Get
        Set(value As String)
            MakeSelected(TableLayoutProduits, value)
        End Set
    End Property

    Private Function SelectedText(pLayoutPanel As TableLayoutPanel) As String
        For Each lRadio In pLayoutPanel.Controls.OfType(Of RadioButton)()
            If lRadio.Checked Then
                ' Tag is an Object, so it is converted to String on return.
                Return lRadio.Tag
            End If
        Next
        Return Nothing
    End Function

    Private Sub MakeSelected(pLayoutPanel As TableLayoutPanel, pText As String)
        For Each lRadio In pLayoutPanel.Controls.OfType(Of RadioButton)()
            ' Every other button is unchecked, so a value that matches no Tag leaves the group
            ' with nothing checked.
            lRadio.Checked = (lRadio.Tag = pText)
        Next
    End Sub


    Private Function CreateProduitOrEssence(pText As String) As RadioButton
        Dim RadioBtn As New RadioButton
        RadioBtn.Text = pText
        RadioBtn.Appearance = Appearance.Button
        RadioBtn.Margin = New Padding(6)
        RadioBtn.TextAlign = ContentAlignment.MiddleCenter
        ' The code is also stored in Tag, which is what SelectedText and MakeSelected match on.
        RadioBtn.Tag = pText
        RadioBtn.Dock = DockStyle.Fill
        ' SizeChanged drives the font fitting in SizeChange.
        AddHandler RadioBtn.SizeChanged, AddressOf SizeChange

        RadioBtn.BackColor = System.Drawing.SystemColors.ControlLight
        RadioBtn.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        RadioBtn.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(198, 219, 240)
        RadioBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(198, 219, 240)
        RadioBtn.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlLight
        RadioBtn.FlatStyle = FlatStyle.Flat

        ' Generated buttons share the handler that the percent buttons get through Handles.
        AddHandler RadioBtn.CheckedChanged, AddressOf RadioCheckedChanged

        Return RadioBtn
    End Function

    Private Sub EnabledSaveButton()
        ' Save stays disabled until each of the three groups has a checked button.
        btnSave.Enabled = SelectedEssence IsNot Nothing AndAlso SelectedPercent IsNot Nothing AndAlso SelectedProduit IsNot Nothing
    End Sub


    Private Function DoesRadioButtonsNeedResize(RadioB As RadioButton) As Boolean
        Using lgrphcs = RadioB.CreateGraphics()
            Dim rec = Rectangle.Inflate(RadioB.ClientRectangle, -5, -5)
            ' The first measure caps the height at the inset area; the second limits only the
            ' width. A difference in height means the wrapped text is taller than the button, so
            ' the font must shrink.
            Dim sizeWithWordWrap = lgrphcs.MeasureString(RadioB.Text, RadioB.Font, New SizeF(rec.Width, rec.Height), centeredFormat)
            Dim sizeNoWordWrap = lgrphcs.MeasureString(RadioB.Text, RadioB.Font, New SizeF(rec.Width, 0), centeredFormat)
            Return sizeWithWordWrap.Height <> sizeNoWordWrap.Height
        End Using
    End Function

    Private Sub btnAnnuler_Click(sender As Object, e As EventArgs) Handles btnAnnuler.Click
        Close()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub


    ''' <summary>
    ''' The four percent buttons use this handler through Handles, and the generated buttons through
    ''' AddHandler.
    ''' </summary>
    Private Sub RadioCheckedChanged(sender As Object, e As EventArgs) Handles btn50.CheckedChanged, btn100.CheckedChanged, btn25.CheckedChanged, btn75.CheckedChanged
        Dim RadioB = DirectCast(sender, RadioButton)
        If RadioB.Checked Then
            RadioB.FlatAppearance.MouseOverBackColor = RadioB.FlatAppearance.CheckedBackColor
            RadioB.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(206, Byte), Integer))
        Else
            RadioB.FlatAppearance.MouseOverBackColor = RadioB.BackColor
            RadioB.FlatAppearance.BorderColor = SystemColors.ControlDark
        End If
        EnabledSaveButton()
    End Sub


    Private Sub MakeTableLayoutResponsiveOnResize(ByVal pLayout As TableLayoutPanel, pDivider As Double)
        ' Example: width 450 with divider 100 gives Floor(4.5) = 4 columns, each 450 / 4 = 112.5
        ' px wide. Twelve essences then need Ceiling(12 / 4) = 3 rows, plus one more.
        pLayout.ColumnCount = Math.Max(Math.Floor(pLayout.Width / pDivider), 1)
        ' The extra last row is AutoSize, and every row before it is cSizeBtn pixels high.
        pLayout.RowCount = Math.Max(Math.Ceiling(pLayout.Controls.Count / pLayout.ColumnCount) + 1, 1)

        pLayout.ColumnStyles.Clear()
        For index = 0 To pLayout.ColumnCount - 1
            Dim result = pLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, pLayout.Width / pLayout.ColumnCount))
        Next

        pLayout.RowStyles.Clear()
        For index = 0 To pLayout.RowCount - 1
            If index = pLayout.RowCount - 1 Then
                'Last
                Dim result = pLayout.RowStyles.Add(New RowStyle(SizeType.AutoSize))
            Else
                Dim result = pLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, cSizeBtn))
            End If
        Next

    End Sub

    Private Sub TableLayoutEssences_Resize(sender As Object, e As EventArgs) Handles TableLayoutEssences.Resize
        MakeTableLayoutResponsiveOnResize(TableLayoutEssences, 100)

    End Sub

    Private Sub TableLayoutProduits_Resize(sender As Object, e As EventArgs) Handles TableLayoutProduits.Resize
        MakeTableLayoutResponsiveOnResize(TableLayoutProduits, 150)
    End Sub

    Private Sub FrmPanier_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        For Each lEssence In {"ACA", "BOU", "GRA", "BOS", "CHE", "PIN", "HET", "HOM", "ERA", "PLA", "ERR", "PEU"}
            ' Each button goes in cell (Count Mod ColumnCount, Count / ColumnCount), using the
            ' designer's column count. For example, with 3 columns the fifth button (Count 4)
            ' lands in column 1, row 1.
            TableLayoutEssences.Controls.Add(CreateProduitOrEssence(lEssence), TableLayoutEssences.Controls.Count Mod TableLayoutEssences.ColumnCount, Math.Floor(TableLayoutEssences.Controls.Count / TableLayoutEssences.ColumnCount))
        Next
        For Each lProduit In {"BO", "BA", "BACF7", "HOM", "ROT", "PRO", "PRC", "SOC", "CP"}
            TableLayoutProduits.Controls.Add(CreateProduitOrEssence(lProduit), TableLayoutProduits.Controls.Count Mod TableLayoutProduits.ColumnCount, Math.Floor(TableLayoutProduits.Controls.Count / TableLayoutProduits.ColumnCount))
        Next

        ' The handlers are called directly so the grid matches the current width before any real
        ' Resize event.
        TableLayoutEssences_Resize(Nothing, EventArgs.Empty)
        TableLayoutProduits_Resize(Nothing, EventArgs.Empty)

        ' The constructor values are applied only here, because the generated buttons do not exist
        ' until the loops above run.
        MakeSelected(TableLayoutEssences, _essence)
        MakeSelected(TableLayoutProduits, _produit)
        MakeSelected(TableLayoutPourcent, _percent)
    End Sub

    ''' <summary>
    ''' The optional values are kept and checked in Load, once the buttons exist.
    ''' </summary>
    Sub New(Optional essence As String = Nothing, Optional produit As String = Nothing, Optional percent As String = Nothing)
        _essence = essence
        _produit = produit
        _percent = percent
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub
    Private ReadOnly _essence As String
    Private ReadOnly _produit As String
    Private ReadOnly _percent As String
    Private centeredFormat = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
    ''' <summary>
    ''' Holds only fonts made by SetRadioFont, so only those are ever disposed.
    ''' </summary>
    Private ReadOnly _ownedFonts As New System.Collections.Generic.HashSet(Of Font)

    Private Sub SetRadioFont(pRadio As RadioButton, pSize As Single)
        Dim lOld = pRadio.Font
        Dim lNew = New Font(lOld.FontFamily, pSize)
        ' The new font is tracked before it is assigned, so it can be disposed when the next size
        ' replaces it.
        _ownedFonts.Add(lNew)
        pRadio.Font = lNew
        ' Only fonts created here are disposed; inherited or default fonts are shared.
        If _ownedFonts.Remove(lOld) Then lOld.Dispose()
    End Sub

    Private Sub SizeChange(sender As Object, e As EventArgs)
        Dim RadioB = DirectCast(sender, RadioButton)
        ' Each size change restarts at 18 points, so a button that grows can get a larger font
        ' again.
        SetRadioFont(RadioB, 18)

        ' Shrinks one point at a time, for example 18, 17, 16, until the text fits.
        While DoesRadioButtonsNeedResize(RadioB)
            ' Stops at 1 point so the size never drops to zero or below, even if the text still
            ' does not fit.
            If RadioB.Font.Size <= 1 Then Return
            SetRadioFont(RadioB, RadioB.Font.Size - 1)
        End While
    End Sub

End Class
End Namespace
