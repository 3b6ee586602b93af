' Lists basket records between two chosen dates in a grid, adds a row that totals the quantity
' column, and shows a separate count in a label. The constructor styles both date pickers and sets
' the range to the last seven days. It fills the grid once and then sets the loaded flag. After
' that, a value change on either picker refills the grid.
Imports C1.Win.C1FlexGrid
Imports Support

Namespace NORMENIA
Public Class FrmPanierStatistics

    ''' <summary>
    ''' Stays False while the constructor assigns the initial picker values, so those assignments do
    ''' not trigger a refill before the explicit first fill.
    ''' </summary>
    Private loaded As Boolean = False
    Public Sub New()

        InitializeComponent()

        DateTimePicker1.DropDownForm.Font = New Font(Champs.PoliceBoutons, 18)
        DateTimePicker1.DropDownForm.Owner = Me
        ' Both pickers share this close handler, which reactivates the form after the drop-down
        ' closes.
        AddHandler DateTimePicker1.DropDownClosed, AddressOf DateTimePicker1_DropDownClosed

        DateTimePicker1.Calendar.DayNamesFont = New Font(Champs.PoliceBoutons, 18)
        DateTimePicker1.Calendar.TitleFont = New Font(Champs.PoliceBoutons, 18)

        DateTimePicker2.DropDownForm.Font = New Font(Champs.PoliceBoutons, 18)
        DateTimePicker2.DropDownForm.Owner = Me
        AddHandler DateTimePicker2.DropDownClosed, AddressOf DateTimePicker1_DropDownClosed
        DateTimePicker2.Calendar.DayNamesFont = New Font(Champs.PoliceBoutons, 18)
        DateTimePicker2.Calendar.TitleFont = New Font(Champs.PoliceBoutons, 18)

        DateTimePicker1.Value = Date.Now.AddDays(-7)
        DateTimePicker2.Value = Date.Now

        ' Limits calendar selection to today at the latest.
        DateTimePicker1.Calendar.MaxDate = Date.Now.Date
        DateTimePicker2.Calendar.MaxDate = Date.Now.Date

        FillData()
        Me.lblMachineName.Text = SettingsModule.Settings.IdMAchine

        loaded = True

    End Sub

    Private Sub DateTimePicker1_DropDownClosed(sender As Object, e As EventArgs)
        Me.Owner.Activate()
        Me.Activate()

    End Sub

    Private Sub btnAnnuler_Click(sender As System.Object, e As System.EventArgs) Handles btnAnnuler.Click

        Me.Close()
    End Sub
    Private Sub FillData()

        Dim dateDebut As Date = DateTimePicker1.Value.Date
        Dim dateFin As Date = DateTimePicker2.Value.Date

        ' A reversed range is swapped rather than rejected.
        If dateDebut > dateFin Then
            Dim date_temp As Date = dateDebut
            dateDebut = dateFin
            dateFin = date_temp
        End If

        ' Makes the end inclusive, so an end date of midnight becomes 23:59:59 of that same day.
        dateFin = dateFin.AddDays(1).AddSeconds(-1)
        Dim data As DataTable = Panier.GetDataTable(dateDebut, dateFin)


        GrdStatistics.DataSource = data


        With GrdStatistics

            ' The captions assume the table's first nine columns come in this order, with quantity
            ' at index 7 and the count at index 8.
            .Cols(0).Caption = LocalizedStrings.Essence
            .Cols(1).Caption = LocalizedStrings.Produit
            .Cols(2).Caption = LocalizedStrings.Destination
            .Cols(3).Caption = LocalizedStrings.Opérateur
            .Cols(4).Caption = LocalizedStrings.Bloc
            .Cols(5).Caption = LocalizedStrings.Secteur
            .Cols(6).Caption = LocalizedStrings.Contracteur
            .Cols(7).Caption = "Quantité"
            .Cols(7).TextAlign = TextAlignEnum.RightCenter
            .Cols(7).TextAlignFixed = TextAlignEnum.RightCenter

            .Cols(8).Caption = "Nombre"
            .Cols(8).TextAlign = TextAlignEnum.RightCenter
            .Cols(8).TextAlignFixed = TextAlignEnum.RightCenter


            .SubtotalPosition = SubtotalPositionEnum.BelowData
            ' A group column of -1 gives one grand-total row for column 7, labelled "Total ",
            ' below the data.
            .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, -1, -1, 7, "Total ")


            .AutoSizeCols(0, 8, 5)
        End With

        ' The label's value comes from a separate count query over the same adjusted range.
        lblTotal.Text = Panier.GetCount(dateDebut, dateFin)
    End Sub


    Private Sub DateTimePicker1_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles DateTimePicker1.Click, DateTimePicker2.Click
        CType(sender, C1.Win.C1Input.C1DateEdit).OpenDropDown()
    End Sub

    Private Sub DateTimePicker2_ValueChanged(sender As System.Object, e As System.EventArgs) Handles DateTimePicker1.ValueChanged, DateTimePicker2.ValueChanged
        If loaded = False Then Return
        FillData()

    End Sub

End Class
End Namespace
