' Shows a grid of toggle-style radio buttons, one per fixed name, and lets the user pick one, read
' back through SelectedDestination after the dialog closes with OK. The constructor builds the
' buttons in alphabetical order and runs the resize handler once, which sets the column and row
' counts from the table width. Each button's SizeChanged handler fits its font to its cell. Each
' CheckedChanged handler turns the save button on only while a button is checked.
Namespace NORMENIA
Public Class FrmPanierDestination

    Public Sub New()

        ' Cet appel de méthode est requis par le concepteur.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        For Each Part As String In
            New String() { _
                "VALVOBEX BBG 112",
                "VALVOBEX BBG 120",
                "VALVOBEX BBG 38",
                "VALVOBEX BBG 39",
                "VALVOBEX BBG 40",
                "VALVOBEX BER 04",
                "VALVOBEX BER 11",
                "VALVOBEX BER 21",
                "VALVOBEX BER 22",
                "VALVOBEX BER 31",
                "VALVOBEX BER 36",
                "VALVOBEX BER 41",
                "VALVOBEX BER 44",
                "VALVOBEX BER 45",
                "VALVOBEX BER 47",
                "VALVOBEX BER 48",
                "VALVOBEX BER 49",
                "VALVOBEX BER 50",
                "VALVOBEX BER 51",
                "VALVOBEX BER 53",
                "VALVOBEX BER 54",
                "VALVOBEX BER 55",
                "VALVOBEX BER 56",
                "VALVOBEX BER 57",
                "VALVOBEX BER 58",
                "VALVOBEX BER 59",
                "VALVOBEX BER 60",
                "VALVOBEX BER 76",
                "VALVOBEX BER 77",
                "VALVOBEX BER 78",
                "VALVOBEX BER 79"
            }.OrderBy(Function(x) x)
            ' Each name is both the button text and its Tag, and the Tag is what
            ' SelectedDestination returns.
            Me.TableLayoutDestinations.Controls.Add(GetRadioButtonDestination(Part))

        Next

        ' Calls the Resize handler overload, so the first layout uses the same 140-pixel column
        ' width as later resizes.
        Call SetLayout(Nothing, EventArgs.Empty)
    End Sub
    Public Property SelectedDestination As String
        Get
            ' Returns Nothing when no button is checked.
            Return Me.GetSelectedDestination(Me.TableLayoutDestinations)
        End Get
        Set(ByVal tp As String)
            Me.SetSelectedDestination(Me.TableLayoutDestinations, CStr(tp))
        End Set
    End Property

    Private Function GetSelectedDestination(ByVal table As TableLayoutPanel) As String

        For Each RadioButton As RadioButton In table.Controls.OfType(Of RadioButton)()
            If RadioButton.Checked Then Return CStr(RadioButton.Tag)
        Next
        Return Nothing
    End Function

    Private Sub SetSelectedDestination(ByVal table As TableLayoutPanel, ByVal Destination As String)

        For Each RadioButton As RadioButton In table.Controls.OfType(Of RadioButton)()
            ' A value that matches no Tag unchecks every button.
            RadioButton.Checked = RadioButton.Tag = Destination
        Next
    End Sub

    Private Function GetRadioButtonDestination(ByVal Destination As String) As RadioButton

        ' Button appearance makes the radio buttons look like toggle buttons, and Dock Fill
        ' stretches each one over its whole cell, so cell size drives font size.
        Dim RadioButton As New RadioButton With
                            {
                                .Text = Destination,
                                .Appearance = Appearance.Button,
                                .Margin = New Padding(6),
                                .TextAlign = ContentAlignment.MiddleCenter,
                                .Tag = Destination,
                                .Dock = DockStyle.Fill
                            }
        AddHandler RadioButton.SizeChanged, AddressOf WhenRadioButtonSizeChanged
        AddHandler RadioButton.CheckedChanged, AddressOf WhenRadioButtonCheckedChanged

        Return RadioButton
    End Function

    ''' <summary>
    ''' Centred wrapping format shared by both measurements, so they differ only in the height
    ''' limit.
    ''' </summary>
    Private Sf = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
    Private Function IsMultiLine(ByVal RadioButton As RadioButton) As Boolean

        Using g = RadioButton.CreateGraphics()

            ' Leaves a 2-pixel margin on each side, for example 130x70 becomes 126x66.
            Dim Bounds = Rectangle.Inflate(RadioButton.ClientRectangle, -2, -2)

            Dim size1 = g.MeasureString(RadioButton.Text, RadioButton.Font, New SizeF(Bounds.Width, Bounds.Height), Sf)
            Dim size2 = g.MeasureString(RadioButton.Text, RadioButton.Font, New SizeF(Bounds.Width, 0), Sf)

            ' The heights differ only when the wrapped text needs more height than the inset area,
            ' which means the text would overflow the button.
            Return size1.Height <> size2.Height
        End Using

    End Function

    ''' <summary>
    ''' Closes without setting DialogResult to OK, so the caller can tell a cancel from a save.
    ''' </summary>
    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub SetLayout(ByVal table As TableLayoutPanel, ByVal columnWidth As Double)

        ' Example: width 600 gives floor(600/140) = 4 columns, and a width under 140 still gives
        ' 1.
        table.ColumnCount = CInt(Math.Max(Math.Floor(table.Width / columnWidth), 1))
        ' With 31 buttons and 4 columns, ceiling(7.75) = 8 filled rows plus one spare row, 9 in
        ' all.
        table.RowCount = CInt(Math.Max(Math.Ceiling(table.Controls.Count / table.ColumnCount) + 1, 1))

        table.ColumnStyles.Clear()
        For n = 0 To table.ColumnCount - 1
            ' Splits the whole width evenly, so with 600 pixels each of the 4 columns is 150
            ' pixels wide, not 140.
            table.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, CSng(table.Width / table.ColumnCount)))
        Next

        table.RowStyles.Clear()
        For n = 0 To table.RowCount - 1
            If n = table.RowCount - 1 Then
                table.RowStyles.Add(New RowStyle(SizeType.AutoSize))
            Else
                ' Filled rows are fixed at 80 pixels, and only the spare last row sizes to its
                ' content.
                table.RowStyles.Add(New RowStyle(SizeType.Absolute, 80.0F))
            End If
        Next

    End Sub

    Private Const rowHeight As Integer = 80

    Private Sub SetLayout(ByVal sender As Object, ByVal e As System.EventArgs) Handles TableLayoutDestinations.Resize
        Call SetLayout(Me.TableLayoutDestinations, 140.0)
    End Sub

    Private Sub WhenRadioButtonSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim RadioButton = DirectCast(sender, RadioButton)

        ' Starts again from 18 points on every resize, so a button that grows can get a larger
        ' font back.
        Call SetRadioButtonFontSize(RadioButton, 18.0F)

        Do While IsMultiLine(RadioButton)
            ' Stops at 1 point even if the text still overflows, so the loop always ends.
            If RadioButton.Font.Size <= 1.0F Then Exit Do
            Call SetRadioButtonFontSize(RadioButton, RadioButton.Font.Size - 1.0F)
        Loop

    End Sub

    Private Sub SetRadioButtonFontSize(ByVal RadioButton As RadioButton, ByVal Size As Single)
        Dim Previous As Font = RadioButton.Font
        ' Only the family and size carry over, so any style of the previous font is dropped.
        RadioButton.Font = New Font(Previous.FontFamily, Size)
        ' The inherited font belongs to the table and is kept.
        If Previous IsNot Me.TableLayoutDestinations.Font Then Previous.Dispose()
    End Sub

    Private Sub WhenRadioButtonCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Radio buttons in one container uncheck each other, so at most one Tag can be selected.
        Me.btnSave.Enabled = (Me.SelectedDestination IsNot Nothing)
    End Sub

End Class
End Namespace
